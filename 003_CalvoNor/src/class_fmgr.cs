/*
 * Holds shared static references to two forms for use across the program.
 */
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
	internal class class_fmgr {
		public static  formL_V      f_l_v;
		public static  formVSet     f_vset;
	}
}
