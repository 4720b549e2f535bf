/*
 * Sends log text to the window handle given to init_log as a WM_log message; setting dbg to 0
 * turns logging off.
 */
using System;
using System.Windows.Forms;


namespace PrinoRix {
	public class DshLog {

		private static object syncObject = new object();
		private static IntPtr h;
		public static int dbg = 1;
		public static int dbg_N = 0;

		public static void init_log(IntPtr logform_handle) {
			h = logform_handle;
		}

		public static void log(String str) {

            if (dbg == 0) {
                return;
            }

			try {
				// SendMessage returns only after the window has handled the message, so the ANSI
				// copy can be freed right after.
				IntPtr ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str);
				WinAPI.SendMessage(h, wm_msg.WM_log, ptr, 0);
				System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
			}
			finally
			{
				;
			}
		}
	}
}
