/*
 * Starts the Windows Forms app on an STA thread, running formMain as its main window.
 */
using System;
using System.Media;
using System.Windows.Forms;

namespace PrinoRix
{
	internal static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new formMain());
		}

	}
}
