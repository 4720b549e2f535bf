/*
 * Small helpers for console beeps, numeric checks, Shift_JIS byte counts, ANSI strings in
 * unmanaged memory and one-line text files. Pointers from get_str_ptr are released with free_ptr,
 * which uses FreeCoTaskMem to match their allocation.
 */
using System;
using System.IO;
using System.Threading;
using System.Runtime.InteropServices;

using CYVADOR;

namespace CalvoNor {
	public class class_lib
	{
		public static void beep() {
			Console.Beep();
		}

		public static void err_beep() {
			Console.Beep();
			Thread.Sleep(50);
			Console.Beep();
		}

		public static bool check_num_string(string str){
			double d;
			// Accepts anything double.TryParse accepts under the current culture, so integers and
			// decimals both pass.
			return double.TryParse(str, out d);
		}

		public static int get_str_byte_length(string str){
			// Counts bytes as Shift_JIS encodes them, so full-width characters count as two.
			System.Text.Encoding enc = System.Text.Encoding.GetEncoding("Shift_JIS");
			int ret = enc.GetByteCount(str);
			return ret;
		}


		public static string get_ptr_str(IntPtr ptr){
			if (ptr == IntPtr.Zero) {
				return "";
			}
			return Marshal.PtrToStringAnsi(ptr);
		}

		public static IntPtr get_str_ptr(string str){
			IntPtr ret = IntPtr.Zero;
			if (str == "") {
				// An empty string still gets a 2-byte block, so callers always receive a pointer
				// to free, and its contents are zeroed.
				ret = Marshal.AllocCoTaskMem(2);  //文字列
				Marshal.WriteInt16(ret, 0);
			} else {
				ret = Marshal.StringToCoTaskMemAnsi(str);
			}
			return ret;
		}

		public static void free_ptr(IntPtr ptr){
			if (ptr == IntPtr.Zero) {
				return;
			}
			Marshal.FreeCoTaskMem(ptr);
		}

		public static string get_saved_string(string fname)
		{
			if(!File.Exists(fname)) {
				return "";
			}
			StreamReader sr = new StreamReader(fname);
			string buf;
			// Only the first line is kept, and an empty file gives "".
			if ((buf = sr.ReadLine()) == null) {
				buf = "";
			}
			sr.Close();
			return buf;
		}

		public static void save_string(string fname, string str)
		{
			// The file is overwritten, not appended to.
			StreamWriter sw = new StreamWriter(fname);
			sw.WriteLine(str);
			sw.Close();
		}
	}
}
