/*
 * Starts and stops a GEM/HSMS communication engine and exposes its shared state through static
 * members. start() brings it up in numbered steps, in this order: memory pool, log, configuration,
 * variable tables, variable file, driver, worker threads, backup restore and backup thread. stop()
 * reverses this and waits for every worker flag to clear. The object tables (M_EC … M_SUBST),
 * config and the activated/mem_init_flag guards are static, so one running engine is shared by
 * every caller. With edit_mode 0 the engine runs fully; any other value loads configuration and
 * variables but skips the driver, the message threads and the backup restore.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Threading;
using BelviRen;
using System.Windows.Forms;

namespace CYVADOR
{
    public class EngAPI
    {
        /// <summary>
        /// Engine type codes; product_type holds one of them and also serves as the index into
        /// type_name, so only 0..2 are valid.
        /// </summary>
        public const int TRIAL_TYPE = 0;
        public const int PRODUCT_TYPE = 1;
        public const int DEVE_TYPE = 2;
        /// <summary>
        /// 0 runs the full engine (driver, message threads, backup restore); any other value,
        /// including the default 1, makes start() and stop() skip them.
        /// </summary>
        public static int
           edit_mode = 1;
        /// <summary>
        /// activated gates stop() so teardown runs only after start() set it. mem_init_flag keeps
        /// the memory pool from being initialised twice. step_no records the last start step that
        /// was reached.
        /// </summary>
        private static int
            activated = 0,
            mem_init_flag = 0,
            step_no = 0,
            control_side = class_const.SIDE_EQ;   /* HOST=0,Equipment=1 */
        private static int
            product_type = 0;   /*engine type; /* 0:Trial, 1:Product, 2:Development */
        /// <summary>
        /// Indexed by product_type in get_engine_type(), so its order must match TRIAL_TYPE,
        /// PRODUCT_TYPE and DEVE_TYPE.
        /// </summary>
        private static string[]
            type_name = new string[3]
        {"CyvaDor5 Communication Engine Trial type",
         "CyvaDor5 Communication Engine Produc type",
         "CyvaDor5 Communication Engine Develop type"};
        public static TCONFIG_INFO config = new TCONFIG_INFO();         /* Gem configuration info */
        /// <summary>
        /// Capacities passed to each table constructor in Create_Var(); changing them only takes
        /// effect on the next start().
        /// </summary>
        public static int
            max_ecid = 256,
            max_svid = 512,
            max_dvid = 512,
            max_rpid = 512,
            max_ceid = 512,
            max_alid = 512,
            max_ppid = 256,
            max_fppid = 256,
            max_rcpid = 256,
            max_carid = 256,
            max_substid = 256,
            max_prjid = 256,
            max_cjid = 256,
            max_traceid = 128;
        /// <summary>
        /// fm_h receives OutLog messages as WinAPI.WM_log; log_handle with wm_log receives UpLog
        /// messages. The two are set independently.
        /// </summary>
        public static IntPtr
            fm_h = IntPtr.Zero, /* form handle */
            log_handle = IntPtr.Zero; /* window handle */
        public static int wm_log = -1;

        /* Variables */
        public static class_EC      M_EC;           /* EC object */
        public static class_SV      M_SV;           /* SV object */
        public static class_DV      M_DV;           /* DV object */
        public static class_Report  M_RP;           /* Report object */
        public static class_CE      M_CE;           /* Collection event object */
        public static class_AL      M_AL;           /* Alarm object */
        public static class_PP      M_PP;           /* PP object */
        public static class_FPP     M_FPP;          /* FPP object */
        public static class_RCP     M_RCP;          /* RCP object */
        public static class_CAR     M_CAR;          /* Carrier Object */
        public static class_SUBST   M_SUBST;        /* Subst(Wafer, WaferRing, Reticle) Object */
        public static class_PRJ     M_PRJ;          /* PRJ object */
        public static class_CJ      M_CJ;           /* CJ Object */
        public static class_TRACE   M_TRACE;       /* TProcess Variable Object */
        public static class_Spool   M_SPOOL;        /* Spool information */
        /// <summary>
        /// Created in init() on every start, before the configuration and variable tables exist.
        /// </summary>
        public static TMGR_SEND    M_TMGR_S;        /* Timer Controll Message */
        public static class_LOG             logClass;
        /// <summary>
        /// Number of 1 ms polls wait_rsp_sent makes; 0 disables the wait.
        /// </summary>
        private static uint rsp_sent_wait_time = 0;
        /// <summary>
        /// Target widths used when the free-length flags ask get_mdln/get_softrev to pad.
        /// </summary>
        private static int mdln_size = 6, softrev_size = 6;
        private static int mdln_len_free = 0, softrev_len_free = 0;
        /// <summary>
        /// Byte width that arrange_altx pads or truncates alarm text to; set_altx_size ignores
        /// values of 0 or less.
        /// </summary>
        private static int altx_size = 40;

        public string EQ_FILE = "";
        public string INFO_FILE = "";

        public static int get_edit_mode()
        {
            return edit_mode;
        }

        public static void set_edit_mode(int mode)
        {
            edit_mode = mode;
        }
        public static void set_control_side(int side)
        {
            control_side = side;
        }

        public static int get_control_side()
        {
            return control_side;
        }

        public static string get_engine_type()
        {
            return type_name[product_type];
        }

        /// <summary>
        /// Idempotent: a second call does nothing until stop() resets mem_init_flag to 0.
        /// </summary>
        public static void init_PRILAVEL_Malloc()
        {
            if (mem_init_flag != 0) return;
            PRILAVEL_Malloc.init();
            mem_init_flag = 1;
        }

        public static void term_PRILAVEL_Malloc()
        {
            PRILAVEL_Malloc.term();
        }

        public static string get_SN()
        {
            return product_info.sn;
        }

        public int restore_bkup = 0;

        public string err_msg = "";

        public EngAPI()
        {
        }

        /// <summary>
        /// Builds the internal timer object and fills the static command, object-type and action
        /// lookup tables; start() calls it after logging is set up and before the configuration is
        /// read.
        /// </summary>
        public void init()
        {
            /* internal-timer */
            M_TMGR_S = new TMGR_SEND();
            class_PRJ_TAB.InitPrjCmdTab();
            class_ObjTab.InitObjTypeAndAttrIdTab();
            class_CACT_TAB.init_cact_action_tab();
            class_CACT_TAB.init_cact_attrid_tab();
        }

        public void set_form_handle(IntPtr h)
        {
            fm_h = h;
        }

        public static void set_log_handle(IntPtr handle, int msgid)
        {
            log_handle = handle;
            wm_log = msgid;
        }

        /// <summary>
        /// Prefixes "&gt;&gt; " and sends an ANSI copy to log_handle with message id wm_log. The
        /// copy is freed as soon as SendMessage returns, so the receiving window must read the text
        /// while it handles the message.
        /// </summary>
        public static void UpLog(string str)
        {
            
            str = ">> " + str;   
            IntPtr p = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(log_handle, wm_log, p, 0);
            Marshal.FreeCoTaskMem(p);      
        }


        /// <summary>
        /// The pointer is converted to text by class_data_lib according to format, and the result
        /// goes out through UpLog, so the line carries a second "&gt;&gt; " prefix.
        /// </summary>
        public static void UpLog_ptr_to_str_by_format(string name, IntPtr ptr, int format)
        {
           string d = class_data_lib.ptr_to_string_by_format(ptr, format);
            UpLog(">> data :  " + name + " 値 =" + d);
        }

        // test用の start
        public int start( string equip_file, string eqinfo_file)
        {
            int result = 0;
            EQ_FILE = equip_file;
            INFO_FILE = eqinfo_file;
            return result;
        }

        /// <summary>
        /// Returns 0 on success and -1 on failure, with err_msg set to " !!! " plus the reason.
        /// step_no advances 1..6 as each stage is passed. The log object is created first so that
        /// every OutLog below also reaches the log file.
        /// </summary>
        public int start(string equip_file, string comm_file, int restore_bkup, ref string err_msg)
        {
            err_msg = "";
            int result = 0;
            init_PRILAVEL_Malloc();
            /* To output log we should first create log-object */
            logClass = new class_LOG();
            string dir = System.Environment.CurrentDirectory;
            logClass.init_log_file(dir);
            /* initialize EngStatus */
            class_EngStatus.init();
                        
            string err = "";
            OutLog("---------------------------------------------------------------");
            OutLog("** CyvaDor5 - Gem Communication Engine Start");
            OutLog("             SN = " + get_SN());
            OutLog("---------------------------------------------------------------");
            init();
            OutLog("   Equipment start file        : " + equip_file);
            OutLog("   Variable definition file    : " + config.eq_info_file);
            OutLog("   HSMS driver definition file : " + comm_file);
            OutLog("");
            /* Setup configuration */
            config.config_file = equip_file;
            config.comm_def = comm_file;
            step_no = 1;
            // Reads the equipment start file into config; on failure only the log is stopped,
            // because nothing else has been started yet.
            result = class_CONFIG.setup_configuration(equip_file, ref err);
            if (result < 0)
            {
                logClass.stop_log();
                err_msg = " !!! " + err;
                return -1;
            }
            step_no = 2;
            /* create variables */
            Create_Var();
            step_no = 3;
            /* Load variable file and build all variables*/
            err = "";
            result = class_vconf.load_variable(config.eq_info_file, ref err);
            if (result < 0)
            {
                Thread.Sleep(30);
                logClass.stop_log();
                err_msg = " !!! " + err;
                return -1;
            }
            step_no = 4;
            if (get_edit_mode() == 0)
            {
                // Backup files and the driver are set up only in run mode (edit_mode 0).
                class_backup.setup_all_backup_file();
                /* Start-Up driver */
                result = class_DriverIF.start_driver(ref err);
                if (result < 0)
                {
                    logClass.stop_log();
                    err_msg = " !!! " + err;
                    return -1;
                }
            }
            /* Initialize icode name dictionary */
            HSMS.init_icode_name();
            step_no = 5;
            /* start internal-timer thred */
            if (get_edit_mode() == 0)
            {
                MsgSendReq.start_send_req_thread();     /* Send Request */
                MsgSendReq.start_recv_rsp_thread();     /* Recv Response on Request */
                MsgRecvPri.start_recv_req_thread();     /* Recv Reqeust */
                MsgRecvPri.start_send_rsp_thread();     /* Send Response */
                MsgRecvProc.start_proc_req_thread();    /* Procedure to reqeust */
                class_MsgPassPri.start_recv_req_thread();
                class_Reserved_V.reset_all_reserved_variable(); /* Reset all reserved variable */
                M_SV.start_clock_thread();                   /* Start-Up Clock Updating Thread */
                TraceMonitor.start_trmon_thread();
            }
            step_no = 6;
            // Restore runs only after the tables are loaded and the threads are running. activated
            // is set to 1 before failed_start so that stop() does not return early and the started
            // threads and driver are torn down.
            if (get_edit_mode() == 0)
                if (restore_bkup != 0)
                {
                    /* Restore Backup file */
                    result = restore_backup();
                    if (result < 0)
                    {
                        err_msg = " !!! Failed in retoring backup file";
                        activated = 1;
                        failed_start();
                        return -1;
                    }
                }
            // Backup flags, service and thread are started in every mode, so stop() stops the
            // backup thread on both of its branches.
            class_backup.init_backup_flag(1);
            class_backup.init_backup_service();
            class_backup.start_backup_thread();

            result = step_no;
            activated = 1;
            OutLog("---------------------------------------------------------------");
            return 0;
        }

        /// <summary>
        /// Runs the full stop() teardown, then clears step_no and activated so a later start()
        /// begins from scratch.
        /// </summary>
        private void failed_start()
        {
           
            stop();
            step_no = 0;
            activated = 0;
        }

        /// <summary>
        /// In run mode, restores each table's backup in the order EC, SV, DV, CE, RP, PP, CAR,
        /// SUBST, FPP, RCP, CJ, PRJ by calling restore_info(1). The while(true) block runs once,
        /// and break leaves it at the first failure. On failure a message box names the table, e.g.
        /// "!! CAR failed in restoring backup data", and -1 is returned; outside run mode it
        /// returns 0 without touching any file.
        /// </summary>
        public int restore_backup()
        {
            string errmsg = "";
            if (get_edit_mode() != 0)
            {
                return 0;
            }
            while (true)
            {
                /* Restore EC info */
                if (class_restore_EC.restore_info(1) < 0)
                {
                    errmsg = "EC";
                    break;
                }
                /* Restore SV info */
                if (class_restore_SV.restore_info(1) < 0)
                {
                    errmsg = "SV";
                    break;
                }
                /* Restore DV info */
                if (class_restore_DV.restore_info(1) < 0)
                {
                    errmsg = "DV";
                    break;
                }
                /* Restore CE info */
                if (class_restore_CE.restore_info(1) < 0)
                {
                    errmsg = "CE";
                    break;
                }
                if (class_restore_RP.restore_info(1) < 0)
                {
                    errmsg = "RP";
                    break;
                }
                /* Restore PPID info */
                if (class_restore_PP.restore_info(1) < 0)
                {
                    errmsg = "PP";
                    break;
                }
                if (class_restore_CAR.restore_info(1) < 0)
                {
                    errmsg = "CAR";
                    break;
                }
                if (class_restore_SUBST.restore_info(1) < 0)
                {
                    errmsg = "SUBST";
                    break;
                }
                if (class_restore_FPP.restore_info(1) < 0)
                {
                    errmsg = "FPP";
                    break;
                }
                /* Restore RCP info */
                if (class_restore_RCP.restore_info(1) < 0)
                {
                    errmsg = "RCP";
                    break;
                }
                if (class_restore_CJ.restore_info(1) < 0)
                {
                    errmsg = "CJ";
                    break;
                }
                if (class_restore_PRJ.restore_info(1) < 0)
                {
                    errmsg = "PRJ";
                    break;
                }
                break;
            }
            if (errmsg != "")
            {
                errmsg = "!! " + errmsg + " failed in restoring backup data";
                MessageBox.Show(errmsg);
                return -1;
            }

            return 0;
        }
        /// <summary>
        /// Does nothing unless start() completed or failed_start set activated.
        /// </summary>
        public void stop()
        {
            if (activated == 0) return;
            OutLog("---------------------------------------------------------------");
            // In run mode the driver is stopped before the threads that use it, and
            // wait_all_thread_out blocks until each worker reports inactive. The tables are
            // disposed only after that, so no thread is still reading them.
            if (get_edit_mode() == 0)
            {
                /* 通信ドライバを停止 */
                class_DriverIF.stop_driver();
                /* 送信スレッドの停止 */
                MsgSendReq.stop_send_req_thread();
                /* 返答受信スレッドの停止 */
                MsgSendReq.stop_recv_rsp_thread();
                /* 受信スレッドの停止 */
                MsgRecvPri.stop_recv_req_thread();
                /* 返信スレッドの停止 */
                MsgRecvPri.stop_send_rsp_thread();
                /* 受信プロシージャスレッドの停止 */
                MsgRecvProc.stop_proc_req_thread();
                class_MsgPassPri.stop_recv_req_thread();
                /* duration スレッドの停止 */
                M_SV.stop_clock_thread();
                /* trace monitor 停止 */
                TraceMonitor.stop_trmon_thread();
                /* limit monitor thread の停止 */
                class_LimitMonitor.stop_event_monitor();
                /* enable thread の停止 */
                class_EnableComm.stop_enable_thread();
                /* backup thread の停止*/
                class_backup.stop_backup_thread();
                /* どのすれっども終了するのを待つ */
                wait_all_thread_out();
            }
            else
            {
                /* backup thread の停止*/
                class_backup.stop_backup_thread();
                while (class_backup.get_active_flag() != 0) Thread.Sleep(2);
            }
            /* dispose variables */
            Dispose_Variable();
            activated = 0;
            logClass.stop_log();
            Thread.Sleep(10);
            // The short sleep after stop_log comes before the leak dump and pool term. Clearing
            // mem_init_flag lets the next start() reinitialise the pool.
            PRILAVEL_Malloc.dump_memory_leak();
            PRILAVEL_Malloc.term();
            mem_init_flag = 0;
        }

        /* create variable */
        public static void Create_Var()
        {
            M_EC = new class_EC(max_ecid);
            M_SV = new class_SV(max_svid);
            M_DV = new class_DV(max_dvid);
            M_AL = new class_AL(max_alid);
            M_RP = new class_Report(max_rpid);
            M_CE = new class_CE(max_ceid);
            M_TRACE = new class_TRACE(max_traceid);
            M_PP = new class_PP(max_ppid);
            M_FPP = new class_FPP(max_fppid);
            M_RCP = new class_RCP(max_rcpid);
            M_PRJ = new class_PRJ(max_prjid);
            M_CJ = new class_CJ(max_cjid);
            M_CAR = new class_CAR(max_carid);
            M_SUBST = new class_SUBST(max_substid);
            M_SPOOL = new class_Spool();
            M_TRACE = new class_TRACE(max_traceid);
        }


        /// <summary>
        /// M_SUBST is the null check for the whole set, because Create_Var assigns every table
        /// together; after a dispose all the disposed tables are null, so a repeated call returns
        /// at once.
        /// </summary>
        public static void Dispose_Variable()
        {
            if (M_SUBST == null) return;
            M_SUBST.Dispose();
            M_CAR.Dispose();
            M_CJ.Dispose();
            M_PRJ.Dispose();
            M_RCP.Dispose();
            M_FPP.Dispose();
            M_PP.Dispose();
            M_CE.Dispose();
            M_RP.Dispose();
            M_DV.Dispose();
            M_SV.Dispose();
            M_EC.Dispose();
            M_TRACE.Dispose();
            M_AL.Dispose();
            M_SUBST = null;
            M_CAR = null;
            M_CJ = null;
            M_PRJ = null;
            M_RCP = null;
            M_FPP = null; M_PP = null;
            M_CE = null;
            M_RP = null;
            M_DV = null;
            M_SV = null;
            M_EC = null;
            M_TRACE = null;
            M_AL = null;
        }


        /* これはEngProcMain thread, SendRequest Thread, Receive Thread の
         * 全てのスレッドが終了するまで関数から抜けてこない。*/
        private void wait_all_thread_out()
        {
            int flag = 0;
            while (true)
            {
                Thread.Sleep(2);
                flag = class_EnableComm.get_active_flag();
                if (flag != 0) continue;
                flag = class_EnableComm.get_active_flag2();
                if (flag != 0) continue;
                flag = class_DriverIF.get_active_flag();
                if (flag != 0) continue;
                flag = MsgSendReq.get_active_flag();
                if (flag != 0) continue;
                flag = MsgSendReq.get_active_flag2();
                if (flag != 0) continue;
                flag = MsgRecvPri.get_active_flag();
                if (flag != 0) continue;
                flag = MsgRecvPri.get_active_flag2();
                if (flag != 0) continue;
                flag = MsgRecvProc.get_active_flag();
                if (flag != 0) continue;
                flag = class_MsgPassPri.get_active_flag();
                if (flag != 0) continue;
                flag = M_SV.get_active_flag();
                if (flag != 0) continue;
                flag = TraceMonitor.get_active_flag();
                if (flag != 0) continue;
                flag = class_LimitMonitor.get_active_flag();
                if (flag != 0) continue;
                flag = class_EnableComm.get_active_flag();
                if (flag != 0) continue;
                flag = class_backup.get_active_flag();
                if (flag != 0) continue;
                break;
            }
        }

        public static string get_backup_dir()
        {
            return config.bkup_path;
        }

        /// <summary>
        /// Asks the HSMS layer whether the configured communication device is ready; the meaning of
        /// the returned code comes from HSMS.D_CheckReady.
        /// </summary>
        public static int get_HSMS_state()
        {
            return HSMS.D_CheckReady(config.comm_device);
        }

        /// <summary>
        /// Returns -1 if no SVID is reserved for the communicating state. If the SV value cannot be
        /// read it falls back to the state kept in class_EngStatus; otherwise it returns the stored
        /// byte.
        /// </summary>
        public static int get_GEM_comm_state()
        {
            uint svid = 0;
            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref svid) == -1)
                return -1;
            byte comm_state = 0;
            int ret = M_SV.get_value(svid, ref comm_state);
            if (ret < 0) return class_EngStatus.get_comm_state();
            else return (int)comm_state;
        }

        /// <summary>
        /// class_EngStatus is updated before the SVID lookup, so even when the reserved SVID is
        /// missing (return -1) the fallback used by get_GEM_comm_state still sees the new state.
        /// The value is stored as one byte, so only the low 8 bits of state reach the SV.
        /// </summary>
        public static int set_engine_comm_state(int state)
        {
            uint svid = 0;
            class_EngStatus.set_comm_state(state);
            byte comm_state = (byte)state;
            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref svid) == -1)
                return -1;
            return M_SV.set_value(svid, comm_state);
        }

        public static void set_rsp_sent_wait_time(uint t)
        {
            rsp_sent_wait_time = t;
        }

        public static uint get_rsp_sent_wait_time()
        {
            return rsp_sent_wait_time;
        }

        /// <summary>
        /// Polls whether transaction trid is still busy up to rsp_sent_wait_time times, sleeping 1
        /// ms between polls. It returns 0 as soon as the transaction is no longer busy, or at once
        /// if the wait is disabled, and 1 if it is still busy after the last poll. For example,
        /// with a wait time of 20 and a transaction that frees after 5 polls, it returns 0 after
        /// about 5 sleeps.
        /// </summary>
        public static uint wait_rsp_sent(uint trid)
        {
            if (rsp_sent_wait_time == 0)
                return 0;
            for (var i = 0; i < rsp_sent_wait_time; i++)
            {
                if (HSMS.D_CheckTridBusy(trid) == 0) return 0;
                Thread.Sleep(1);
            }
            return 1;
        }

        public static void set_mdln_len_free(int flag)
        {
            mdln_len_free = flag;
        }

        public static int get_mdln_free_len()
        {
            return mdln_len_free;
        }

        public static void set_softrev_len_free(int flag)
        {
            softrev_len_free = flag;
        }

        public static int get_softrev_free_len()
        {
            return softrev_len_free;
        }

        /// <summary>
        /// This getter and the two below return uint.MaxValue as a not-found value when no ID of
        /// that kind is reserved.
        /// </summary>
        public static uint get_comm_state_svid()
        {
            uint id = 0;
            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref id) < 0)
                return uint.MaxValue;
            return id;
        }

        public static uint get_mdln_id()
        {
            uint id = 0;
            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_MDLN, ref id) < 0)
                return uint.MaxValue;
            return id;
        }

        public static uint get_softrev_id()
        {
            uint id = 0;
            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_SOFTREV, ref id) < 0)
                return uint.MaxValue;
            return id;
        }

        /// <summary>
        /// The ref parameters are only read; the caller's variables are not changed.
        /// </summary>
        public static void set_mdln_softrev_size(ref int m_size, ref int s_size)
        {
            mdln_size = m_size;
            softrev_size = s_size;
        }

        public static int get_mdln_size()
        {
            return mdln_size;
        }

        public static int get_softrev_size()
        {
            return softrev_size;
        }

        /// <summary>
        /// Reads the reserved MDLN equipment constant as ANSI text and trims it. When the
        /// free-length flag is 1 the result is passed to class_str.RightPad with mdln_size (default
        /// 6); otherwise the trimmed text is returned. A missing ECID gives six spaces and a null
        /// value gives four spaces.
        /// </summary>
        public static string get_mdln()
        {
            uint id = 0;
            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_MDLN, ref id) < 0)
                return "      ";
            TV_INFO tv = new TV_INFO();
            tv = M_EC.get_TV_INFO(id);
            if (tv.value == IntPtr.Zero)
                return "    ";
            string str = Marshal.PtrToStringAnsi(tv.value);
            str = str.Trim();
            if (get_mdln_free_len() != 1)
                return str;
            str = class_str.RightPad(str, mdln_size);
            return str;
        }

        /// <summary>
        /// Same steps as get_mdln, using the reserved SOFTREV constant, the softrev free-length
        /// flag and softrev_size.
        /// </summary>
        public static string get_softrev()
        {
            uint id = 0;
            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_SOFTREV, ref id) < 0)
                return "      ";
            TV_INFO tv = new TV_INFO();
            tv = M_EC.get_TV_INFO(id);
            if (tv.value == IntPtr.Zero)
                return "    ";
            string str = Marshal.PtrToStringAnsi(tv.value);
            str = str.Trim();
            if (get_softrev_free_len() != 1)
                return str;
            str = class_str.RightPad(str, softrev_size);
            return str;
        }

        public static void set_altx_size(int size)
        {
            if (size <= 0) return;
            altx_size = size;
        }

        public static int get_altx_size()
        {
            return altx_size;
        }
        /// <summary>
        /// Fits alarm text to altx_size bytes. Text already that long is returned unchanged, and
        /// shorter text is padded with spaces to altx_size characters. Longer text is marshalled to
        /// ANSI, its first altx_size bytes are copied and decoded as ASCII, so with the default 40
        /// a 45-byte string keeps its first 40 bytes. The length test counts bytes through
        /// class_str.get_str_byte_length, not characters.
        /// </summary>
        public static string arrange_altx(string altx)
        {
            int len = class_str.get_str_byte_length(altx);
            if (len == altx_size) return altx;
            if (len < altx_size) return altx.PadRight(altx_size);
            IntPtr ptr = Marshal.StringToCoTaskMemAnsi(altx);
            byte[] b = new byte[altx_size];
            Marshal.Copy(ptr, b, 0, altx_size);
            altx = Encoding.ASCII.GetString(b);
            Marshal.FreeCoTaskMem(ptr);
            return altx;
        }

        /// <summary>
        /// Writes to the form's log window through fm_h and, once start() has created logClass,
        /// also to the log file. Messages sent before that reach only the window.
        /// </summary>
        public static void OutLog(string str)
        {
            IntPtr p = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(fm_h, WinAPI.WM_log, p, 0);
            Marshal.FreeCoTaskMem(p);
            if (logClass != null)
            {
                logClass.put_log(str);
            }
        }

        public static void set_ev_handler(class_CALLBACK.PrilavelMsgPollEventHandler handler)
        {
            class_MsgPassPri.set_ev_handler(handler);
        }

        /// <summary>
        /// One shared delegate instance is passed to every SendResponse call instead of creating a
        /// new one each time.
        /// </summary>
        static class_CALLBACK.callback_rsp_end cback = new class_CALLBACK.callback_rsp_end(callback);

        /// <summary>
        /// Hands the message and transaction id to MsgRecvPri for sending; trid is cast to int, and
        /// the result of send_rsp is returned unchanged.
        /// </summary>
        public static int SendResponse(ref DSHMSG smsg, uint trid)
        {
            int ret = MsgRecvPri.send_rsp(ref smsg, (int)trid, cback);
            return ret;
        }

        /// <summary>
        /// Invoked as the end-of-response callback: it frees the DSHMSG it receives with
        /// HSMS_LIB.free_DSHMSG and returns 0 whatever the status.
        /// </summary>
        private static int callback(ref DSHMSG smsg, int trid, int status)
        {
            HSMS_LIB.free_DSHMSG(ref smsg);
            return 0;
        }

        /// <summary>
        /// Passes the limit-event handler to class_LimitMonitor; stop() later stops that monitor
        /// and waits for its active flag.
        /// </summary>
        public static void start_limit_monitor(class_CALLBACK.LimitEventHandler callback)
        {
            class_LimitMonitor.start_event_monitor(callback);
        }

        public static void set_S1F13_send(int x)
        {
            config.s1f13_send = x;
        }

        public static int get_S1F13_send()
        {
            return config.s1f13_send;
        }

        /// <summary>
        /// Each set/get pair below forwards to class_backup with that table's BE_ selector; return
        /// values come straight from class_backup.
        /// </summary>
        public static int set_EC_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_EC, flag);
        }
        public static int set_SV_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_SV, flag);
        }
        public static int set_DV_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_DV, flag);
        }
        public static int set_RP_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_RP, flag);
        }
        public static int set_CE_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_CE, flag);
        }
        public static int set_PP_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_PP, flag);
        }
        public static int set_FPP_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_FPP, flag);
        }
        public static int set_RCP_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_RCP, flag);
        }
        public static int set_CAR_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_CAR, flag);
        }
        public static int set_SUBST_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_SUBST, flag);
        }
        public static int set_PRJ_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_PRJ, flag);
        }
        public static int set_CJ_backuop_flag(int flag)
        {
            return class_backup.set_backup_flag(class_backup.BE_CJ, flag);
        }
        public static int get_EC_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_EC);
        }
        public static int get_SV_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_SV);
        }
        public static int get_DV_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_DV);
        }
        public static int get_RP_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_RP);
        }
        public static int get_CE_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_CE);
        }
        public static int get_PP_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_PP);
        }
        public static int get_FPP_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_FPP);
        }
        public static int get_RCP_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_RCP);
        }
        public static int get_CAR_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_CAR);
        }
        public static int get_SUBST_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_SUBST);
        }
        public static int get_PRJ_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_PRJ);
        }
        public static int get_CJ_backuop_flag()
        {
            return class_backup.get_backup_flag(class_backup.BE_CJ);
        }

        /// <summary>
        /// Runs restore_info(0) for each table in the order EC, SV, DV, RP, CE, PP, FPP, RCP, CAR,
        /// SUBST, PRJ, CJ and stops at the first negative result. index then holds that position, 0
        /// to 11. For example, if EC passes and SV fails, index is 1, error is "SV backup file
        /// check error" and -1 is returned. On success error is cleared, index is left untouched
        /// and 0 is returned.
        /// </summary>
        public static int check_backup_all(ref string dir, ref int index, ref string error)
        {
            int ret = -1;
            while (true)
            {
                if (check_backup_EC(ref error) < 0)
                {
                    index = 0;
                    break;
                }
                if (check_backup_SV(ref error) < 0)
                {
                    index = 1;
                    break;
                }
                if (check_backup_DV(ref error) < 0)
                {
                    index = 2;
                    break;
                }
                if (check_backup_RP(ref error) < 0)
                {
                    index = 3;
                    break;
                }
                if (check_backup_CE(ref error) < 0)
                {
                    index = 4;
                    break;
                }
                if (check_backup_PP(ref error) < 0)
                {
                    index = 5;
                    break;
                }
                if (check_backup_FPP(ref error) < 0)
                {
                    index = 6;
                    break;
                }
                if (check_backup_RCP(ref error) < 0)
                {
                    index = 7;
                    break;
                }
                if (check_backup_CAR(ref error) < 0)
                {
                    index = 8;
                    break;
                }
                if (check_backup_SUBST(ref error) < 0)
                {
                    index = 9;
                    break;
                }
                if (check_backup_PRJ(ref error) < 0)
                {
                    index = 10;
                    break;
                }
                if (check_backup_CJ(ref error) < 0)
                {
                    index = 11;
                    break;
                }
                ret = 0;
                break;
            }
            // error holds whatever the failing check wrote into it, and the suffix is appended
            // after that text.
            if (ret < 0)
            {
                error = error + " backup file check error";
            }
            else
            {
                error = "";
            }
            return ret;
        }
        /// <summary>
        /// Each check_backup_ method stores a table label in error and returns that table's
        /// restore_info(0) result; restore_backup uses the same classes with argument 1.
        /// </summary>
        public static int check_backup_EC(ref string error)
        {
            error = "EC";
            return class_restore_EC.restore_info(0);
        }
        public static int check_backup_SV(ref string error)
        {
            error = "SV";
            return class_restore_SV.restore_info(0);
        }
        public static int check_backup_DV(ref string error)
        {
            error = "DV";
            return class_restore_DV.restore_info(0);
        }
        public static int check_backup_RP(ref string error)
        {
            error = "Report";
            return class_restore_RP.restore_info(0);
        }
        public static int check_backup_CE(ref string error)
            //コレクションイベント対応
        {
            return class_restore_CE.restore_info(0);
        }
        public static int check_backup_PP(ref string error)
        {
            error = "PP";
            return class_restore_PP.restore_info(0);
        }
        public static int check_backup_FPP(ref string error)
        {
            error = "FPP";
            return class_restore_FPP.restore_info(0);
        }
        public static int check_backup_RCP(ref string error)
        {
            error = "RCP";
            return class_restore_RCP.restore_info(0);
        }
        public static int check_backup_CAR(ref string error)
        {
            error = "CAR";
            return class_restore_CAR.restore_info(0);
        }
        public static int check_backup_SUBST(ref string error)
        {
            error = "SUBST";
            return class_restore_SUBST.restore_info(0);
        }
        public static int check_backup_CJ(ref string error)
        {
            error = "CJ";
            return class_restore_CJ.restore_info(0);
        }
        public static int check_backup_PRJ(ref string error)
        {
            error = "RJ";
            return class_restore_PRJ.restore_info(0);
        }
    }

}
