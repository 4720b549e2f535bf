/*
 * Runs license checks for the product by calling functions imported from a native 64-bit DLL, and
 * starts helper programs depending on the result. The two registry checks differ only in the index
 * they pass and the popup program they start. Both use check_popup, which keeps a date file so the
 * popup starts at most once per calendar day. The trial check uses a second date file the same way
 * to show the trial message once a day, and starts a separate program when the trial check fails.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace CYVADOR {
	public class PrilavelRegistry {
		/// <summary>
		/// Product indices passed as the first argument of the native checks. Within this class
		/// only IX_FENRIREX and IX_FENRIREX_EXT are used.
		/// </summary>
		public const int IX_SHDVR			= 0;
		public const int IX_DSHDR2			= 1;
		public const int IX_CYVADOR3			= 2;
		public const int IX_DSHCENG			= 3;
		public const int IX_DSHGEMLIB		= 4;
		public const int IX_CYVADOR4			= 5;
		public const int IX_FENRIREX			= 12;
		public const int IX_FENRIREX_EXT		= 13;
		[DllImport("PrilavelRegDll-64.dll", CharSet = CharSet.Ansi)]
		public extern static int PRILAVEL_CheckRegistry(int index, char[] err_str);
		[DllImport("PrilavelRegDll-64.dll", CharSet = CharSet.Ansi)]
		public extern static int PRILAVEL_CheckRegistryExt(int index, char[] sn_char, int flag);
		[DllImport("PrilavelRegDll-64.dll", CharSet = CharSet.Ansi)]
		public extern static int PRILAVEL_CheckTrialRegistry(int index, int days, char[] s_data);
		[DllImport("PrilavelRegDll-64.dll", CharSet = CharSet.Ansi)]
		public extern static int PRILAVEL_CheckTrialRegistry(int index, int days, IntPtr s_data);
		[DllImport("PrilavelRegDll-64.dll", CharSet = CharSet.Ansi)]
		public extern static int PrilavelExamineTrialRegistry(int index);
		/// <summary>
		/// Programs and the check file are given as bare names, so Process.Start and File.Exists
		/// resolve them relative to the process's working directory or search path.
		/// </summary>
		static String popup_p_name = "fenrirex_popup.exe";
		static String popup_ext_p_name = "fenrirex_popup_ext.exe";
		static String POPUP_CK_FILE = "pop_pop_lib.tpo";
		public static int check_deve_type_registry() {
			String snstr = QuaviTro.class_SN.sn;
			char[] ec = snstr.ToCharArray();
			int succ = PRILAVEL_CheckRegistry(IX_FENRIREX, ec);
			EngAPI.OutLog(" PRILAVEL_CheckRegistry() ei=" + succ.ToString());
			// Only a negative native result fails the check; zero and positive values both go on
			// to the popup step.
			if(succ < 0) {
				return -1;
			}
			// When DEBUG_REGISTRY_LOCK is set, no popup is started and the method returns 0 after
			// a passing native check.
			if(!EngAPI.DEBUG_REGISTRY_LOCK) {
				succ = check_popup();
				if(succ != 0) {
					System.Diagnostics.Process app_p = new System.Diagnostics.Process();
					app_p.StartInfo.FileName = popup_p_name;
					bool ret = app_p.Start();
					// Start returning false is treated as a failure, but an exception from Start
					// is not caught here.
					if(!ret) {
						return -1;
					}
				}
			}
			return 0;
		}
		/// <summary>
		/// Same flow as check_deve_type_registry, with IX_FENRIREX_EXT and the extended popup
		/// program.
		/// </summary>
		public static int check_product_ext_type_registry() {
			String snstr = QuaviTro.class_SN.sn;
			char[] ec = snstr.ToCharArray();
			int succ = PRILAVEL_CheckRegistry(IX_FENRIREX_EXT, ec);
			EngAPI.OutLog(" PRILAVEL_CheckRegistry() ei=" + succ.ToString());
			if(succ < 0) {
				return -1;
			}
			if(!EngAPI.DEBUG_REGISTRY_LOCK) {
				succ = check_popup();
				if(succ != 0) {
					System.Diagnostics.Process app_p = new System.Diagnostics.Process();
					app_p.StartInfo.FileName = popup_ext_p_name;
					bool ret = app_p.Start();
					if(!ret) {
						return -1;
					}
				}
			}
			return 0;
		}
		public static int check_trial_type_registry() {
			String chkday = "";
			String e_day = "";
			String y_day = "";
			int os = 0;
			int complete = 0;
			int ei = 0;
			// A result of -1 starts the admin program; if that starts, the trial check continues
			// rather than returning.
			int ret = PrilavelExamineTrialRegistry(IX_FENRIREX);
			if(ret == -1) {
				System.Diagnostics.Process app_p = new System.Diagnostics.Process();
				app_p.StartInfo.FileName = ADMIN_PROGRAM;
				bool suc = app_p.Start();
				if(!suc) {
					return -1;
				}
			}
			// A 64-byte native buffer that the native trial check fills with a date string; it is
			// freed just before the final return.
			IntPtr cks = DSH_Malloc.AllocMem(64, (int)HW_EXCEPTION.T_DSHDR_DEF);
			int ck = PRILAVEL_CheckTrialRegistry(IX_FENRIREX, K_PERIOD, cks);
			e_day = Marshal.PtrToStringAnsi(cks);
			// ck 0 gives os 0, ck 1 gives os 1, and any other value gives os 1 and replaces the
			// returned date with a placeholder. os is then passed to the trial message program.
			if(ck == 0) {
				os = 0;
			} else if(ck == 1) {
				os = 1;
			} else {
				e_day = "xxxx-xx-xx";
				os = 1;
			}
			chkday = String.Format("{0:yyyyMMdd}", DateTime.Now);
			// The trial message is shown once per day: if the first line of DATE_FILE equals
			// today's eight-digit yyyyMMdd string, complete is 1 and the message is skipped.
			if(File.Exists(DATE_FILE)) {
				StreamReader sr = new StreamReader(DATE_FILE);
				if(sr != null) {
					y_day = sr.ReadLine();
					if(y_day == chkday) {
						complete = 1;
					}
					sr.Close();
				}
			}
			if(complete == 0) {
				StreamWriter sw = new StreamWriter(DATE_FILE);
				sw.WriteLine(chkday);
				sw.Close();
				System.Diagnostics.Process app_p = new System.Diagnostics.Process();
				// Arguments are joined with single spaces: index, os, K_PERIOD, E_TITLE, then the
				// date from the native buffer.
				app_p.StartInfo.Arguments = IX_FENRIREX + " " + os + " " + K_PERIOD + " " + E_TITLE + " " + e_day;
				app_p.StartInfo.FileName = TRIAL_MSG_EXE;
				app_p.Start();
			}
			// Any non-zero ck, including 1, starts the end-of-trial program and makes the method
			// return -1. Only ck 0 returns 0.
			if(ck != 0) {
				System.Diagnostics.Process app_p = new System.Diagnostics.Process();
				app_p.StartInfo.Arguments = EXPIRE_MSG;
				app_p.StartInfo.FileName = TRIAL_END_EXE;
				app_p.Start();
				ei = -1;
			} else {
				ei = ck;
			}
			DSH_Malloc.FreeMemory(cks);
			return ei;
		}

		/// <summary>
		/// Returns 1 and writes today's date when the file is missing or holds another day. Returns
		/// 0 when the first line already equals today, so a second call on the same day returns 0.
		/// </summary>
		static int check_popup() {
			DateTime now = System.DateTime.Now;
			String today = String.Format("{0:yyyyMMdd}", now);
			int popen = 0;

			if(File.Exists(POPUP_CK_FILE)) {
				StreamReader sr = new StreamReader(POPUP_CK_FILE);
				String lasttime = sr.ReadLine();
				sr.Close();
				if(lasttime == today) {
					return popen;
				}
			}
			StreamWriter sw = new StreamWriter(POPUP_CK_FILE);
			sw.WriteLine(today);
			sw.Close();
			popen = 1;
			return popen;
		}
		/// <summary>
		/// Passed as the days argument of the native trial check and as the third argument of the
		/// trial message program.
		/// </summary>
		static int K_PERIOD				= 90;
		static String ADMIN_PROGRAM		= "PrilavelAdmin.exe";
		static String TRIAL_END_EXE		= "PrilavelEndOfTrial.exe";
		static String TRIAL_MSG_EXE		= "PrilavelTrialMsg.exe";
		static String EXPIRE_MSG		= " FenriRex-GEM通信エンジンプログラム";
		static String DATE_FILE			= "trydate.txt";
		static String E_TITLE			= "FenriRex　装置通信エンジン・クラスライブラリ(X86)\r\n　GEM+GEM300+HSMS";
	
	}
}
