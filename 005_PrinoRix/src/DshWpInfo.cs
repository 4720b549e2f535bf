/*
 * Holds the process-wide state shared by three worker objects (load, proc and unload) and a
 * monitor form. It defines the step numbers, request codes and message codes those workers use,
 * along with static identifier strings, counters and flags. send_wp_msg packs a DSH_WP_MSG into
 * unmanaged memory and enqueues the pointer on the chosen worker's msg_queue, then sets that
 * worker's trigEvent. wp_func.wait_msg later copies the message out and frees the buffer. Every
 * member is static, so all threads read and write one shared set of values, and wp_load, wp_proc
 * and wp_unload must be assigned before send_wp_msg targets them.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ElriVan;

namespace PrinoRix
{
    ////////////////   WP Info  ///////////////
    public class DshWpInfo
    {
        /// <summary>
        /// init_WP_state puts -1 into all four state slots. Because it sits below SOPE_IDLE (0), a
        /// worker that was never started can be told apart from one resting at the start of its
        /// sequence.
        /// </summary>
        public const int SOPE_INACTIVE                = -1;

        /// <summary>
        /// These idle markers, one per worker kind, start at 100, clear of the 0 to 19 step
        /// sequence below.
        /// </summary>
        public const int SOPE_LOAD_IDLE               = 100;
        public const int SOPE_PROC_IDLE               = 101;
        public const int SOPE_UNLOAD_IDLE             = 102;

        public const int SOPE_IDLE                    = 0;
        /// <summary>
        /// Each step is the previous one plus one: LOAD_START is 1, LOAD_END is 2, and so on up to
        /// SLOTMAP_VERIFY_END at 8. The later steps continue the count up to UNLOAD_END at 19, so
        /// ordering comparisons between steps follow the sequence.
        /// </summary>
        public const int SOPE_LOAD_START              = SOPE_IDLE + 1;
        public const int SOPE_LOAD_END                = SOPE_LOAD_START + 1;
        public const int SOPE_READ_CARID              = SOPE_LOAD_END + 1;
        public const int SOPE_PORT_ASSOCIATED         = SOPE_READ_CARID + 1;
        public const int SOPE_ID_VERIFY_END           = SOPE_PORT_ASSOCIATED + 1;
        public const int SOPE_OPEN_FOUP               = SOPE_ID_VERIFY_END + 1;
        public const int SOPE_READ_SLOTMAP            = SOPE_OPEN_FOUP + 1;
        public const int SOPE_SLOTMAP_VERIFY_END      = SOPE_READ_SLOTMAP + 1;
        
        /// <summary>
        /// SOPE_WAIT_FOR_RCP is set to 101 directly, which is the same number as SOPE_PROC_IDLE,
        /// instead of taking a place in the counted sequence.
        /// </summary>
        public const int SOPE_WAIT_FOR_RCP            = 101;
        /// <summary>
        /// Some names share a value: PPID_READY and WAIT_FOR_PRJ are both 9, PRJ_READY and
        /// WAIT_FOR_CJ are both 10, and PROC_END and PRJ_COMPLETE are both 14. A state stored under
        /// one name reads back as equal to its twin.
        /// </summary>
        public const int SOPE_PPID_READY              = SOPE_SLOTMAP_VERIFY_END + 1;
        public const int SOPE_WAIT_FOR_PRJ            = SOPE_SLOTMAP_VERIFY_END + 1;
        public const int SOPE_PRJ_READY               = SOPE_PPID_READY + 1;
        public const int SOPE_WAIT_FOR_CJ             = SOPE_PRJ_READY;
        public const int SOPE_CJ_READY                = SOPE_WAIT_FOR_CJ + 1;
        public const int SOPE_WAIT_FOR_PROC_START     = SOPE_CJ_READY + 1;
        public const int SOPE_WAIT_FOR_PROC_END       = SOPE_WAIT_FOR_PROC_START + 1;
        public const int SOPE_PROC_END                = SOPE_WAIT_FOR_PROC_END + 1;
        public const int SOPE_PRJ_COMPLETE            = SOPE_PROC_END;
        public const int SOPE_CJ_COMPLETE             = SOPE_PRJ_COMPLETE + 1;
        public const int SOPE_WAIT_FOR_CJ_DELETE      = SOPE_CJ_COMPLETE + 1;
        public const int SOPE_CLOSE_FOUP              = SOPE_WAIT_FOR_CJ_DELETE + 1;
        public const int SOPE_UNLOAD_START            = SOPE_CLOSE_FOUP + 1;
        public const int SOPE_UNLOAD_END              = SOPE_UNLOAD_START + 1;


        /// <summary>
        /// These are the attr selectors for send_wp_msg: 1 picks the load worker, 2 the proc worker
        /// and 3 the unload worker.
        /// </summary>
        public const int ATTR_LOAD                    = 1;
        public const int ATTR_PROC                    = 2;
        public const int ATTR_UNLOAD                  = 3;

        public const int REQ_MSG_START                = 0x0001;

        /// <summary>
        /// Each code puts the stream number in the high byte and the function number in the low
        /// byte. For example, S3F23 is 0x0300 | 23 = 0x0317 = 791, and RSP_MSG_S6F12 follows the
        /// same scheme.
        /// </summary>
        public const int REQ_MSG_S1F15                = 0x0100 | 15;  // 271
        public const int REQ_MSG_S1F17                = 0x0100 | 17;  // 273
        public const int REQ_MSG_S3F17                = 0x0300 | 17;  // 785
        public const int REQ_MSG_S3F23                = 0x0300 | 23;  // 791
        public const int REQ_MSG_S15F13               = 0x0F00 | 13; // 3853
        public const int REQ_MSG_S16F11               = 0x1000 | 11; // 4107
        public const int REQ_MSG_S14F9                = 0x0E00 | 9;  // 3593
        public const int REQ_MSG_S14F11               = 0x0E00 | 11; // 3595
        public const int REQ_MSG_S6F11                = 0x0600 | 11;  // 1547
        public const int RSP_MSG_S6F12                = 0x0600 | 12;  // 1548

        /// <summary>
        /// Request codes start at 0x8000, above the largest packed stream and function code here
        /// (0x100B), so the two groups cannot collide.
        /// </summary>
        public const int REQ_LOAD                     = 0x8000;
        public const int REQ_PROC                     = 0x8001;
        public const int REQ_UNLOAD                   = 0x8002;
        public const int REQ_STOP                     = 0xFFFE;
        public const int REQ_ERR_STOP                 = 0xFFFF;

        // WpProc / WpUnload が次の段へ送る宛先とｺｰﾄﾞ (load -> unload -> load)
        public const int DSHWP_LOADING                = ATTR_UNLOAD;
        /// <summary>
        /// DSHWP_LOAD_CARIN and DSHWP_MSG_CARRIERA_CREATED both equal REQ_UNLOAD (0x8002), while
        /// DSHWP_LOADING is the unload selector 3, so none of these names adds a new number.
        /// </summary>
        public const int DSHWP_LOAD_CARIN             = REQ_UNLOAD;
        public const int DSHWP_MSG_CARRIERA_CREATED   = REQ_UNLOAD;
        public const int DSHWP_UNLOAD_READY           = REQ_LOAD;
        public const int DSHWP_ABORT                  = REQ_STOP;
        /// <summary>
        /// The single enum member equals ATTR_LOAD, so casting it to int gives the load worker
        /// selector 1.
        /// </summary>
        public enum WP_COMMAND { DSHWP_UNLOADING = ATTR_LOAD }

        /// <summary>
        /// send_wp_msg writes this layout into an unmanaged buffer with Marshal.StructureToPtr, and
        /// wait_msg reads it back with PtrToStructure. Both sides size the buffer from this one
        /// type, so a field added here changes both of them together.
        /// </summary>
        public struct DSH_WP_MSG
        {
            public   int code;
            public   int end_status;
            public   int para1;
            /// <summary>
            /// para2 and para3 are copied as raw pointer values. The memory they point at is not
            /// freed when wait_msg frees the message buffer.
            /// </summary>
            public   IntPtr para2;
            public   IntPtr para3;
        }

        /// <summary>
        /// These identifier strings start empty and are shared by every thread through the set_ and
        /// get_ accessors below.
        /// </summary>
        public static string carid  = "";
        public static string rcpid  = "";
        public static string prjid  = "";
        public static string cjid   = "";
        public static string usage  = "";
        public static string location = "";
        /// <summary>
        /// active_port and eqid start at 1; set_port replaces active_port.
        /// </summary>
        public static int    active_port = 1;
        public static int    eqid = 1;

        ////////// workthread variables
        public static WpLoad         wp_load;
        public static WpProc         wp_proc;
        public static WpUnload       wp_unload;
        public static formMonitor    wp_monitor;
        /// <summary>
        /// wp_complete_count only grows, through bump_wp_count, and no method in this class resets
        /// it.
        /// </summary>
        public static int            wp_complete_count;
        /// <summary>
        /// wp_end_reservation is used as a flag: 0 after reset_end_reservation and 1 after
        /// set_end_reservation. As an unset static it starts at 0.
        /// </summary>
        public static int            wp_end_reservation;
        private static int           control_mode;
        private static int           access_mode;

        /// <summary>
        /// This reads wp_monitor.Handle, so wp_monitor must already be assigned, or a
        /// NullReferenceException is thrown.
        /// </summary>
        public static IntPtr get_monitor_handle()
        {
            return wp_monitor.Handle;
        }

        public static void bump_wp_count()
        {
            wp_complete_count++;
        }


        public static int get_wp_count()
        {
            return wp_complete_count;
        }

        public static void set_carid(string cid)
        {
            carid = cid;
        }

        public static string get_carid()
        {
            return carid;
        }

        public static void set_rcpid(string rid)
        {
            rcpid = rid;
        }

        public static string get_rcpid()
        {
            return rcpid;
        }

        public static void set_prjid(string pid)
        {
            prjid = pid;
        }

        public static string get_prjid()
        {
            return prjid;
        }

        public static void set_cjid(string cid)
        {
            cjid = cid;
        }

        public static string get_cjid()
        {
            return cjid;
        }

        public static void set_usage(string usg)
        {
            usage = usg;
        }

        public static string get_usage()
        {
            return usage;
        }

        public static void set_location(string loc)
        {
            location = loc;
        }

        public static string get_location()
        {
            return location;
        }

        public static void set_port(int ptn)
        {
            active_port = ptn;
        }

        public static int get_port()
        {
            return active_port;
        }

        public static void reset_end_reservation()
        {
            wp_end_reservation = 0;
        }

        public static void set_end_reservation()
        {
            wp_end_reservation = 1;
        }

        public static int get_end_reservation()
        {
            return wp_end_reservation;
        }

        /// <summary>
        /// control_mode and access_mode are private and reached only through these accessors, which
        /// store any int without checking it.
        /// </summary>
        public static void set_control_mode(int mode)
        {
            control_mode = mode;
        }

        public static int get_control_mode()
        {
            return control_mode;
        }

        public static void set_access_mode(int mode)
        {
            access_mode = mode;
        }

        public static int get_access_mode()
        {
            return access_mode;
        }

        /////////// dsh WP state 
        private static int load_state;
        private static int proc_state;
        private static int unload_state;
        private static int monitor_state;
        /// <summary>
        /// The state setters accept any int without checking it against the SOPE_ constants.
        /// </summary>
        public static void set_load_state(int st)
        {
            load_state = st;
        }

        public static void set_proc_state(int st)
        {
            proc_state = st;
        }

        public static void set_unload_state(int st)
        {
            unload_state = st;
        }

        public static void set_monitor_state(int st)
        {
            monitor_state = st;
        }

        public static int get_load_state()
        {
            return load_state;
        }

        public static int get_proc_state()
        {
            return proc_state;
        }

        public static int get_unload_state()
        {
            return unload_state;
        }
        public static int get_monitor_state()
        {
            return monitor_state;
        }

        ////////// dsh common state
        public static int v_transfer_status;

        /// <summary>
        /// The v_ fields are public and have no accessors. The ints start at 0 and the strings
        /// start as null, unlike carid and the other strings above, which start empty.
        /// </summary>
        public static int v_portid;

        public static string v_carid;

        public static int v_load_carid_status;

        public static int v_slotmap_status;

        public static int v_slot_count;

        public static int v_subst_count;

        public static string v_location;

        public static string v_usage;

        public static int v_association_status;

        public static int v_access_status;

        public static string v_rcpid;

        public static string v_prjid;

        public static string v_cjid;


        /// <summary>
        /// Call this before the workers run. Unset static ints read 0, which is SOPE_IDLE, so
        /// get_*_state would report idle rather than inactive without it.
        /// </summary>
        public static void init_WP_state()
        {
            set_load_state(SOPE_INACTIVE);
            set_proc_state(SOPE_INACTIVE);
            set_unload_state(SOPE_INACTIVE);
            set_monitor_state(SOPE_INACTIVE);
        }

        /// <summary>
        /// code, end_status and the three parameters travel by value inside one DSH_WP_MSG, and
        /// attr chooses which worker receives it.
        /// </summary>
        public static void send_wp_msg(int attr, int code, int end_status, int para1, IntPtr para2, IntPtr para3)
        {
            IntPtr data_ptr;
            DSH_WP_MSG data = new DSH_WP_MSG();

            data.code = code;
            data.end_status = end_status;
            data.para1 = para1;
            data.para2 = para2;
            data.para3 = para3;

            // The buffer is sized to the struct and passes with the pointer to the receiving
            // queue. wait_msg frees it after copying. fDeleteOld is false because the memory is
            // freshly allocated and holds nothing to release.
            data_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(data));
            Marshal.StructureToPtr(data, data_ptr, false);

            // An attr other than 1, 2 or 3 matches no case, so no queue is written and no event is
            // set.
            switch (attr)
            {
                case ATTR_LOAD:
                    // The pointer is enqueued before the event is set, so the worker it wakes
                    // already finds the message waiting.
                    wp_load.msg_queue.Enqueue(data_ptr);
                    WpLoad.trigEvent.Set();
                    break;
                case ATTR_PROC:
                    wp_proc.msg_queue.Enqueue(data_ptr);
                    WpProc.trigEvent.Set();
                    break;
                case ATTR_UNLOAD:
                    wp_unload.msg_queue.Enqueue(data_ptr);
                    WpUnload.trigEvent.Set();
                    break;
            }
        }


        ////////// job list variables
        public static int job_count = 0;
        public static int job_index = 0;
        private static int job_setup_flag = 0;

        public static int setup_job_info()
        {
            // job_setup_flag turns 1 only after a positive count, so after the first success every
            // later call returns the cached job_count without asking dsh_job_list again.
            if (job_setup_flag == 0)
            {
                job_count = dsh_job_list.JOB_set_info_on_engine(1);

                if(job_count > 0)
                {
                    job_setup_flag = 1;
                }
                else
                {
                    // On a count of zero or less, the code logs it and shows a blocking dialog.
                    // The flag stays 0, so the next call asks again.
                    formMain.fm.OutLog(" !! job_count = " + job_count.ToString());
                    MessageBox.Show("  !! Host WP Simulation - ** No Job available **");
                }
            }
            return job_count;
        }

    }

}
