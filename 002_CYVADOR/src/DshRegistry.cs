/*
 * Checks product registration and trial state through native DshRegDll.dll calls, and starts
 * helper programs by bare file name. check_deve_type_registry calls DSH_CheckRegistry for index 5
 * with the product serial's characters, then may start a popup program, at most once per calendar
 * day. check_trial_type_registry examines the trial entry and reads an expiry date string into a
 * 64-byte tracked buffer. It starts a trial message program once per day and, on a nonzero trial
 * result, an end-of-trial program. The once-per-day rule compares a text file's first line with
 * today's yyyyMMdd date.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;
using System.Diagnostics;

using BelviRen;


namespace CYVADOR
{
	public class DshRegistry
	{
		[DllImport("DshRegDll.dll", EntryPoint="_DSH_CheckRegistry@8", CharSet=CharSet.Ansi)]
		public static extern int DSH_CheckRegistry(
			int		index,
			char[] err_str);

		[DllImport("DshRegDll.dll", EntryPoint="_DSH_CheckRegistryExt@12", CharSet=CharSet.Ansi)]
		public static extern int DSH_CheckRegistryExt(
			int		index, 
			char[]	sn_char,
			int		flag);

		[DllImport("DshRegDll.dll", EntryPoint="_DSH_CheckTrialRegistry@12", CharSet=CharSet.Ansi)]
		public static extern int DSH_CheckTrialRegistry(
			int		index, 
			int		days,
			char[]	s_data);


		/// <summary>
		/// Same entry as above; this overload passes an unmanaged buffer that is read back with
		/// PtrToStringAnsi after the call.
		/// </summary>
		[DllImport("DshRegDll.dll", EntryPoint="_DSH_CheckTrialRegistry@12", CharSet=CharSet.Ansi)]
		public  static extern int DSH_CheckTrialRegistry(
			int		index, 
			int		days,
			IntPtr	s_data);

		[DllImport("DshRegDll.dll", EntryPoint="_DshExamineTrialRegistry@4", CharSet=CharSet.Ansi)]
		public	static extern int DshExamineTrialRegistry(int		index);

		//----------------------------------------------

		public const int IX_SHDVR     = 0;
		public const int IX_DSHDR2    = 1;
		public const int IX_CYVADOR3   = 2;
		public const int IX_DSHCENG   = 3;
		public const int IX_DSHGEMLIB = 4;
		public const int IX_CYVADOR4   = 5;

		static string popup_p_name = "cyvador4_popup.exe";

		//-----
		static string POPUP_CK_FILE = "pop_pop_lib.tpo";

		/// <summary>
		/// Trial length, passed as days to DSH_CheckTrialRegistry and in the trial message
		/// arguments.
		/// </summary>
		static int K_PERIOD = 90;

		static string ADMIN_PROGRAM	 = "DshAdmin.exe";
		static string TRIAL_END_EXE	 = "DshEndOfTrial.exe";
		static string TRIAL_MSG_EXE	 = "DshTrialMsg.exe";

		static string EXPIRE_MSG = " CyvaDor5-GEM通信エンジンプログラム";
		static string DATE_FILE = "trydate.txt";
		static string E_TITLE = "CyvaDor5\u3000装置通信エンジン・クラスライブラリ(X86)\r\n\u3000GEM+GEM300+HSMS";


		/// <summary>
		/// Returns -1 when the registry check fails or the popup program cannot start, and 0
		/// otherwise. The index 5 has the same value as IX_CYVADOR4.
		/// </summary>
		public static int check_deve_type_registry()
		{
			int		rc;
		 
			string	sn = product_info.sn;
			char[]	sn_char = sn.ToCharArray();

			int		ix;
			ix = 5;
			rc = DSH_CheckRegistry(ix, sn_char);
			EngAPI.OutLog(" DSH_CheckRegistry() ei=" + rc.ToString());
			if (rc < 0){
				return -1;
			}

			//------------------
			rc = check_popup();

			// check_popup returns nonzero only on its first call on a new date, so the popup
			// starts at most once per day.
			if (rc != 0){
				Process p;

				p = new Process();
				p.StartInfo.FileName = popup_p_name;
				bool i_rc;
						
				i_rc = p.Start();
				if (i_rc == false){
					return -1;
				}
			}

			return 0;
		}
	

		/// <summary>
		/// Returns 0 if the first line of pop_pop_lib.tpo is today's yyyyMMdd; otherwise it
		/// rewrites the file with today's date and returns 1. The loop runs once and serves only as
		/// a block to break from.
		/// </summary>
		static int check_popup()
		{
			//------------------------------------
			DateTime now = DateTime.Now;
			string now_str = now.ToString("yyyyMMdd");
			int ei = 0;

			while(true){
				//----- PopUp Check ------
				if (File.Exists(POPUP_CK_FILE) == true){
					StreamReader sr;

					sr = new StreamReader(POPUP_CK_FILE);

					string s = sr.ReadLine();
					sr.Close();

					if (s == now_str){
						break;
					}
				}

				StreamWriter sw = new 
					StreamWriter(POPUP_CK_FILE);

				sw.WriteLine(now_str);
				sw.Close();
				ei = 1;

				break;
			}
			return ei;
		}
		//-----------------------------
		public static int check_trial_type_registry()
		{
			string	cu_str = "";
			string	ex_date = "";
			char[]	s_data = new char[64] ;
			IntPtr	ptr;
			string	old = "";

			int old_flag = 0;
			int first_flag = 0;
			int ei = 0;

			// A result of -1 starts the admin program; only a failed start stops the check here.
			int rc = DshExamineTrialRegistry(IX_CYVADOR4);

			if (rc == -1){
				Process p = new Process();
				p.StartInfo.FileName = ADMIN_PROGRAM;
						
				bool i_rc = p.Start();
				if (i_rc == false){
					return -1;
				}
			}

			ptr = DSH_Malloc.AllocMem(64, 9050);

			rc = DSH_CheckTrialRegistry(IX_CYVADOR4, K_PERIOD, ptr);
			ex_date = Marshal.PtrToStringAnsi(ptr);

			// A result of 0 keeps old_flag 0, 1 sets it, and any other result also sets it and
			// replaces the date with a placeholder.
			if (rc == 0){
				old_flag = 0;
			}
			else if (rc == 1){
				old_flag = 1;
			}
			else {
				ex_date = "xxxx-xx-xx";
				old_flag = 1;
			}

			//-----
			cu_str = DateTime.Now.ToString("yyyyMMdd");
			//-----

			if (File.Exists(DATE_FILE) == true){
				StreamReader sr ;
				sr = new StreamReader(DATE_FILE) ;

				if (sr != null){
					old = sr.ReadLine();

					// Today's date already in the file means the trial message was shown today.
					if (old == cu_str){
						first_flag = 1;
					}
					sr.Close();
				}
			}

			if (first_flag == 0){
				StreamWriter sw = new StreamWriter(DATE_FILE);
				sw.WriteLine(cu_str);
				sw.Close();

				Process p = new Process();
				// Index, old_flag, period, title and date are joined by spaces, so the arguments
				// begin "5 0 90" or "5 1 90".
				p.StartInfo.Arguments = IX_CYVADOR4.ToString() + " "
					+ old_flag.ToString() + " " + K_PERIOD.ToString()
					+ " " + E_TITLE + " " + ex_date;
				p.StartInfo.FileName = TRIAL_MSG_EXE;
			        
				bool i_rc = p.Start();
			}


			// Any nonzero trial result starts the end-of-trial program and returns -1, whether or
			// not the program starts.
			if (rc != 0){
				Process p = new Process();

				p.StartInfo.Arguments = EXPIRE_MSG;
				p.StartInfo.FileName = TRIAL_END_EXE;
			        
				bool i_rc = p.Start();

				ei = -1;
			}
			else {
				ei = rc;
			}
			DSH_Malloc.FreeMemory(ptr);

			return ei;
		}

		
	}	// end of class
}	// end of namespace
