/*
 * Writes the contents of TTERM_INFO and TTERM_MULTI_INFO objects to the DshLog window, one field
 * per line under a header, ending with a blank line.
 */
using System;
using System.Windows.Forms;
//
using CYVADOR;

namespace PrinoRix {
    class disp_DshTMsg {
        static void OutLog(String str) {
			DshLog.log(str + "\n");
		}

		public static void disp_TTERM_INFO(TTERM_INFO info)
		{
			OutLog("----- TTERM_INFO Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    text  = " + info.text);
			OutLog("");
		}

		public static void disp_TTERM_MULTI_INFO(TTERM_MULTI_INFO info)
		{
			OutLog("----- TTERM_MULTI_INFO Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    count = " + info.count.ToString());
			// Prints count entries of list, numbered from 0, so list must hold at least that many.
			for (int i = 0 ; i < info.count ; i++)
			{
				OutLog("      " + i.ToString() + ". " + info.list[i]);
			}
			OutLog("");
		}



    }
}
