/*
 * Static helpers that send log text to a registered window, read two resource counters, check for
 * administrator rights, and convert times between text, DT_TIME and the Win32 local clock. OutLog
 * does nothing until set_log_handle has supplied a non-zero handle. make_DateTime_info and
 * make_DateTimeStr16 are inverse conversions, so a 16-character string survives a round trip with
 * hundredths precision. SetDateTime and GetLocalTime(ref DT_TIME) copy fields one by one between
 * DT_TIME and the kernel32 SYSTEMTIME layout.
 */
using System;
using System.Runtime.InteropServices;
using PRILAVEL_DCP;

namespace CYVADOR
	{
	/// <summary>
	/// Summary description for DALRODEX_INFO.
	/// </summary>
	public class DALRODEX_INFO
		{
		/// <summary>
		/// The eight 16-bit fields follow the Win32 SYSTEMTIME order, so the struct can be passed
		/// by ref to the kernel32 imports unchanged. Reordering or retyping them would corrupt the
		/// clock calls.
		/// </summary>
		public struct SystemTime
			{
			public ushort wYear;
			public ushort wMonth;
			public ushort wDayOfWeek;
			public ushort wDay;
			public ushort wHour;
			public ushort wMinute;
			public ushort wSecond;
			public ushort wMiliseconds;
			}

		/// <summary>
		/// Unlike SystemTime, there is no day-of-week field; msecond holds milliseconds, not
		/// hundredths.
		/// </summary>
		public struct DT_TIME
			{
			public ushort year;
			public ushort month;
			public ushort day;
			public ushort hour;
			public ushort minute;
			public ushort second;
			public ushort msecond;
			}

		public static IntPtr mb_event;
		public static int mb_ack;

		[DllImport("kernel32.dll")]
		public static extern bool SetLocalTime(ref SystemTime sysTime);
		/// <summary>
		/// This import shares its name with the managed GetLocalTime(ref DT_TIME) below; the
		/// compiler picks one by the struct type passed.
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool GetLocalTime(ref SystemTime sysTime);

		/// <summary>
		/// IntPtr.Zero means logging is switched off; WM_LOG is the message number that the
		/// receiving window handles.
		/// </summary>
		public static IntPtr fm_handle = IntPtr.Zero;
		public static int WM_LOG=0;

        public static void set_log_handle(IntPtr h, int wmsg)
        {
			fm_handle = h;
			WM_LOG	= wmsg;
        }
		/// <summary>
		/// The text is copied into ANSI task memory and freed as soon as the send returns, so the
		/// receiving window must copy the string rather than keep the pointer.
		/// </summary>
		public static void OutLog(string str)
		{
			if(fm_handle == IntPtr.Zero) return;
			IntPtr strc = Marshal.StringToCoTaskMemAnsi(str);
			WinAPI.SendMessage(fm_handle, WM_LOG, strc, 0);
			Marshal.FreeCoTaskMem(strc);
		}

         public static int get_free_transaction()
        {
			int flags = 0;
            HSMS.D_GetDebugInfo(1, ref flags);        // transaction Resource
            return flags;
        }

        public static int get_free_mgrtab()
        {
            return EngAPI.M_TMGR_S.get_free_count();                            // transation manager Resource
        }

        public static bool IsAdministrator()
        {
		   System.Security.Principal.WindowsIdentity identity = System.Security.Principal.WindowsIdentity.GetCurrent();
          System.Security.Principal.WindowsPrincipal principal = new System.Security.Principal.WindowsPrincipal(identity);
            return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator);
        }
                
        /// <summary>
        /// Expects at least 14 digits in the form YYYYMMDDHHmmss, optionally followed by two
        /// hundredths digits. Shorter input throws from Substring, and non-digits throw from
        /// Convert.ToUInt16.
        /// </summary>
        public static void make_DateTime_info(string st_str, ref DT_TIME dt)
        {
            int  st_str_size = st_str.Length;
            string yr_str  = st_str.Substring(0, 4);          // to YYYY
            string mon_str = st_str.Substring(4, 2);          // to MM
            string day_str = st_str.Substring(6, 2);          // to DD
            string hr_str  = st_str.Substring(8, 2);          // to HH
            string min_str = st_str.Substring(10, 2);         // to mm
            string sec_str = st_str.Substring(12, 2);         // to SS
            // Without the two trailing digits, a 14-character input leaves msecond at zero.
            string msec_str = "0";
            if(st_str_size >= 16)
                {
              msec_str = st_str.Substring(14, 2);       // to FF . milisecond/10
                }

            dt.year     = Convert.ToUInt16(yr_str);
            dt.month    = Convert.ToUInt16(mon_str);
            dt.day      = Convert.ToUInt16(day_str);
            dt.hour     = Convert.ToUInt16(hr_str);
            dt.minute   = Convert.ToUInt16(min_str);
            dt.second   = Convert.ToUInt16(sec_str);
            dt.msecond  = Convert.ToUInt16(msec_str);

            // Hundredths become milliseconds: an FF of 45 gives an msecond of 450.
            dt.msecond = (ushort)(dt.msecond * 10);
        }

        /// <summary>
        /// Two-digit year through % 100, with no milliseconds, for 12 characters in all.
        /// </summary>
        public static void make_DateTimeStr12(ref string str, DT_TIME dt)
        {
            str =  (dt.year % 100).ToString("D2")
                 + dt.month.ToString("D2")
                 + dt.day.ToString("D2")
                 + dt.hour.ToString("D2")
                 + dt.minute.ToString("D2")
                 + dt.second.ToString("D2");
        }

        /// <summary>
        /// The inverse of make_DateTime_info: msecond / 10 truncates, so 457 ms is written as "45".
        /// </summary>
        public static void make_DateTimeStr16(ref string str, DT_TIME dt)
        {
            str =  dt.year.ToString("D4")
                 + dt.month.ToString("D2")
                 + dt.day.ToString("D2")
                 + dt.hour.ToString("D2")
                 + dt.minute.ToString("D2")
                 + dt.second.ToString("D2")
                 + (dt.msecond/10).ToString("D2");
        }
	
			
		/// <summary>
		/// wDayOfWeek stays zero, because DT_TIME carries no weekday.
		/// </summary>
		public static void SetDateTime(DT_TIME dt)
		{
			SystemTime st;
			st = new SystemTime();
			st.wYear   = dt.year;
			st.wMonth  = dt.month;
			st.wDay    = dt.day;
			st.wHour   = dt.hour;
			st.wMinute = dt.minute;
			st.wSecond = dt.second;
			st.wMiliseconds = dt.msecond;
			SetLocalTime(ref st);
		}

		/// <summary>
		/// Reads the clock through the kernel32 import and drops the weekday.
		/// </summary>
		public static void GetLocalTime(ref DT_TIME dt)
		{
			SystemTime st;
			st = new SystemTime();
			GetLocalTime(ref st);
			dt.year   = st.wYear;
			dt.month  = st.wMonth;
			dt.day    = st.wDay;
			dt.hour   = st.wHour;
			dt.minute = st.wMinute;
			dt.second = st.wSecond;
			dt.msecond= st.wMiliseconds;
		}
	}
}
