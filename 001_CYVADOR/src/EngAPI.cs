/*
 * A static front end that starts, runs and stops a SECS/GEM communication engine and serves as the
 * application's single entry point into it. All of its state lives in static fields, so every
 * EngAPI instance shares the same object tables, configuration and flags; strmw_x is the only
 * per-instance field. start() takes a fixed path: memory init, a product-type check, a start log,
 * table and thread setup, driver start and an optional backup restore. Only when every step
 * succeeds does it set activated, the flag that stop() needs before it shuts down the driver and
 * threads, waits for their active flags and disposes the tables. The remaining members read and
 * write reserved ECID/SVID values, pass primary messages and responses between the application and
 * the message queues, forward backup flags and checks, and send log text to registered window
 * handles.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;			// for DLL import
using System.Threading;
using System.Text;
using Microsoft.Win32;
using QuaviTro;
using System.Diagnostics;	// プロセス起動用に追加

namespace CYVADOR
{
    ///
    /// This is the main object for SEMI Equip Communication Package(SECOMM)
    /// 
    public class EngAPI
    {
        // Debug switch for Registory lock
        public static bool DEBUG_REGISTRY_LOCK = false;

        /// <summary>
        /// A relative path, so it resolves against the process working directory.
        /// set_product_ext_free, check_product_ext_free and ck_popup all share this file, which
        /// holds one line with a date formatted as "yyyy/MM/dd".
        /// </summary>
        static string date_file = "date.txt";

        // Product Type
        public const int TRIAL_TYPE = 0; // trial type
        /// <summary>
        /// product_type takes one of these values as an index into type_name. It also picks the
        /// branch in check_product_validity, where any value other than 1, 2 or 3 falls into the
        /// trial branch.
        /// </summary>
        public const int PRODUCT_TYPE = 1; // product type
        public const int DEVE_TYPE = 2; // development  type
        public const int PRODUCT_EXT_TYPE = 3; // product extension  type

        //  for free version, HD environment ( for new product only ) --------
        // professional , free  +  USB H/W Protect Key
        static int product_type = TRIAL_TYPE;
        /// <summary>
        /// The order must match the product type constants 0 to 3, because engine_type indexes this
        /// array directly with product_type.
        /// </summary>
        static string[] type_name = new string[]{"FenriRex Communication Engine : Trial type",
                                                 "FenriRex Communication Engine : Product type",
                                                 "FenriRex Communication Engine : Develop type",
												 "FenriRex Communication Engine : Product Soft Key type"};

        /// <summary>
        /// While this is 0, set_product_ext_free returns without writing date_file.
        /// </summary>
        public static int SHARP_FLAG = 0;
        public static int class_mode = 0 ; // 0 = default, 1 = set by set_Eng4ClassMode
		//        
        //  define class pointers using API object ( internal )
        public static class_EC M_EC = null;         // Eqipment constant
        public static class_SV M_SV = null;         // status variable
        public static class_DV M_DV = null;         // Data variable
        public static class_Report M_RP = null;     // Report
        public static class_CE M_CE = null;         // Collection Event
        public static class_AL M_AL = null;         // alarm
        public static class_PP M_PP = null;         // Process program
        public static class_FPP M_FPP = null;       // formatted process program
        public static class_RCP M_RCP = null;       // Recipe
        public static class_CAR M_CAR = null;       // Carrier
        public static class_SUBST M_SUBST = null;   // substrate
        public static class_PRJ M_PRJ = null;       // Project job
        public static class_CJ M_CJ = null;          // Control Job
        public static class_TRACE M_TRACE = null;   // Trace Data
        public static class_Spool M_SPOOL = null;   // Spooling

        /// <summary>
        /// Created by init() and initialised later in start() step 5 through M_TMGR_S.init(), so
        /// init() must run before that call.
        /// </summary>
        public static TMGR_MASTER M_TMGR_S = null;  // Terminal Manager
        /// <summary>
        /// A new instance is created on each start() after the product check passes. OutLog tests
        /// it for null, so logging before that point goes only to the form handle.
        /// </summary>
        public static class_LOG logClass = null;  // DEBUG LOG MESSAGE

        // configuration
        public static TCONFIG_INFO config = new TCONFIG_INFO();

        // max instance numbers
        public static int max_ecid = 256;
        /// <summary>
        /// Each max_* value sizes its table in Create_Var, and max_traceid also sizes
        /// TraceMonitor's table in start(). A changed value takes effect only at the next
        /// Create_Var call.
        /// </summary>
        public static int max_svid = 512;
        public static int max_dvid = 512;
        public static int max_rpid = 512;
        public static int max_ceid = 512;
        public static int max_alid = 512;
        public static int max_ppid = 256;
        public static int max_fppid = 256;
        public static int max_rcpid = 256;
        public static int max_carid = 256;
        public static int max_substid = 256;
        public static int max_prjid = 256;
        public static int max_cjid = 256;
        public static int max_traceid = 256;

        /// <summary>
        /// start() refuses to run while this is nonzero, and stop() does nothing while it is 0. It
        /// becomes 1 at the end of a successful start(), or just before failed_start when a step
        /// after the threads were started fails.
        /// </summary>
        static int activated = 0;               // ==1: program is in activate state
        /// <summary>
        /// Lets init_PRILAVEL_Malloc call DSH_Malloc.init once; stop() clears it after
        /// DSH_Malloc.term so the next start() initialises again.
        /// </summary>
        static int mem_init_flag = 0;
        /// <summary>
        /// start() sets this to 1 through 6 as it moves through its steps, and failed_start sets it
        /// back to 0.
        /// </summary>
        static int step_no = 0;                 // on going process step

        // ~ thread manage flag ( for debug )
        public static int control_side = class_const.SIDE_EQ;     // flag for control_host or equip side
        public static int edit_mode = 0;        // 0 full engine, else definitions only (CalvoNor)
                                                // variable mdln & softrev

        public static string EQ_mdln = "";
        /// <summary>
        /// Both values start empty and are replaced through set_EQ_mdln_softrev, which the
        /// S1F13/S1F14 decode helpers below call once they decode a message successfully.
        /// </summary>
        public static string EQ_softrev = "";

        // ....
        //  For Bug
        public static int mleak_check_flag = 0;
        //  APIs ___________________________________________
        //  define public methods for all APIs
        private StreamWriter strmw_x;

        /// <summary>
        /// The written date is what check_product_ext_free compares with today. Once this has run
        /// on a given day, check_product_validity skips the PRODUCT_EXT_TYPE registry check on
        /// every later start that same day.
        /// </summary>
        public void set_product_ext_free()
        {
            if (SHARP_FLAG == 0)
            {
                return;
            }

            if (product_type == PRODUCT_EXT_TYPE)
            {
                System.DateTime dt = System.DateTime.Now;
                // In a .NET custom format, "/" is replaced by the current culture's date
                // separator. The writers and readers of date_file all use this same format, so
                // their strings match each other on the same machine.
                string str_date = dt.ToString("yyyy/MM/dd");

                // StreamWriter opened with a path creates the file or truncates it, so the file
                // always holds just today's line.
                StreamWriter file = new StreamWriter(date_file);

                file.WriteLine(str_date);

                file.Close();
            }
        }


        /// <summary>
        /// Returns true only when date_file exists and its first line equals today's date string. A
        /// missing file, a different date or an empty file all give false: an empty file makes
        /// ReadLine return null, which never equals the date string.
        /// </summary>
        private bool check_product_ext_free()
        {
            System.DateTime dt = System.DateTime.Now;
            string str_date = dt.ToString("yyyy/MM/dd");

            if (!File.Exists(date_file))
            {
                return false;
            }

            StreamReader file = new StreamReader(date_file);
            string str_l;

            str_l = file.ReadLine();

            file.Close();

            if (str_date != str_l)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the type_name entry for the current product_type, for example index 0 gives the
        /// trial-type text.
        /// </summary>
        public static string engine_type
        { get {
            return type_name[product_type];
        } }
        public const int CWBIT_OFF = 0;

        public static int get_edit_mode()
        {
            return edit_mode;
        }

        public static void set_edit_mode(int mode)
        {
            edit_mode = mode;
        }

        //
        // This function must be conducted before starting the engine.
        //
        public static void set_Eng4ClassMode()
        {
            class_mode = 1;
        }

        public static int get_Eng4ClassMode()
        {
            return class_mode;
        }

        /// <summary>
        /// control_side starts as class_const.SIDE_EQ. This setter and its getter only store and
        /// return the int; nothing else in EngAPI reads it.
        /// </summary>
        public static void set_control_side(int side)
        {
            control_side = side;
        }

        public static int get_control_side()
        {
            return control_side;
        }
        //
        // Set Equip Model Name & SW rev. for S1F13/S1F14 message
        // ( called in engine )
        //
        public static void set_EQ_mdln_softrev(string mdln, string softrev)
        {
            EQ_mdln = mdln;
            EQ_softrev = softrev;
        }

        /// <summary>
        /// Copies the stored values into the caller's variables through ref; both are empty strings
        /// until set_EQ_mdln_softrev has run.
        /// </summary>
        public static void get_EQ_mdln_softrev(ref string mdln, ref string softrev)
        {
            mdln = EQ_mdln;
            softrev = EQ_softrev;
        }

        //
        // S1F13  ( called in engine )
        //
        public static void setup_mdln_softrev_S1F13(ref DSHMSG smsg)
        {
            string mdln = "";
            string softrev = "";

            // When DecodeS1F13 returns nonzero, the method returns and the previously stored mdln
            // and softrev stay unchanged.
            int ret = class_S1F13.DecodeS1F13(ref smsg, ref mdln, ref softrev);

            if (ret != 0)
            {
                return;
            }

            set_EQ_mdln_softrev(mdln, softrev);
        }

        //
        // S1F14  ( called in engine )
        //
        public static void setup_mdln_softrev_S1F14(ref DSHMSG smsg)
        {
            string mdln = "";
            string softrev = "";
            byte ack = 0;

            // The S1F14 decode also fills ack, but only mdln and softrev are stored. As with
            // S1F13, a nonzero decode result leaves the stored values as they were.
            int ret = class_S1F13.DecodeS1F14(ref smsg, ref ack, ref mdln, ref softrev);

            if (ret != 0)
            {
                return;
            }

            EngAPI.set_EQ_mdln_softrev(mdln, softrev);
        }

        public static void set_mleak_check_flag(int f)
        {
            mleak_check_flag = f;
        }

        public static int get_mleak_check_flag()
        {
            return mleak_check_flag;
        }

        //
        // Init and terminate DLL memory
        //
        public static void init_PRILAVEL_Malloc()
        {
            // Repeated start attempts, for example after a failed product check, do not initialise
            // DSH_Malloc again while the flag is still set.
            if (mem_init_flag != 0)
            {
                return;
            }

            DSH_Malloc.init();

            mem_init_flag = 1;
        }


        /// <summary>
        /// Calls term without clearing mem_init_flag, so init_PRILAVEL_Malloc does not run init
        /// again after this call.
        /// </summary>
        public static void term_PRILAVEL_Malloc()
        {
            DSH_Malloc.term();
        }

        /// <summary>
        /// Returns QuaviTro.class_SN.sn; start() writes it into the header of the start log.
        /// </summary>
        public static string SN
        { get {
            return QuaviTro.class_SN.sn;
        } }

        // the variable objects, also for the definition editor (edit_mode)
        public static void Create_Var()
        {
            // A repeated call disposes the previous set first (as stop() does); its finalizers would
            // otherwise later clear the static hash tables the new set shares.
            if (M_EC != null)
            {
                M_SUBST.Dispose(); M_CAR.Dispose(); M_CJ.Dispose(); M_PRJ.Dispose(); M_RCP.Dispose(); M_FPP.Dispose(); M_PP.Dispose();
                M_CE.Dispose(); M_RP.Dispose(); M_DV.Dispose(); M_SV.Dispose(); M_EC.Dispose(); M_TRACE.Dispose(); M_AL.Dispose();
            }
            // Each table gets its capacity from the matching max_* field. M_SPOOL takes no size
            // argument.
            M_EC = new class_EC(max_ecid);
            M_SV = new class_SV(max_svid);
            M_DV = new class_DV(max_dvid);
            M_AL = new class_AL(max_alid);
            M_RP = new class_Report(max_rpid);
            M_CE = new class_CE(max_ceid);
            M_PP = new class_PP(max_ppid);
            M_FPP = new class_FPP(max_fppid);
            M_RCP = new class_RCP(max_rcpid);
            M_PRJ = new class_PRJ(max_prjid);
            M_CJ = new class_CJ(max_cjid);
            M_CAR = new class_CAR(max_carid);
            M_SUBST = new class_SUBST(max_substid);
            M_SPOOL = new class_Spool();

            // M_TRACE is sized by max_traceid, the same value start() passes to
            // TraceMonitor.init_tr_mon_tab right after this method.
            M_TRACE = new class_TRACE(max_traceid);
        }

        /// <summary>
        /// Constructing an instance allocates nothing. The engine state stays in statics, so a
        /// second EngAPI shares it with the first.
        /// </summary>
        public EngAPI()
        {
        }
        //
        //  All objects are static type ! ( to access at GEM dll in VC++ )
        //    
        // start
        public void init()
        {
            // Create state management object
            M_TMGR_S = new TMGR_MASTER();

            // proj cmd tab init
            class_PRJ_TAB.InitPrjCmdTab();

            // CACTION actinon & attrid init
            class_ObjTab.InitObjTypeAndAttrIdTab();
            // The action and attribute-id tables are built after InitObjTypeAndAttrIdTab, in the
            // order shown. start() calls init() in its step 3, before the configuration is loaded.
            class_CACT_TAB.init_cact_action_tab();
            class_CACT_TAB.init_cact_attrid_tab();
        }
        // set form handle to send log message ( set only for C# environmnet )
        public static IntPtr fm_h = IntPtr.Zero;

        /// <summary>
        /// The handle is stored in static fm_h, which OutLog uses as the target of every log
        /// message. Until this is called it is IntPtr.Zero.
        /// </summary>
        public void set_form_handle(IntPtr h)
        {
            fm_h = h;
        }

        // for use of ActiveX
        public static IntPtr log_handle = IntPtr.Zero;
        public static int wm_log = -1;
        /// <summary>
        /// Stores the window and message id that UpLog sends to; wm_log stays -1 until this is
        /// called.
        /// </summary>
        public static void set_log_handle(IntPtr handle, int msgid)
        {
            log_handle = handle;
            wm_log = msgid;
        }

        ///
        /// send log msg to the registered window
        ///
        public static void UpLog(string str)
        {
            // The marker is prepended here, so UpLog("abc") sends ">> abc".
            str = ">> " + str;

            // The text is marshalled as ANSI into CoTaskMem and freed right after SendMessage
            // returns, so the receiver must copy the text during the call rather than keep the
            // pointer.
            IntPtr ptr = Marshal.StringToCoTaskMemAnsi(str);

            WinAPI.SendMessage(log_handle, wm_log, ptr, 0);

            Marshal.FreeCoTaskMem(ptr);
        }

        public static void UpLog_ptr_to_str_by_format(string name, IntPtr ptr, int format)
        {
            string str;

            // The value is converted by class_data_lib according to format. Because UpLog adds its
            // own marker, the sent text starts with ">> >> data :  " followed by the name and the
            // value.
            str = class_data_lib.ptr_to_string_by_format(ptr, format);

            UpLog(">> data :  " + name + " 値 =" + str);
        }
        //
        // start 
        //
        private int ck_popup()
        {
            // Returns 1 when date_file already holds today's date and 0 otherwise. Because
            // create_o is 1, it always rewrites the file with today's date, so only the first call
            // of a day returns 0. Example: the file holds yesterday's date, the call returns 0 and
            // the file now holds today's; a second call the same day returns 1.
            int ret = 0;
            int create_o = 1;

            string date = "";
            string month_day = "";
            month_day = DateTime.Now.ToString("yyyy/MM/dd");                        // ex. 2015/02/13  m or d

            if (File.Exists(date_file))
            {
                StreamReader fp_in = new StreamReader(date_file);
                // An empty file gives a null first line; that file is removed and then recreated
                // below with today's date.
                if ((date = fp_in.ReadLine()) == null)
                {
                    File.Delete(date_file);
                    fp_in.Close();
                }
                else
                {
                    fp_in.Close();
                    if (month_day == date)
                    {
                        // Same, Date execution.
                        ret = 1;
                    }
                }
            }

            // create_o is fixed at 1, so this write happens on every call, including right after
            // the empty-file delete.
            if (create_o != 0)
            {
                StreamWriter fp_out = new StreamWriter(date_file);
                fp_out.WriteLine(month_day);                                        // ex.2015/02/13 only
                fp_out.Close();
            }

            return ret;
        }

        /// <summary>
        /// The name is used twice in start(): once to open strmw_x for the header lines, and again
        /// in logClass.init_log_file once the log path is known.
        /// </summary>
        private const string log_file_begin = "log_bigin.log";

        private void OutLog_x(string str)
        {
            // strmw_x is open only between its creation in start() and the Close after the header,
            // so calls outside that span have no open writer.
            strmw_x.WriteLine(str);
        }

        // ~~~~~~~~~~~~
        // application call to start this program
        // - return -1 if error occured
        // - description from err_msg
        public int start(string equip_file, string comm_file, int restore_bkup, ref string err_msg)
        {
            // Returns 0 on success and -1 for most failures with err_msg filled in. A failed
            // product check returns that check's own negative value instead.
            err_msg = "";
            int ret = 0;

            // 1. activate state check
            if (activated != 0)
            {
                err_msg = " !!! Engine already busy";
                return -1;
            }

            // start DLL memory 
            init_PRILAVEL_Malloc();

            // 2. check product validity
            ret = check_product_validity(ref err_msg);
            // The product check runs before logClass and the tables exist. Any failed_start inside
            // it only sends the message to fm_h, and its stop() call returns at once because
            // activated is still 0.
            if (ret < 0)
            {
                return ret;
            }

            // A fresh log object on each start, created only after the product check has passed.
            logClass = new class_LOG();
            // open file for begining log
            strmw_x = new StreamWriter(log_file_begin);

            // Resets class_EngStatus before init() and before any thread is started.
            class_EngStatus.init();

            string errstr = "";
            OutLog_x("---------------------------------------------------------------");

            OutLog_x("** FenriRex-64 - Gem Communication Engine Start" );
            OutLog_x("             SN = " + SN );
            OutLog_x("---------------------------------------------------------------");

            // 3. init
            init();
            OutLog_x("   Equipment start file        : "+equip_file);
            // config.eq_info_file is logged before setup_configuration runs in step 4, so this
            // line shows whatever value config held beforehand.
            OutLog_x("   Variable definition file    : "+config.eq_info_file);
            OutLog_x("   HSMS driver definition file : "+comm_file);
            OutLog_x("");

            // The header writer is closed here, so OutLog_x must not be called after this point.
            strmw_x.Close();

            // The two file names are stored in config before setup_configuration reads equip_file.
            config.config_file = equip_file;
            config.comm_def = comm_file;

            // 4. setup configuration
            step_no = 1;
            // A negative result stops the start. failed_start then does no teardown, because no
            // thread has been started and activated is still 0.
            ret = class_CONFIG.setup_configuration(equip_file, ref errstr);
            if (ret < 0)
            {
                err_msg = " !!! setup_config err : " + errstr;
                failed_start(err_msg);
                return -1;
            }
            // Needs config.log_path, which is only available once step 4 has succeeded.
            logClass.init_log_file(config.log_path, log_file_begin);

            // 5. setup object base memebers
            step_no = 2;

            // The tables are created before load_variable in step 6 and before
            // M_SV.start_clock_thread in step 8, both of which need M_SV and the other tables to
            // exist.
            Create_Var();
            TraceMonitor.init_tr_mon_tab(max_traceid);

            // M_TMGR_S comes from init() in step 3; without that call this line would dereference
            // null.
            M_TMGR_S.init();
            class_TPRI_PASS.init_pri_msg_list();

            // 6. setup variable definition files
            step_no = 3;
            errstr = "";
            // Reads the variable definitions from config.eq_info_file as set by step 4. As with
            // step 4, failure leaves activated at 0, so failed_start does no teardown.
            ret = class_vconf.load_variable(config.eq_info_file, ref errstr);
            if (ret < 0)
            {
                // timing problem in thread creation ?
                Thread.Sleep(30);
                err_msg = " !!! load variable definition error : " + errstr;
                failed_start(err_msg);
                return -1;
            }

            // 7. create backup file (if does not exist)
            step_no = 4;
            // Backup files are set up before the threads and the driver start.
            class_backup.setup_all_backup_file();

            HSMS.init_icode_name();

            // 8. start thread 
            step_no = 5;
            // Each thread started here is stopped in stop() and awaited through its active flag.
            // stop() also stops class_LimitMonitor and class_EnableComm, which start() itself does
            // not start.
            MsgSendReq.start_send_req_thread();     // thread to send request
            MsgSendReq.start_recv_rsp_thread();     // thread to receive response
            MsgRecvReq.start_recv_req_thread();     // thread to receive request
            MsgRecvReq.start_send_rsp_thread();     // thread to send response
            MsgRecvProc.start_proc_req_thread();    // primary message handler called by external AP
            MsgPassReq.start_recv_req_thread();     // Primary message pass thread
            // Reserved variables are reset after the worker threads are running and before the
            // driver is started.
            class_Reserved_V.reset_all_reserved_variable();
			M_SV.start_clock_thread();              // for timestamp
            TraceMonitor.start_trmon_thread();      // for trace data
            // A failed driver start comes after the threads are up, so activated is set before
            // failed_start so that stop() tears them down.
            ret = class_DriverIF.start_driver(ref errstr);     // lower driver (mock or realtime)
            if (ret < 0)
            {
                err_msg = " !!! setup_driver error : " + errstr;
                activated = 1;  // let stop() release the started threads and objects
                failed_start(err_msg);
                return -1;
            }

            // 9. restore backup data
            step_no = 6;
            // The restore runs only when restore_bkup is nonzero, and it always runs before the
            // backup service and thread are started.
            if (restore_bkup != 0)
            {
                ret = restore_backup();
                if (ret < 0)
                {
                    err_msg = " !!! Failed in retoring backup file";
                    activated = 1;  // let stop() release the started threads and objects
                    failed_start(err_msg);
                    return -1;
                }
            }
            class_backup.init_backup_flag(1);       // backup all
            class_backup.init_backup_service();     // start update service
            class_backup.start_backup_thread();     // start backup thread

            ret = step_no;

            // activated is set here only after every step has succeeded (a failed driver start or restore sets
            // it briefly so failed_start can stop). Until then, stop() does nothing and a new start is allowed.
            activated = 1;  // set to busy
            // Written through OutLog, because strmw_x is already closed; logClass now writes to
            // the log file set up in step 4.
            OutLog("---------------------------------------------------------------");

            return 0;
        }

        //
        // Failed in start
        //
        private void failed_start(string err)
        {
            // OutLog reports the error, then stop() tears down the engine only if activated was
            // set beforehand. Afterwards step_no and activated are 0 again, so start() may be
            // called again.
            OutLog(err);
            stop();
            step_no = 0;
            activated = 0;
        }
        //
        // restore backup data
        public int restore_backup()
        {
            // Restores the tables with argument 1 in this fixed order: EC, SV, DV, CE, RP, PP,
            // CAR, SUBST, FPP, RCP, CJ, PRJ. The else-if chain stops at the first negative result
            // and leaves the later tables unrestored.
            string err_point = "";

            // 1. EC
            if (class_restore_EC.restore_info(1) < 0)
            {
                err_point = "EC";
            }
            else if (class_restore_SV.restore_info(1) < 0)
            {
                err_point = "SV";
            }
            else if (class_restore_DV.restore_info(1) < 0)
            {
                err_point = "DV";
            }
            else if (class_restore_CE.restore_info(1) < 0)
            {
                err_point = "CE";
            }
            else if (class_restore_RP.restore_info(1) < 0)
            {
                err_point = "RP";
            }
            else if (class_restore_PP.restore_info(1) < 0)
            {
                err_point = "PP";
            }
            else if (class_restore_CAR.restore_info(1) < 0)
            {
                err_point = "CAR";
            }
            else if (class_restore_SUBST.restore_info(1) < 0)
            {
                err_point = "SUBST";
            }
            else if (class_restore_FPP.restore_info(1) < 0)
            {
                err_point = "FPP";
            }
            else if (class_restore_RCP.restore_info(1) < 0)
            {
                err_point = "RCP";
            }
            else if (class_restore_CJ.restore_info(1) < 0)
            {
                err_point = "CJ";
            }
            else if (class_restore_PRJ.restore_info(1) < 0)
            {
                err_point = "PRJ";
            }

            // Any failed table gives -1; the caller receives no indication of which table failed.
            if (err_point != "")
            {
                string err = "!! " + err_point + " failed in restoring backup data";
                return -1;
            }

            return 0;
        }

        // check product validity and issue error if product ID is not corrected
        private int check_product_validity(ref string err_msg)
        {
            // Returns 0 or the checker's non-negative result on success, and -1 (or a registry
            // result) on failure. Most failing branches call failed_start and set err_msg.
            int ret = 0;
            int i = 0;


            IntPtr ptr = System.IntPtr.Zero;

            byte[] b = new byte[4];

            // The "check_protect_key" is invoked from method dll library "PrilavelLockStar.dll".
            // if error occured it return non-zero value or issue error
            //
            if (product_type == PRODUCT_TYPE)
            {
                // Any nonzero result from the key check counts as failure.
                ret = DshLockStar.check_protect_key();
                if (ret != 0)
                {
                    err_msg = " !!! USB protect key not connected";
                    failed_start(err_msg);
                    return -1;
                }
            }
            else if (product_type == DEVE_TYPE)
            {
                ret = PrilavelRegistry.check_deve_type_registry();
                if (ret < 0)
                {
                    err_msg = " !!! This is Development type product";
                    failed_start(err_msg);
                    return -1;
                }

                // ポップアップ表示命令
                int popup_ret = ck_popup();
                // The popup executable starts only on the first check of each day, when ck_popup
                // returns 0. ck_popup shares date_file with the PRODUCT_EXT_TYPE check.
                if (popup_ret == 0) // 常に有効期限情報をポップアップ表示
                {
                    Process.Start("FenriRex_popup.exe");
                }
            }
            else if (product_type == PRODUCT_EXT_TYPE)
            {
                // check date file
                if ((!check_product_ext_free()) && (!DEBUG_REGISTRY_LOCK))
                {
                    // The registry check is skipped when date_file already holds today's date or
                    // DEBUG_REGISTRY_LOCK is true. Otherwise it is tried up to 4 times; a try that
                    // throws is logged and retried after 100 ms.
                    ret = -1;
                    i = 0;

                    for (i = 0; i < 4; i++)
                    {
                        try
                        {
                            ret = 0;

                            // A negative result means the registry check ran and failed. In that
                            // case the method shows a modal message box, so start() does not
                            // return until the box is dismissed.
                            ret = PrilavelRegistry.check_product_ext_type_registry();
                            if (ret < 0)
                            {
                                err_msg = " !!! This is Product Soft Protect type";
                                failed_start(err_msg);
                                System.Windows.Forms.MessageBox.Show(
                                            " ライセンス使用許諾手続きが必要です。\u3000\r\n" +
                                            " 同じディレクトリ内の  Eng5KeySet.exe  プログラムを使って手続き願います。",
                                            "ライセンス使用許諾エラー",
                                            System.Windows.Forms.MessageBoxButtons.OK,
                                            System.Windows.Forms.MessageBoxIcon.Hand);

                                return -1;
                            }
                        }
                        catch (Exception err)
                        {
                            // The file is opened without append, so after several failed tries
                            // only the last exception remains in error_registry.txt.
                            StreamWriter fp = new StreamWriter("error_registry.txt");

                            fp.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + " : retry_count=" + i.ToString() + "  " + String.Format("registry access error {0} detected", err));
                            fp.Close();

                            if (i == 2)
                            {
                                ptr = DSH_Malloc.AllocMem(10, 344444);
                                Marshal.Copy(b, 0, ptr, 4);
                            }
                            Thread.Sleep(100);
                            continue;
                        }
                        // Reached only when the registry call neither threw nor returned a
                        // negative value.
                        break;  // 正常動作確認
                    }
                    if (ret < 0)
                    {
                        System.Windows.Forms.MessageBox.Show(" レジストリのアクセスに失敗しました\r\n ", "ユーザー権限を確認してください。",
                                                             System.Windows.Forms.MessageBoxButtons.OK,
                                                             System.Windows.Forms.MessageBoxIcon.Hand);
                        File.Delete(date_file);     // ファイル削除
                        return ret;
                    }
                    if (!DEBUG_REGISTRY_LOCK)
                    {
                        // ポップアップ表示命令
                        int popup_ext_ret = ck_popup();
                        // ck_popup also writes today's date to date_file, so a later start on the
                        // same day passes check_product_ext_free and skips this whole block.
                        if (popup_ext_ret == 0) // 常に有効期限情報をポップアップ表示
                        {
                            Process.Start("FenriRex_popup_ext.exe");
                        }
                    }
                }
            }
            else
            {
                // TRIAL_TYPE and any unrecognised product_type value are checked here. A
                // non-negative result is returned as is, and start() accepts it because it only
                // rejects values below 0.
                ret = PrilavelRegistry.check_trial_type_registry();
                if (ret < 0)
                {
                    err_msg = " !!! This is Trial type progrm, period is expired";
                    failed_start(err_msg);
                    return -1;
                }
            }
            return ret;
        }

        // stop program
        public void stop()
        {
            // Returns at once unless start() completed or a late failure set activated, so a
            // repeated stop() or a stop() after an early start failure does nothing.
            if (activated == 0)
            {
                return;
            }

            OutLog("---------------------------------------------------------------");

            // Teardown order: the driver first, then the message and helper threads, then the wait
            // for every active flag, and only then the table Dispose calls, so no thread still
            // runs while its tables are disposed.
            class_DriverIF.stop_driver();                   // lower driver stop

            MsgSendReq.stop_send_req_thread();              // stop thread
            MsgSendReq.stop_recv_rsp_thread();
            MsgRecvReq.stop_recv_req_thread();
            MsgRecvReq.stop_send_rsp_thread();
            MsgRecvProc.stop_proc_req_thread();
            MsgPassReq.stop_recv_req_thread();

            M_SV.stop_clock_thread();                       // for timestamp
            TraceMonitor.stop_trmon_thread();               // for trace data
            class_LimitMonitor.stop_event_monitor();        // for limit event
            class_EnableComm.stop_enable_thread();          // for auto enable
            class_backup.stop_backup_thread();              // stop backup service

            // wait until all thread are down
            wait_all_thread_out();

            // delete object memory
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
            // Cleared before the log is stopped and memory is terminated, but after the tables are
            // disposed.
            activated = 0;
            logClass.stop_log();

            // for Bug
            Thread.Sleep(10);
            // The leak report is taken before DSH_Malloc.term. Clearing mem_init_flag afterwards
            // lets the next start() initialise memory again.
            DSH_Malloc.dump_memory_leak();
            DSH_Malloc.term();
            mem_init_flag = 0;
        }

        //
        // wait for all primary message thread is down ( except log )
        //
        private void wait_all_thread_out()
        {
            // Keeps polling until every listed active flag reads 0 in one pass. Any nonzero flag
            // sends it back to the top after another 2 ms sleep, and there is no timeout, so
            // stop() waits as long as any flag stays set.
            int flag = 0;

            while (true)
            {

                Thread.Sleep(2);

                flag = class_EnableComm.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = class_EnableComm.get_active_flag2();
                if (flag != 0)
                {
                    continue;
                }

                flag = class_DriverIF.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgSendReq.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgSendReq.get_active_flag2();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgRecvReq.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgRecvReq.get_active_flag2();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgRecvProc.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = MsgPassReq.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = M_SV.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = TraceMonitor.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = class_LimitMonitor.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = class_EnableComm.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                flag = class_backup.get_active_flag();
                if (flag != 0)
                {
                    continue;
                }

                break;
            }
        }

        // get path of directory for backup file
        public static string get_backup_dir()
        {
            return config.bkup_path;
        }

        // get HSMS status
        // return = -1 if device is not HSMS device
        // return  0 HSMS connection ready state
        // return  1 not ready state
        // sample coding to check whether host is connected or not.
        //
        public static int HSMS_state
        { get {
            // Only comm_device 0 counts as an HSMS device, so D_CheckReady is always called with
            // 0.
            if (config.comm_device != 0 ) // not HSMS device
            {
                return -1;
            }

            return HSMS.D_CheckReady(config.comm_device);
        } }

        //
        // get current communication state if possible
        //
        public static int GEM_comm_state
        { get {
            // Returns -1 when no SVID is reserved for the communicating state. Otherwise it reads
            // that SV as a byte; if the read fails, it falls back to
            // class_EngStatus.get_comm_state().
            uint svid = 0;
            byte s = 0;

            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref svid) == -1)       // state SVID
            {
                return -1;
            }

            int ret = M_SV.get_value(svid, ref s);

            if (ret < 0)
            {
                return class_EngStatus.get_comm_state();
            }

            return s;
        } }

        //
        // set current event state
        //
        public static int set_engine_comm_state(int state)
        {
            uint svid = 0;
            // class_EngStatus is updated first, even when the SVID lookup then fails and -1 is
            // returned.
            class_EngStatus.set_comm_state(state);

            // The cast keeps only the low byte, so a state of 258 is stored in the SV as 2.
            byte value = (byte)state;

            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref svid) == -1)       // state SVID
            {
                return -1;
            }

            // Returns M_SV.set_value's own result code.
            return M_SV.set_value(svid, value);
        }
        //
        // about wait time for S1F0 due to secs restriction ( just for debug )
        //
        public static uint rsp_sent_wait_time = 0;

        public static void set_rsp_sent_wait_time(uint t)
        {
            rsp_sent_wait_time = t;
        }

        public static uint get_rsp_sent_wait_time()
        {
            return rsp_sent_wait_time;
        }
        //
        // called in rsp call back function ( not in the rsp end point )
        // return 0 is already rsp sent
        //        1 is rsp not yet sent
        //
        public static uint wait_rsp_sent(uint trid)
        {
            // 0 turns the wait off, so the method reports the response as already sent.
            if (rsp_sent_wait_time == 0)
            {
                return 0;
            }

            // Checks D_CheckTridBusy about once per millisecond, up to rsp_sent_wait_time times.
            // With a value of 50 it makes at most 50 checks and returns 1 if trid is still busy
            // after the last one; Thread.Sleep(1) can take longer than 1 ms, so the real wait may
            // be longer.
            for (int i = 0; i < rsp_sent_wait_time; i++)
            {
                if (HSMS.D_CheckTridBusy(trid) == 0)
                {
                    return 0;   // already send
                }
                Thread.Sleep(1); // 1 mSec
            }

            return 1;           // not yet sent
        }
        //
        // mdln and softrev size change campatiblity
        // mdln_flag = 0(no) default
        // mdln_flag = 1(yes) free len to free size
        //
        static int mdln_size = 6;
        /// <summary>
        /// mdln_size and softrev_size are used only by get_mdln and get_softrev, and only when the
        /// matching free-length flag equals 1.
        /// </summary>
        static int softrev_size = 6;
        /// <summary>
        /// Only the value 1 turns on padding in get_mdln; any other value returns the trimmed
        /// string as is.
        /// </summary>
        public static int mdln_len_free = 0;
        static int softrev_len_free = 0;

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

        //
        // 2009-05-15 add APIs for .Net mdln/
        // 
        //
        // get communication state SVID if possible
        //
        public static uint get_comm_state_svid()
        {
            // uint.MaxValue is the failure value, because every other uint could be a valid SVID.
            uint svid = 0;

            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_COMMUNICATING, ref svid) < 0)        // comm state SVID
            {
                return uint.MaxValue;
            }

            return svid;
        }
        //
        //  System_Byte mdln/ softrev APIs for .Net
        //  note: You must not call before system start(system state must be offline)
        //        It's should be called before project state of init, check Equipment
        //        Constant  MODELNAME and SOFTREV    
        //  return: fail uint.Maxvalue else is equipment constants id
        public static uint get_mdln_id()
        {
            // As with get_comm_state_svid, uint.MaxValue signals that no ECID is reserved for the
            // model name.
            uint ecid = 0;

            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_MDLN, ref ecid) < 0)
            {
                return uint.MaxValue;
            }

            return ecid;
        }


        public static uint get_softrev_id()
        {
            uint ecid = 0;

            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_SOFTREV, ref ecid) < 0)
            {
                return uint.MaxValue;
            }

            return ecid;
        }
        //
        //  for .Net compatibility, but recommended to run after engine initializy
        //  because of equipment constant size read
        //
        public static void set_mdln_softrev_size(ref int m_size, ref int s_size)
        {
            // The ref parameters are only read, and neither size is checked before it is stored.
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

        //
        //  get model name & softreveision of equipment
        //
        public static string get_mdln()
        {
            // Reads the reserved model-name EC as an ANSI string and trims spaces from both ends.
            // It pads with class_str.RightPad to mdln_size only when get_mdln_free_len() is 1; for
            // example, a stored "  AB " comes back as "AB" when the flag is 0.
            uint ecid = 0;
            string str;

            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_MDLN, ref ecid) < 0)
            {
                return "      ";
            }

            TV_INFO tvinfo = new TV_INFO();
            tvinfo = M_EC.get_TV_INFO(ecid);

            // There are two fallback results: six spaces when no ECID is reserved, and four spaces
            // when the EC has no value pointer.
            if (tvinfo.value == IntPtr.Zero)
            {
                return "    ";
            }

            str = Marshal.PtrToStringAnsi(tvinfo.value);
            str = str.Trim();

            if (get_mdln_free_len() != 1)
            {
                return str;
            }

            str = class_str.RightPad(str, mdln_size);

            return str;
        }


        /// <summary>
        /// Works like get_mdln but reads the reserved software-revision EC and uses softrev_size
        /// and the softrev free-length flag.
        /// </summary>
        public static string get_softrev()
        {
            uint ecid = 0;
            string str;

            if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_SOFTREV, ref ecid) < 0)
            {
                return "      ";
            }

            TV_INFO tvinfo = new TV_INFO();
            tvinfo = M_EC.get_TV_INFO(ecid);

            if (tvinfo.value == IntPtr.Zero)
            {
                return "    ";
            }

            str = Marshal.PtrToStringAnsi(tvinfo.value);
            str = str.Trim();

            if (get_softrev_free_len() != 1)
            {
                return str;
            }

            str = class_str.RightPad(str, softrev_size);

            return str;
        }

        //
        //  for ALTX fixed size
        //
        public static int altx_size = 40;

        public static void set_altx_size(int size)
        {
            // A zero or negative size is ignored, so altx_size keeps its last positive value (40
            // by default).
            if (size <= 0)
            {
                return;
            }

            altx_size = size;
        }

        public static int get_altx_size()
        {
            return altx_size;
        }

        public static string arrange_altx(string altx)
        {
            // altx_size=40 (defult value)

            int len = class_str.get_str_byte_length(altx);

            // len is the byte length from class_str.get_str_byte_length; a string exactly
            // altx_size bytes long comes back unchanged.
            if (len == altx_size)
            {
                return altx;
            }

            // Shorter text is padded with spaces to altx_size characters. For example, "ABC" with
            // the default 40 comes back as "ABC" plus 37 spaces.
            if (len < altx_size)
            {
                return altx.PadRight(altx_size);
            }

            // Longer text is marshalled to ANSI, and its first altx_size bytes are decoded as
            // ASCII, in which bytes of 128 or more become '?'. A 45-character ASCII text thus
            // comes back as its first 40 characters.
            IntPtr ptr_in = Marshal.StringToCoTaskMemAnsi(altx);

            byte[] a = new byte[altx_size];
            Marshal.Copy(ptr_in, a, 0, altx_size);

            System.Text.Encoding encoding = System.Text.Encoding.ASCII;
            altx = encoding.GetString(a);

            Marshal.FreeCoTaskMem(ptr_in);

            return altx;
        }
        //
        // output log (string sended to log form)
        //
        public static void OutLog(string str)
        {
            // Sends the text to fm_h with WinAPI.WM_log, frees the ANSI buffer once SendMessage
            // returns, and writes the same text to logClass when one exists.
            IntPtr ptr = Marshal.StringToCoTaskMemAnsi(str);

            WinAPI.SendMessage(fm_h,  // form handle for demo applications
                                    WinAPI.WM_log,
                                    ptr,
                                    0);

            Marshal.FreeCoTaskMem(ptr);

            if (logClass != null)
            {
                logClass.put_log(str);
            }
        }
        //
        // set call back function
        //
        private static class_CALLBACK.callback_rsp_end cback 
            = new class_CALLBACK.callback_rsp_end(callback);

        public static class_CALLBACK.DshMsgPollEventHandler ev_handler
        {
            // A write-only property that hands the delegate straight to MsgPassReq.set_ev_handler.
            set { MsgPassReq.set_ev_handler(value); }
        }


        public static int poll_primary_message(ref int trid, ref DSHMSG smsg)
        {
            // Returns 0 when the message cannot be converted by dsh_to_ptr, when the pass queue is
            // empty, or when fetching from it fails. It returns 1 once trid and smsg are filled,
            // and smsg then owns a new CoTaskMem buffer.
            IntPtr ptr_t = HSMS.dsh_to_ptr(ref smsg);

            if (ptr_t == IntPtr.Zero)
            {
                return 0;
            }

            int state = MsgPassReq.CheckMsgPassQueueList();
            if (state == 0)  // not data
            {
                return state;
            }

            // get message from secsPassMsgList
            MsgPassReq.TMSG_QUEUE_INFO info;
            info = new MsgPassReq.TMSG_QUEUE_INFO();

            state = MsgPassReq.GetSecsPassMsgReq(ref info);

            if (state == 0)
            {
                return 0;
            }

            // PtrToStructure copies the queued struct into managed memory, but its buffer field
            // still points at the queued data.
            DSHMSG xx = (DSHMSG)Marshal.PtrToStructure(info.smsg_ptr, typeof(DSHMSG));
            trid = (int)info.trid;

            // The copy must come before the two frees below, because they release the queued
            // message and its buffer, which smsg would otherwise still point at.
            copy_DSHMSG(ref smsg, xx);

            // free ( to avoid memory leak )
            HSMS_LIB.free_DSHMSG(ref xx);
            // release list data
            DSH_Malloc.FreeMemory(info.smsg_ptr);

            return 1;
        }

        public static void copy_DSHMSG(ref DSHMSG dst, DSHMSG src)
        {
            // The struct is copied field by field, and the buffer pointer is then replaced by a
            // newly allocated block of src.length bytes. For example, a length of 10 allocates 10
            // bytes and copies 10; a length of 0 or less leaves buffer as IntPtr.Zero.
            dst = src;

            if (src.length > 0)
            {
                dst.buffer = Marshal.AllocCoTaskMem(src.length);

                byte[] a = new byte[src.length];
                Marshal.Copy(src.buffer, a, 0, src.length);

                Marshal.Copy(a, 0, dst.buffer, src.length);
            }
            else
            {
                dst.buffer = System.IntPtr.Zero;
            }
        }

        // C# DEMO call this method in button click event
        public static int SendResponse(ref DSHMSG smsg, uint trid)
        {
            // call method in MsgRecvReq & class
            int ret = MsgRecvReq.send_rsp(ref smsg, (int)trid, cback);  // soll call back function
            // cback is a static delegate field, so the same delegate instance is passed on every
            // call and stays reachable after send_rsp returns. Its callback then frees the
            // response message.
            return ret;
        }

        private static int callback(ref DSHMSG smsg, int trid, int status)
        {
            // Frees the response message and returns 0; trid and status are not examined.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return 0;
        }

        // --------------------------------------
        //     limit monitor
        // --------------------------------------
        public static void start_limit_monitor(class_CALLBACK.LimitEventHandler callback)
        {
            // The monitor started here is stopped by stop(), which also waits on its active flag.
            class_LimitMonitor.start_event_monitor(callback);
        }
        //
        //   S1F13 send ON/OFF
        // 
        public static int S1F13_send
        {
            // The value is stored in config and read back from there.
            set { config.s1f13_send = value; }
            get { return config.s1f13_send; }
        }


        //
        //   backup flag set/get
		// 
        public static int set_EC_backuop_flag(int flag)
		{
			// Each setter passes its table's BE_ constant to class_backup.set_backup_flag and
			// returns that call's result unchanged.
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
			// Each getter returns class_backup.get_backup_flag for its table's BE_ constant.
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

        //
        //  for Backup file 
        //

        public static int check_backup_all(string dir, ref int index, ref string error)
        {
            // Checks the backup files with restore_info(0) in this order: EC, SV, DV, RP, CE, PP,
            // FPP, RCP, CAR, SUBST, PRJ, CJ, stopping at the first negative result. index gets
            // that check's position from 0 to 11; for example, a failing SV check gives index 1
            // and the error "SV backup file check error".
            int ret = -1;

            if (check_backup_EC(ref error) < 0)
            {
                index = 0;
            }
            else if (check_backup_SV(ref error) < 0)
            {
                index = 1;
            }
            else if (check_backup_DV(ref error) < 0)
            {
                index = 2;
            }
            else if (check_backup_RP(ref error) < 0)
            {
                index = 3;
            }
            else if (check_backup_CE(ref error) < 0)
            {
                index = 4;
            }
            else if (check_backup_PP(ref error) < 0)
            {
                index = 5;
            }
            else if (check_backup_FPP(ref error) < 0)
            {
                index = 6;
            }
            else if (check_backup_RCP(ref error) < 0)
            {
                index = 7;
            }
            else if (check_backup_CAR(ref error) < 0)
            {
                index = 8;
            }
            else if (check_backup_SUBST(ref error) < 0)
            {
                index = 9;
            }
            else if (check_backup_PRJ(ref error) < 0)
            {
                index = 10;
            }
            else if (check_backup_CJ(ref error) < 0)
            {
                index = 11;
            }
            else
            {
                ret = 0;
            }

            // On success error is cleared but index is left as the caller passed it.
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

        public static int check_backup_EC(ref string error)
        {
            // Each check_backup_* method sets its label before calling restore_info(0), so
            // check_backup_all can build its error text from the label of the check that failed.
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

        public static void DumpHex(string title, IntPtr ptr, int len)
        {
            // The title is always logged. A null pointer gives only that line, and len 0 gives the
            // title and an empty line.
            OutLog("=====" + title + "-----");

            if (ptr == IntPtr.Zero)
            {
                return;
            }

            byte[] b = new byte[len];

            Marshal.Copy(ptr,b,0,len);

            int n = 0;
            int i = 0;

            string linestr;
            string chstr;

            // Prints 16 bytes per line. For example, len 20 gives two lines at offsets 00000000
            // and 00000010, the second holding 4 bytes.
            while (i < len) 
            {
                linestr = n.ToString("X8") + ": ";
                chstr = "";

                for (int j = 0; j < 16; j++)
                {
                    uint chnr = b[i];
                    // Byte values 0 to 30 and 128 to 255 show as '.', and every other byte is
                    // shown as its character.
                    if (chnr < 31 || chnr >= 128)
                    {
                        chstr += ".";
                    }
                    else
                    {
                        chstr += (char)b[i];
                    }

                    linestr = linestr + b[i].ToString("X2") + " ";

                    i++;

                    if (i >= len)
                    {
                        break;
                    }
                }

                // The offset prefix plus 16 bytes already takes 58 characters, so this padding
                // only widens short lines of fewer than 9 bytes.
                linestr = linestr.PadRight(36);
                chstr = chstr.PadRight(10);
                OutLog(linestr + chstr);

                // Offsets step by 0x10, matching the 16 bytes consumed on each line.
                n += 0x10;
            }

            OutLog("");
        }

        //2012-06-22 ~~~~~~~~~~~~~~~~~~~~~~~~~~
        //
        //  S9Fx poll collection method
        //

        public static int get_S9Fx_info(ref class_S9Fx_poll.TS9Fx_INFO info)
        {
            // This and the three methods below forward directly to class_S9Fx_poll with no extra
            // state in EngAPI.
            return class_S9Fx_poll.get_S9Fx_info(ref info);
        }

        public static void enable_s9fx_collection()
        {
            class_S9Fx_poll.enable_s9fx_collection();
        }

        public static void disable_s9fx_collection()
        {
            class_S9Fx_poll.disable_s9fx_collection();
        }

        public static void get_S9Fx_status(ref int mode, ref int state, ref int count)
        {
            class_S9Fx_poll.get_s9fx_status(ref mode, ref state, ref count);
        }
    }
}
