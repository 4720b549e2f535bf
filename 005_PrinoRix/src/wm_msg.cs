/*
 * Defines window message numbers, P/Invoke declarations for Win32 messaging, mutex, event, wait
 * and memory-copy calls, and three WP state tables for load, process and unload. Each table is
 * filled by its setup_ method and read by the matching scan_ method. That method looks up an
 * incoming ceid together with the current state kept by DshWpInfo and, on a hit, may move that
 * state to the entry's next_state. The setup methods must run before scanning, because an
 * untouched table is all zeros, so its first ceid already ends the scan and nothing matches.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using System.Resources;
using System.Media;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// The test app and sim app groups reuse the same numbers: WM_init and WM_pass_info are both
    /// 3000, WM_dir and WM_log both 3001, and so on. A receiver has to know which group the sender
    /// used.
    /// </summary>
    public class wm_msg
    {
        //
        // for test app
        //

        public const int WM_pass_info = 3000;
        /// <summary>
        /// Test app messages run 3000 to 3013 in steps of one, then jump to 3020 for the three lamp
        /// messages.
        /// </summary>
        public const int WM_log = 3001;
        public const int WM_trace_log = 3002;
        public const int WM_hsms_state = 3003;
        public const int WM_comm_state = 3004;
        public const int WM_s6f11_count = 3005;
        public const int WM_bump_ceid_index = 3006;
        public const int WM_s5f1_count = 3007;
        public const int WM_bump_alid_index = 3008;

        public const int WM_btn = 3009;
        public const int WM_load_state = 3010;
        public const int WM_proc_state = 3011;
        public const int WM_unload_state = 3012;
        public const int WM_wp_end = 3013;

        public const int WM_load_lamp = 3020;
        public const int WM_proc_lamp = 3021;
        public const int WM_unload_lamp = 3022;

        //
        // init done after s1f5,s1f6 data loaded
        //

        public const int WM_init = 3000;

        //
        // for sim app
        //

        public const int WM_dir = 3001;
        /// <summary>
        /// Sim app messages continue in steps of one from WM_dir at 3001.
        /// </summary>
        public const int WM_proc_info = 3002;
        public const int WM_state = 3003;
        public const int WM_wp_count = 3004;
        public const int WM_lamp_set = 3005;

        public const int WM_cycle_time = 3006;
        //
        // E87,E94 SDIC Simulation
        //

        public const int WM_carid = 3007;
        public const int WM_rcpid = 3008;
        public const int WM_prjid = 3009;
        public const int WM_cjid = 3010;
        public const int WM_usage = 3011;
        public const int WM_location = 3012;
        public const int WM_control = 3013;

        public const int WM_access = 3014;
        public const int WM_term_msg = 3015;

        public const int WM_alarm = 3016;
        /// <summary>
        /// 3017 is not assigned; WM_refresh follows WM_alarm with a gap of two.
        /// </summary>
        public const int WM_refresh = 3018;
        public const int WM_dgv_tab = 3019;

        /// <summary>
        /// Button and text messages run 3020 to 3032, overlapping the test app lamp numbers 3020 to
        /// 3022.
        /// </summary>
        public const int WM_btnLoad = 3020;
        public const int WM_btnLoadEnd = 3021;
        public const int WM_btnVerifyId = 3022;
        public const int WM_btnOpenFoup = 3023;
        public const int WM_btnSlotMap = 3024;
        public const int WM_btnProcStart = 3025;
        public const int WM_btnProcEnd = 3026;
        public const int WM_btnCloseFoup = 3027;
        public const int WM_btnUnload = 3028;
        public const int WM_btnResetAll = 3029;
        public const int WM_txtPt = 3030;
        public const int WM_txtDock = 3031;
        public const int WM_txtWork = 3032;
    }

    /// <summary>
    /// Each overload of a Win32 function below binds to the same native entry point and differs
    /// only in how its arguments are marshalled.
    /// </summary>
    public class WinAPI
    {
        /// <summary>
        /// The four SendMessage overloads cover each mix of int and IntPtr for wParam and lParam,
        /// so a handle or pointer can go on either side without a cast. SendMessage blocks until
        /// the target window procedure returns.
        /// </summary>
        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, int lp);

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, int lp);

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, IntPtr lp);

        [DllImport("USER32.dll", EntryPoint = "SendMessage")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        // mutex api's
        [DllImport("kernel32.dll", EntryPoint = "CreateMutex")]
        public static extern IntPtr CreateMutex(IntPtr attr, bool own, byte[] name);

        /// <summary>
        /// One CreateMutex form takes the name as a byte array and this one as a .NET string; both
        /// return a handle that has to be closed with CloseHandle.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "CreateMutex")]
        public static extern IntPtr CreateMutex(IntPtr attr, bool own, string name);

        // event objs
        [DllImport("kernel32.dll", EntryPoint = "CreateEvent")]
        public static extern IntPtr CreateEvent(int security, bool man_reset, bool init_state, IntPtr evt_name);

        /// <summary>
        /// SetEvent and ResetEvent move an event made by CreateEvent to signalled and back; with
        /// man_reset true the event stays signalled until ResetEvent is called.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "SetEvent")]
        public static extern bool SetEvent(IntPtr hevent);

        [DllImport("kernel32.dll", EntryPoint = "ResetEvent")]
        public static extern bool ResetEvent(IntPtr hevent);

        /// <summary>
        /// Narrows the 64-bit timeout to the 32-bit milliseconds the native call takes. In an
        /// unchecked context only the low 32 bits survive, so 4294967301 (2^32 + 5) waits 5 ms,
        /// while 0xFFFFFFFF passes through as INFINITE.
        /// </summary>
        public static UInt32 WaitForSingleObject(IntPtr h, UInt64 t)
        {
            return WaitForSingleObjectNative(h, (UInt32)t);
        }

        [DllImport("kernel32.dll", EntryPoint = "WaitForSingleObject")]
        private static extern UInt32 WaitForSingleObjectNative(IntPtr h, UInt32 t);

        // generic object api's
        [DllImport("kernel32.dll", EntryPoint = "ReleaseMutex")]
        public static extern void ReleaseMutex(IntPtr h);

        [DllImport("kernel32.dll", EntryPoint = "CloseHandle")]
        public static extern bool CloseHandle(IntPtr h);

        /// <summary>
        /// Returns the calling thread's last Win32 error code.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "GetLastError")]
        public static extern int GetLastError();

        /// <summary>
        /// Bound to RtlMoveMemory, which copies inNumOfBytes bytes from inSrc to outDest and also
        /// handles overlapping ranges.
        /// </summary>
        [DllImport("Kernel32.Dll", EntryPoint = "RtlMoveMemory")]
        public static extern void CopyMemory(IntPtr outDest, IntPtr inSrc, UInt32 inNumOfBytes);

    }

    /// <summary>
    /// All tables and methods are static, so there is one set of WP tables per process.
    /// </summary>
    public class WP_MSG
    {
        /*
         * WP STATES
         */
        public const int XLOAD = 1;
        /// <summary>
        /// XLOAD, XPROC and XUNLOAD number the three table kinds 1 to 3.
        /// </summary>
        public const int XPROC = 2;
        public const int XUNLOAD = 3;

        /*
         * load_wp table
         */
        public struct TCE_WP_TAB
        {
            /// <summary>
            /// ceid is the event to match; a ceid of 0 ends a table and is never a real entry.
            /// </summary>
            public UInt32 ceid;
            /// <summary>
            /// state is the value the current state must equal for the entry to match; next_state
            /// is written on a match, and -1 leaves the state as it is.
            /// </summary>
            public int state;
            public int sub_state;
            public int next_state;
        };

        /// <summary>
        /// Each table has 64 slots, all zero at start. A table's entries plus its 0 terminator must
        /// fit in those slots, or a scan runs past the end and throws IndexOutOfRangeException.
        /// </summary>
        public static TCE_WP_TAB[] load_ce_wp_tab = new TCE_WP_TAB[64];
        public static TCE_WP_TAB[] proc_ce_wp_tab = new TCE_WP_TAB[64];
        public static TCE_WP_TAB[] unload_ce_wp_tab = new TCE_WP_TAB[64];

        /// <summary>
        /// Returns 1 when ceid and the current load state match an entry, and 0 otherwise; only the
        /// first matching entry is used.
        /// </summary>
        public static int scan_ce_for_load(UInt32 ceid)
        {
            int cur_stat;

            // An active_flag of 0 turns the scan off and leaves the state unchanged.
            if (WpLoad.active_flag == 0) return 0;

            // The state is read once before the loop, so one call moves the state by at most one
            // entry.
            cur_stat = DshWpInfo.get_load_state();

            // Walks entries in order until the first ceid of 0.
            for (int i = 0; load_ce_wp_tab[i].ceid != 0; i++)
            {
                if (load_ce_wp_tab[i].ceid == ceid && cur_stat == load_ce_wp_tab[i].state)
                {
                    // For example, load state 2 with ceid 15794 passes the entry for state 3 and
                    // stops at the entry for state 2, setting the state to 3. A later 15794 then
                    // hits the state 3 entry, whose next_state is -1, and returns 1 without
                    // moving.
                    if (load_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_load_state(load_ce_wp_tab[i].next_state);
                    }
                    // A match returns 1 even when next_state is -1 and nothing changes.
                    return 1;
                }
            }

            return 0;
        }


        /// <summary>
        /// Same lookup as scan_ce_for_load, using the process table, WpProc.active_flag and the
        /// process state in DshWpInfo.
        /// </summary>
        public static int scan_ce_for_proc(UInt32 ceid)
        {
            int cur_stat;

            if (WpProc.active_flag == 0) return 0;

            cur_stat = DshWpInfo.get_proc_state();

            for (int i = 0; proc_ce_wp_tab[i].ceid != 0; i++)
            {
                if (proc_ce_wp_tab[i].ceid == ceid && cur_stat == proc_ce_wp_tab[i].state)
                {
                    if (proc_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_proc_state(proc_ce_wp_tab[i].next_state);
                    }
                    return 1;
                }
            }

            return 0;
        }

        /// <summary>
        /// Same lookup against the unload table, gated by WpUnload.active_flag and using
        /// DshWpInfo's unload state.
        /// </summary>
        public static int scan_ce_for_unload(UInt32 ceid)
        {
            int cur_stat;

            if (WpUnload.active_flag == 0) return 0;

            cur_stat = DshWpInfo.get_unload_state();

            for (int i = 0; unload_ce_wp_tab[i].ceid != 0; i++)
            {
                if (unload_ce_wp_tab[i].ceid == ceid && cur_stat == unload_ce_wp_tab[i].state)
                {
                    if (unload_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_unload_state(unload_ce_wp_tab[i].next_state);
                    }
                    return 1;
                }
            }

            return 0;
        }

        /// <summary>
        /// Writes eleven load entries and then the 0 terminator in slot 11; slots are only
        /// overwritten, so calling it again rebuilds the same table.
        /// </summary>
        public static void setup_load_ce_wp_tab()
        {
            int i = 0;

            // The first entry starts from state 100, which no next_state in this table produces.
            load_ce_wp_tab[i].ceid = 15792; load_ce_wp_tab[i].state = 100;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 1;
            i++;

            load_ce_wp_tab[i].ceid = 15793; load_ce_wp_tab[i].state = 1;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 2;
            i++;

            // ceid 15794 appears four times, each with a different state (3, 2, 7, 6), so at most
            // one of them matches any given state.
            load_ce_wp_tab[i].ceid = 15794; load_ce_wp_tab[i].state = 3;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = -1;
            i++;

            load_ce_wp_tab[i].ceid = 15794; load_ce_wp_tab[i].state = 2;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 3;
            i++;

            load_ce_wp_tab[i].ceid = 15794; load_ce_wp_tab[i].state = 7;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = -1;
            i++;

            load_ce_wp_tab[i].ceid = 15795; load_ce_wp_tab[i].state = 4;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 5;
            i++;

            // 15796 and 15800 both match state 4; 15800 moves it to 5 as 15795 does, while 15796
            // leaves it at 4.
            load_ce_wp_tab[i].ceid = 15796; load_ce_wp_tab[i].state = 4;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = -1;
            i++;

            load_ce_wp_tab[i].ceid = 15800; load_ce_wp_tab[i].state = 4;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 5;
            i++;

            load_ce_wp_tab[i].ceid = 15797; load_ce_wp_tab[i].state = 5;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 6;
            i++;

            load_ce_wp_tab[i].ceid = 15794; load_ce_wp_tab[i].state = 6;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 7;
            i++;

            load_ce_wp_tab[i].ceid = 15798; load_ce_wp_tab[i].state = 7;
            load_ce_wp_tab[i].sub_state = -1; load_ce_wp_tab[i].next_state = 8;
            i++;

            load_ce_wp_tab[i].ceid = 0;
        }

        /// <summary>
        /// Writes seven process entries and then the terminator in slot 7.
        /// </summary>
        public static void setup_proc_ce_wp_tab()
        {
            int i = 0;

            proc_ce_wp_tab[i].ceid = 15801; proc_ce_wp_tab[i].state = 10;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = -1;
            i++;

            proc_ce_wp_tab[i].ceid = 15809; proc_ce_wp_tab[i].state = 11;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = -1;
            i++;

            proc_ce_wp_tab[i].ceid = 15810; proc_ce_wp_tab[i].state = 11;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = 12;
            i++;

            proc_ce_wp_tab[i].ceid = 15817; proc_ce_wp_tab[i].state = 13;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = -1;
            i++;

            // At state 14, 15825 writes 14 back, so the state stays 14 while the call still
            // returns 1; 15826 moves it on to 15.
            proc_ce_wp_tab[i].ceid = 15825; proc_ce_wp_tab[i].state = 14;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = 14;
            i++;

            proc_ce_wp_tab[i].ceid = 15826; proc_ce_wp_tab[i].state = 14;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = 15;
            i++;

            proc_ce_wp_tab[i].ceid = 15827; proc_ce_wp_tab[i].state = 15;
            proc_ce_wp_tab[i].sub_state = -1; proc_ce_wp_tab[i].next_state = 16;
            i++;

            proc_ce_wp_tab[i].ceid = 0;
        }

        /// <summary>
        /// Writes three unload entries and a terminator in slot 3; the first starts from state 102,
        /// and the chain then runs 17, 18, 19.
        /// </summary>
        public static void setup_unload_ce_wp_tab()
        {
            int i = 0;

            unload_ce_wp_tab[i].ceid = 15828; unload_ce_wp_tab[i].state = 102;
            unload_ce_wp_tab[i].sub_state = -1; unload_ce_wp_tab[i].next_state = 17;
            i++;

            // ceid 15792 also opens the load table; each table is scanned on its own, so the same
            // event can act on both.
            unload_ce_wp_tab[i].ceid = 15792; unload_ce_wp_tab[i].state = 17;
            unload_ce_wp_tab[i].sub_state = -1; unload_ce_wp_tab[i].next_state = 18;
            i++;

            unload_ce_wp_tab[i].ceid = 15861; unload_ce_wp_tab[i].state = 18;
            unload_ce_wp_tab[i].sub_state = -1; unload_ce_wp_tab[i].next_state = 19;
            i++;

            unload_ce_wp_tab[i].ceid = 0;
        }
    }
}
