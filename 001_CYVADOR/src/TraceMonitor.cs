/*
 * Runs periodic trace sampling on a background thread. Callers enqueue a slot index to begin a
 * trace, or the index plus 0x8000 to end it, under a lock. TraceThread takes at most one queue
 * entry per 10 ms pass to create or remove a TTRACE_MON slot, then visits every occupied slot. For
 * a slot whose period has elapsed, it rebuilds the SVID tree, samples current values into
 * data_list and, once a report group fills, encodes and sends an S6F1 message and frees the
 * sampled buffers. When total_count reaches totsmp the slot is emptied. init_tr_mon_tab must run
 * before start_trmon_thread, because the thread reads trmon_tab and max_mon_tab. The remaining
 * classes hold spool, terminal-message and trace data, and several of them own native buffers
 * released through DSH_Malloc.FreeMemory.
 */
using System;
using System.Threading;
using System.Collections.Generic;

namespace CYVADOR
{
    public class TraceMonitor
    {
        /// <summary>
        /// Written only by set_MSG_size; tr_send_s6f1_X sizes its message with class_S6F1.BUFF_SIZE
        /// instead.
        /// </summary>
        static int BUFF_SIZE = 1024*8;
        /// <summary>
        /// Lock object for trace_queue; every enqueue and dequeue in this class holds it through
        /// get_mutex and rls_mutex.
        /// </summary>
        private static object syncObject = new object();
        /// <summary>
        /// Each entry is a slot index; an entry with bit 0x8000 set asks TraceThread to stop that
        /// slot rather than start it.
        /// </summary>
        public static Queue<int> trace_queue = new Queue<int>(256);
        /// <summary>
        /// TraceThread loops while this is 0; stop_trmon_thread sets it to 1 and start_trmon_thread
        /// resets it.
        /// </summary>
        private static int stop_thread_flag = 0;
        /// <summary>
        /// Set to 1 while TraceThread is running and back to 0 as it exits, so callers can poll
        /// get_active_flag after a stop.
        /// </summary>
        private static int active_flag = 0;

        /// <summary>
        /// Millisecond multipliers for turning a time of day into ms since midnight, e.g.
        /// 01:02:03.004 gives 3600000 + 120000 + 3000 + 4 = 3723004.
        /// </summary>
        private static long K_h = 1000 * 60 * 60;  //   msec
        private static long K_m =    1000 * 60;
        private static long K_s =    1000;
        /// <summary>
        /// Slot table: a null entry means the slot is idle, a non-null entry is a running trace.
        /// </summary>
        private static TMTRMON_INFO trmon_tab;
        /// <summary>
        /// Number of slots; it bounds the scan in TraceThread and the index check in rmv_tr_mon_go.
        /// </summary>
        private static int max_mon_tab;
        static Thread tr_mon_thread;
        public static void set_MSG_size(int size)
        {
            BUFF_SIZE = size;
        }
        /// <summary>
        /// Monitor.Exit must run on the thread that entered, so each get_mutex has to be paired
        /// with rls_mutex on the same thread.
        /// </summary>
        private static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }
        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }
        /// <summary>
        /// Allocates a fresh slot table of max_tab empty entries, dropping any existing slots; call
        /// it before the thread starts.
        /// </summary>
        public static void init_tr_mon_tab(int max_tab)
        {
            max_mon_tab = max_tab;
            trmon_tab = new TMTRMON_INFO();     
            trmon_tab.tr_mon_tab = new TTRACE_MON[max_mon_tab];
        }
        /// <summary>
        /// The index must stay below 0x8000, or TraceThread will read the entry as an end request.
        /// </summary>
        public static void put_begin_queue(int index)
        {
            get_mutex();
            trace_queue.Enqueue(index);
            rls_mutex();
        }
        public static void put_end_queue(int index)
        {
            get_mutex();
            // TraceThread masks the entry with 0x7fff to recover the index, e.g. index 3 is queued
            // as 0x8003.
            trace_queue.Enqueue(index + 0x8000);  // 0x8000 bit is end
            rls_mutex();
        }
        /// <summary>
        /// Returns the oldest entry, or -1 when the queue is empty; TraceThread treats -1 as
        /// "nothing to do this pass".
        /// </summary>
        public static int get_queue()
        {
            int wk;
            get_mutex();
            if (trace_queue.Count <= 0)
                wk = -1;
            else
                wk = trace_queue.Dequeue();
            rls_mutex();
            return wk;
        }

        /// <summary>
        /// Each call creates and starts a new thread running TraceThread; the thread is not kept
        /// for joining beyond this field.
        /// </summary>
        public static void start_trmon_thread()
        {
            stop_thread_flag = 0;   // set by the previous engine's stop

            tr_mon_thread = new Thread(TraceThread);

            tr_mon_thread.Start();
        }
        /// <summary>
        /// Only raises the flag and waits 10 ms; it does not wait for TraceThread to finish, so
        /// poll get_active_flag until it reads 0 if that matters.
        /// </summary>
        public static void stop_trmon_thread()
        {
            stop_thread_flag = 1;
            Thread.Sleep(10);
        }
        public static int get_active_flag()
        {
            return active_flag;
        }
        /// <summary>
        /// Each pass handles at most one queue entry, then visits all slots, then sleeps 10 ms, so
        /// a burst of N begin or end requests takes N passes to apply.
        /// </summary>
        public static void TraceThread()
        {
            int index;
            int i;

            active_flag = 1;

            EngAPI.OutLog(" <thread>  TraceThread() start");
            while (stop_thread_flag == 0)
            {
                index = get_queue();
                if (index != -1)
                {
                    // Bit 0x8000 marks an end request; the low 15 bits carry the slot index.
                    if ((index & 0x8000) != 0)
                        rmv_tr_mon_go(index & 0x7fff);
                    else
                        reg_tr_mon_go(index);
                }

                // Every non-null slot gets a timing check and possibly a sample on each pass.
                for (i = 0; i < max_mon_tab; i++)
                {
                    if (trmon_tab.tr_mon_tab[i] != null)
                        do_trace_operation(i);
                }
                Thread.Sleep(10);
            }
            EngAPI.OutLog(" <thread>  Trace Service Thread() end");
            active_flag = 0;
        }
        /// <summary>
        /// Takes one sample for slot x when its period is due. The sample is due either after dsper
        /// passes (time_count) or when the wall-clock elapsed time reaches dsper*10 ms. For
        /// example, with dsper = 100, a sample fires after 100 passes or 1000 ms, whichever comes
        /// first. The sample is stored in data_list, and a full group is sent as S6F1.
        /// </summary>
        private static void do_trace_operation(int x)
        {
            int j;
            int ret = 0;

            DALRODEX_INFO.SystemTime time;
            time = new DALRODEX_INFO.SystemTime();
            long wk_l, now_l, sa_l, sa_s;
            bool ok;

            string id = EngAPI.M_TRACE.get_id(x);

            // The slot must still have a registered trace id and definition in M_TRACE; otherwise
            // it is left untouched this pass.
            if ((id == null) || (id == ""))
                return;

            TTRACE_INFO info = EngAPI.M_TRACE.get_TTRACE_INFO(id);
            if (info == null)
                return;

            TTRACE_MON trmon = trmon_tab.tr_mon_tab[x];

            // Counts passes since the last sample; it is the pass-based half of the trigger.
            trmon.time_count++;
           
            sa_l = trmon.t_start_m;
                      
            DALRODEX_INFO.GetLocalTime(ref time);  // get new time

            // Converts the current time of day to milliseconds since midnight, the same scale as
            // t_start_m.
            wk_l = (uint)(time.wHour * K_h +
                          time.wMinute * K_m +
                          time.wSecond * K_s +
                          time.wMiliseconds);
            now_l = wk_l;
            // Handles a period that crosses midnight: with a start of 86399000 (23:59:59) and now
            // = 500, adding 86400000 makes the elapsed time 86400500 - 86399000 = 1500 ms.
            if (wk_l < sa_l)
                wk_l += K_h * 24;

            sa_s = wk_l - sa_l;

            if (sa_s >= (trmon.dsper * 10))
                ok = true;
            else
                ok = false;

            if ((trmon.dsper <= trmon.time_count) || (ok == true))
            {
                // Restarts both trigger measures from this sample; t_start_m takes the unwrapped
                // now_l, not wk_l.
                trmon.time_count = 0;

                DALRODEX_INFO.GetLocalTime(ref trmon.t_start);
                trmon.t_start_m = (uint)now_l;
                // Rebuilds tr_sv_list before every sample, because the previous sample cleared it.
                ret = setup_trace_svid_list(x);
                if (ret < 0)
                    return;
                // Returns 1 when this sample completed the current group, 0 when the group still
                // has room, and negative on failure.
                ret = tr_set_sv_data(x);
                if (ret < 0)
                    return;
                // A message is sent only when a group is full; partial groups stay in data_list
                // until later samples fill them.
                if (ret == 1)
                {
                    ret = tr_send_s6f1_X(x);
                    // Frees the sampled native buffers whether or not the send succeeded, since
                    // the message has already been encoded or abandoned.
                    clear_data_list(trmon.data_list, trmon.svid_count, trmon.repgsz);
                    if (ret == 0)
                    {
                        trmon.record_count = 0;
                        trmon.sample_no++;
                        // curr_gpr_count counts groups sent. Once it reaches total_r_count - 1,
                        // the next group is the final, shorter one. For example, totsmp = 10 and
                        // repgsz = 4 give total_r_count = 3 and last_r_count = 2; after two sends
                        // the third group holds 2 records.
                        trmon.curr_gpr_count++;
                        if (trmon.curr_gpr_count >= (trmon.total_r_count - 1))
                            trmon.curr_r_size = trmon.last_r_count;
                        else
                            trmon.curr_r_size = trmon.repgsz;

                        // Once totsmp samples have been taken, the slot is emptied and the trace
                        // ends without an end request.
                        if (trmon.total_count >= trmon.totsmp)
                        {
                            trmon.clear();
                            trmon_tab.tr_mon_tab[x] = null;
                        }
                        else
                        {
                            // Otherwise, releases the SVID tree nodes; the next sample rebuilds
                            // them through setup_trace_svid_list.
                            for (j = 0; j < trmon.svid_count; j++)
                                trmon.tr_sv_list[j].clear();
                        }
                    }
                    else
                    {
                        // On an encode error the slot stays registered and sampling continues with
                        // an empty group; total_count is not rolled back.
                        EngAPI.OutLog(" !!! S6F1 Send Error c= " + x.ToString());
                        trmon.clear();
                        trmon.record_count = 0;
                    }
                }
            }
        }
        
        /// <summary>
        /// Releases the native values held by each stored record. The cleared objects stay in the
        /// array, and the next group's tr_set_sv_data overwrites them.
        /// </summary>
        private static void clear_data_list(TTRACE_DATA_SEND[,] data_list, int sv_count, int repgsz)
        {
            if (data_list == null)
                return;
            for(int i=0; i<sv_count; i++)
            {
                for(int j=0; j<repgsz; j++)
                {
                    if (data_list[i, j] != null)
                        data_list[i, j].clear();
                }
            }

        }
        /// <summary>
        /// Clears and rebuilds tr_sv_list, one tree per SVID, while holding class_V's lock. It
        /// stops at the first SVID missing from M_SV and leaves the later entries null. In all
        /// cases it returns 0.
        /// </summary>
        private static int setup_trace_svid_list(int x)
        {
            uint svid;
            TTRACE_MON trmon = trmon_tab.tr_mon_tab[x];
 
            trmon.clear();

            TV_INFO svinfo;

            string id = EngAPI.M_TRACE.get_id(x);
            TTRACE_INFO info = EngAPI.M_TRACE.get_TTRACE_INFO(id);

            class_V.get_mutex();

            // Sized from svid_count, which setup_trmon_info copied from the trace definition.
            trmon.tr_sv_list = new TTR_SVID_LIST[trmon.svid_count];
            
            for (int i = 0; i < trmon.svid_count; i++)
            {
                svid = trmon.svid_list[i];
                svinfo = EngAPI.M_SV.get_TV_INFO(svid);
                if (svinfo == null)
                {
                    EngAPI.OutLog("####  ERROR setup_trace_svid_list  svid=" + svid.ToString() + " ifo_ptr=NULL error");
                    break;
                }
                trmon.tr_sv_list[i] = new TTR_SVID_LIST();
                setup_next_svid_list(trmon.tr_sv_list[i], svinfo);
            }

            class_V.rls_mutex();

            return 0;
        }
        /// <summary>
        /// Copies the SVID, format and size into one node. For list format (ICODE_L) it recurses
        /// into every linked SVID to build child nodes. It returns -1 as soon as any linked SVID
        /// has no info, and children after that point stay empty nodes.
        /// </summary>
        private static int setup_next_svid_list(TTR_SVID_LIST list, TV_INFO svinfo)
        {
            int ret = 0;

            list.svid = svinfo.vid;
            list.fmt = svinfo.format;
            list.asize = svinfo.asize;

            if (list.fmt == HSMS.ICODE_L)
            {
                list.next_count = svinfo.link_v_count;
                if (list.next_count > 0)
                {
                    list.next_list = new TTR_SVID_LIST[list.next_count];

                    TV_INFO wk_sp;
                    for (int i = 0; i < list.next_count; i++)
                    {
                        list.next_list[i] = new TTR_SVID_LIST();

                        wk_sp = EngAPI.M_SV.get_TV_INFO(svinfo.link_vid_list[i]);
                        if (wk_sp == null)
                        {
                            EngAPI.OutLog("####  ERROR setup_next_svid_list  svid=" + svinfo.link_vid_list[i].ToString() + " ifo_ptr=NULL error");
                            ret = -1;
                            break;
                        }
                        ret = setup_next_svid_list(list.next_list[i], wk_sp);
                        if (ret < 0)
                            break;
                    }
                }
            }
            return ret;
        }
        /// <summary>
        /// Records one sample as column record_count of data_list, one row per SVID, while holding
        /// class_V's lock. Counters advance only if every SVID succeeded. It returns 1 when
        /// record_count reaches curr_r_size; for example, with curr_r_size = 4 the fourth
        /// successful call returns 1.
        /// </summary>
        private static int tr_set_sv_data(int x)
        {
            int ret = 0;
            TV_INFO svinfo;
            
            TTRACE_MON trmon = trmon_tab.tr_mon_tab[x];

            class_V.get_mutex();

            for (int i = 0; i < trmon.svid_count; i++)
            {
                svinfo = EngAPI.M_SV.get_TV_INFO(trmon.svid_list[i]);
                if (svinfo == null)
                {
                    ret = -1;
                    break;
                }
                TTRACE_DATA_SEND ds_info = new TTRACE_DATA_SEND();

                ds_info.svid = trmon.svid_list[i];
                ds_info.fmt = trmon.tr_sv_list[i].fmt;
                ds_info.asize = trmon.tr_sv_list[i].asize;

                ret = set_sv_send_data(ds_info, 1, trmon.tr_sv_list[i]);
                if (ret < 0)
                {
                    break;
                }
                // record_count stays below repgsz, because do_trace_operation resets it after each
                // full group and curr_r_size never exceeds repgsz.
                int wk = trmon.record_count;
                trmon.data_list[i, wk] = ds_info;
            }
            if (ret >= 0)
            {
                trmon.record_count++;
                trmon.total_count++;

                if (trmon.record_count >= trmon.curr_r_size)
                    ret = 1;
            }
            class_V.rls_mutex();

            return ret;
        }
        /// <summary>
        /// Fills one record from the live SV value. A non-list value of size 0 gets a zero pointer.
        /// Any other non-list value gets the pointer returned by PtrToFormatData, which
        /// TTRACE_DATA_SEND.clear later frees. A list value gets a child array filled recursively
        /// using the names in list.next_list.
        /// </summary>
        private static int set_sv_send_data(TTRACE_DATA_SEND ds_info, int total_count, TTR_SVID_LIST list)
        {
            int ret = 0;
            TV_INFO info;

            if (ds_info.fmt != HSMS.ICODE_L)
            {
                if (ds_info.asize == 0)
                    ds_info.val_ptr = System.IntPtr.Zero;
                else
                {
                    info = class_V.get_TV_INFO(ds_info.svid);
                    if (info == null)
                    {
                        ret = -1;
                        return -1;
                    }
                    // Overwrites svid, format and size with the live values, so the record matches
                    // the value actually captured.
                    ds_info.svid = info.vid;
                    ds_info.fmt = info.format;
                    ds_info.asize = info.asize;
                    ds_info.val_ptr = class_data_lib.PtrToFormatData(info.value, info.format, info.asize, 5562);  //  ALLOC 1
                }
            }
            else
            {
                info = class_V.get_TV_INFO(ds_info.svid);

                // The child count comes from the live info, but child SVIDs come from
                // list.next_list, so that node list must hold at least link_v_count entries.
                ds_info.next_size = info.link_v_count;
                if (ds_info.next_size == 0)
                    ret = 0;
                else
                {
                    ds_info.next_link = new TTRACE_DATA_SEND[ds_info.next_size];
                    if (list.next_count > 0)
                    {
                        TV_INFO wk_sp;
                        for (int i = 0; i < ds_info.next_size; i++)
                        {
                            ds_info.next_link[i] = new TTRACE_DATA_SEND();

                            ds_info.next_link[i].svid = list.next_list[i].svid;
                            wk_sp = class_V.get_TV_INFO(ds_info.next_link[i].svid);
                            if (wk_sp == null)
                            {
                                EngAPI.OutLog(" ???");
                                ret = -1;
                                break;
                            }
                            ds_info.next_link[i].fmt = list.next_list[i].fmt;
                            ds_info.next_link[i].asize = list.next_list[i].asize;

                            ret = set_sv_send_data(ds_info.next_link[i], 1, list.next_list[i]);  // define SV
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Starts or restarts the trace in slot x: an existing TTRACE_MON is cleared and reused,
        /// otherwise a new one is created. Slots with no registered id or definition are ignored.
        /// </summary>
        private static void reg_tr_mon_go(int x)
        {
            string id = EngAPI.M_TRACE.get_id(x);

            if ((id == null) || (id == ""))
                return;

            TTRACE_INFO info = EngAPI.M_TRACE.get_TTRACE_INFO(id);
            if (info == null)
                return;

            if (trmon_tab.tr_mon_tab[x] != null)
                trmon_tab.tr_mon_tab[x].clear();
            else
                trmon_tab.tr_mon_tab[x] = new TTRACE_MON();

            setup_trmon_info(trmon_tab.tr_mon_tab[x], info);
        }
        /// <summary>
        /// Copies the trace definition into slot state and computes the group plan. It also records
        /// the start time that do_trace_operation measures against.
        /// </summary>
        private static void setup_trmon_info(TTRACE_MON minfo, TTRACE_INFO tinfo)
        {
            minfo.curr_gpr_count = 0;

            minfo.svid_count = tinfo.svid_count;
            minfo.svid_list = new uint[tinfo.svid_count];
            for (int i = 0; i < tinfo.svid_count; i++)
                minfo.svid_list[i] = tinfo.svid_list[i];

            minfo.totsmp = tinfo.totsmp;
            // A negative totsmp becomes 0x7ffffffe, so the total_count check practically never
            // ends the trace.
            if (minfo.totsmp < 0)
                minfo.totsmp = 0x7ffffffe;
            minfo.dsper = tinfo.dsper_time;
            minfo.trid = tinfo.trid;
            minfo.repgsz = tinfo.repgsz;

            // Splits totsmp into groups of repgsz. For example, 10 and 4 give 2 full groups plus a
            // remainder of 2, so total_r_count = 3 and last_r_count = 2, while 8 and 4 give
            // total_r_count = 2 and last_r_count = 4. A repgsz of 0 throws DivideByZeroException
            // here.
            minfo.total_r_count = minfo.totsmp / tinfo.repgsz;
            minfo.last_r_count = minfo.totsmp % tinfo.repgsz;
            if (minfo.last_r_count == 0)
                minfo.last_r_count = minfo.repgsz;
            else
                minfo.total_r_count++;

            minfo.last_flag = 0;

            // With a single group, the first group is also the last, so it uses the last group's
            // size.
            if (minfo.total_r_count == 1)
                minfo.curr_r_size = minfo.last_r_count;
            else
                minfo.curr_r_size = minfo.repgsz;

            minfo.record_count = 0;

            DALRODEX_INFO.GetLocalTime(ref minfo.t_start);

            uint wk;
            DALRODEX_INFO.SystemTime p = minfo.t_start;
            wk = (uint)(p.wHour * K_h +
                      p.wMinute * K_m +
                      p.wSecond * K_s +
                      p.wMiliseconds);
            minfo.t_start_m = wk;

            // One row per SVID and one column per record in a group.
            minfo.data_list = new TTRACE_DATA_SEND[minfo.svid_count, minfo.repgsz];

            minfo.sv_area_flag = 1;

        }
        /// <summary>
        /// Empties slot index and releases its SVID tree. Indices outside the table and already
        /// idle slots are ignored.
        /// </summary>
        private static void rmv_tr_mon_go(int index)
        {
            index = index & 0x7fff;

            if (index >= max_mon_tab)
                return;

            TTRACE_MON pt = trmon_tab.tr_mon_tab[index];

            if (pt == null)
                return;

            pt.clear();
            trmon_tab.tr_mon_tab[index] = null;
        }

        /// <summary>
        /// Encodes the slot's data into an S6F1 message and sends it only if encoding returned 0.
        /// The message buffer is freed either way. The return value is the encode result, so 0 here
        /// does not report the send outcome.
        /// </summary>
        private static int tr_send_s6f1_X(int x)
        {
            int ret = 0;
            DSHMSG mi;
            mi = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref mi,Define.STREAM_06,Define.FUNC_01,1,class_S6F1.BUFF_SIZE);

            ret = class_S6F1.EncodeS6F1(ref mi, trmon_tab.tr_mon_tab[x]);
            class_SendS6F1_EXT bh = new class_SendS6F1_EXT();

            if (ret == 0)
                bh.SendS6F1(ref mi, cback, 601);
            HSMS_LIB.free_DSHMSG(ref mi);
            return ret;
        }
        /// <summary>
        /// The static field keeps one delegate instance referenced for as long as the class is
        /// loaded.
        /// </summary>
        static class_CALLBACK.callback_ack cback = new class_CALLBACK.callback_ack(callback);

        /// <summary>
        /// Logs only a nonzero ack6 from the S6F2 reply and always returns 0.
        /// </summary>
        private static int callback(int end_status, int ack6, uint upara)
        {
            if (ack6 != 0)
            {
                EngAPI.OutLog(" ** S6F2 received upara = " + upara.ToString() + " ack6=" + ack6.ToString());
            }
            return 0;
        }

    }

    /// <summary>
    /// Of these fields, TraceMonitor uses only tr_mon_tab.
    /// </summary>
    public class TMTRMON_INFO
    {
        public int tr_mon_stop_flag;
        public int tr_mon_count;
        public TTRACE_MON[] tr_mon_tab;
        public IntPtr trid_mutex;
    }
    /// <summary>
    /// Per-slot running state: group plan, counters, the SVID tree (tr_sv_list) and the sampled
    /// records (data_list).
    /// </summary>
    public class TTRACE_MON
    {
        public int flag;
        public int sv_area_flag;
        public int time_count;
        public int record_count;
        public int sample_no;
        public string trid;
        public int svid_count;
        public uint/*DWORD*/[] svid_list;
        public TTR_SVID_LIST[] tr_sv_list;
        public int totsmp;
        public int dsper;
        public int repgsz;
        public int total_count;

        public int total_r_count;

        public int curr_r_size;
        public int curr_gpr_count;

        public int last_r_count;
        public int last_flag;

        public int index;

        public TTRACE_DATA_SEND[,] data_list;

        public DALRODEX_INFO.SystemTime t_start;
        public uint t_start_m;



        /// <summary>
        /// Releases only the SVID tree nodes; counters, data_list and start time keep their values.
        /// </summary>
        public void clear()
        {
            if(tr_sv_list != null)
            {
                for (int i = 0; i < svid_count; i++)
                {
                    if (tr_sv_list[i] != null)
                        tr_sv_list[i].clear();
                    tr_sv_list[i] = null;
                }
            }
        }
    }
    /// <summary>
    /// Tree node describing one SVID; list-format SVIDs have next_count children in next_list.
    /// </summary>
    public class TTR_SVID_LIST
    {
        public uint svid;
        public int fmt;
        public int asize;

        public int next_count;
        public TTR_SVID_LIST[] next_list;

        /// <summary>
        /// Recursively resets children and replaces next_list with an empty array; fmt and asize
        /// keep their values.
        /// </summary>
        public void clear()
        {
            svid = 0;
            if (next_count > 0)
            {
                for (int i = 0; i < next_count; i++)
                {
                    if (next_list[i] != null)
                        next_list[i].clear();
                }
            }
            next_list = new TTR_SVID_LIST[0];
            next_count = 0;
        }
    }
    /// <summary>
    /// One sampled value: val_ptr holds a native buffer for non-list formats, and next_link holds
    /// child records for list format.
    /// </summary>
    public class TTRACE_DATA_SEND
    {
        public uint svid;
        public int fmt;
        public int asize;
        public IntPtr val_ptr;

        public int next_size;
        public TTRACE_DATA_SEND[] next_link;


        /// <summary>
        /// Frees native memory, then zeroes every field, so a second call finds a zero pointer and
        /// frees nothing.
        /// </summary>
        public void clear()
        {
            if (fmt != HSMS.ICODE_L)
            {
                if (val_ptr != System.IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(val_ptr);
                }
            }
            else
                clear_next_link(next_link, next_size);
            svid = 0; fmt = 0; asize = 0;
            val_ptr = System.IntPtr.Zero;
            next_size = 0;
            next_link = null;
        }
        /// <summary>
        /// Walks children recursively and frees their buffers without zeroing their pointers; the
        /// caller then drops next_link.
        /// </summary>
        private void clear_next_link(TTRACE_DATA_SEND[] next_list, int next_size)
        {
            for(int i=0; i<next_size; i++)
            {
                if (next_list[i].fmt == HSMS.ICODE_L)
                    clear_next_link(next_list[i].next_link, next_list[i].next_size);
                else if (next_list[i].val_ptr != System.IntPtr.Zero)
                    DSH_Malloc.FreeMemory(next_list[i].val_ptr);
            }
        }
    }

    /// <summary>
    /// Table of 128 streams, each holding up to 16 function numbers; s_count is one more than the
    /// highest stream added.
    /// </summary>
    public class TSPOOL_INFO : IDisposable
    {
        public int s_count;
        public TSTRE_INFO[] stre_list = new TSTRE_INFO[128];

        bool disposed = false;

        public TSPOOL_INFO()
        {
            clear();
        }
        ~TSPOOL_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!(disposed))
            {
                clear();
                disposed = true;
            }
        }
        

        /// <summary>
        /// Replaces every stream entry with a fresh one holding a 16-slot function list; s_count
        /// keeps its value.
        /// </summary>
        public void clear()
        {
            int s = 128;

            stre_list = new TSTRE_INFO[s];

            for (int i = 0; i < s; i++)
            {
                stre_list[i] = new TSTRE_INFO();
                stre_list[i].func_list = new int[16];
            }
        }
        
        /// <summary>
        /// Resets only the function count of stream s, for s in 0 to 127; add_spool_SF reallocates
        /// its list on the next add.
        /// </summary>
        public void clear(int s)
        {
            if ((s < 0) || (s > 127))
            {
                return;
            }
            stre_list[s].f_count = 0;
        }

        /// <summary>
        /// Appends func to stream's list, accepting stream 0 to 127 and func 0 to 254 and returning
        /// -1 otherwise. The list holds 16 functions, so a 17th add to one stream throws
        /// IndexOutOfRangeException. Adding stream 6 raises s_count to 7 if it was lower.
        /// </summary>
        public int add_spool_SF(int stream, int func)
        {
            if ((stream < 0) || (stream >= 128))
            {
                return -1;
            }
            if ((func < 0) || (func >= 255))
            {
                return -1;
            }
            if (stre_list[stream] == null)
            {
                stre_list[stream] = new TSTRE_INFO();
                stre_list[stream].f_count = 0;
                stre_list[stream].func_list = new int[16];
            }

            if (stre_list[stream].f_count == 0)
            {
                stre_list[stream].func_list = new int[16];
            }


            stre_list[stream].stream = stream;
            stre_list[stream].func_list[stre_list[stream].f_count] = func;
            stre_list[stream].f_count++;
            if (s_count <= stream) s_count = stream + 1;

            return 0;
        }

        /// <summary>
        /// flist must hold at least the stream's f_count entries; s is not range-checked.
        /// </summary>
        public int get(int s, int[] flist)
        {
            int f_count;

            f_count = stre_list[s].f_count;
           for(int i = 0; i<f_count; i++)
                flist[i] = stre_list[s].func_list[i];
            return f_count;
        }

        /// <summary>
        /// Copies the first src.s_count streams into dst, giving each a function list sized exactly
        /// to its count. Streams with a count of 0 keep dst's existing list. A null dst is replaced
        /// by a new TSPOOL_INFO, whose 128 entries are already allocated.
        /// </summary>
        public static new int copy(ref TSPOOL_INFO dst, TSPOOL_INFO src)
        {
            if (src == null) return -1;

            if (dst == null)
                dst = new TSPOOL_INFO();
            int f_count;
            dst.s_count = src.s_count;
            for (int s_count = 0; s_count < src.s_count; s_count++)
            {

                f_count = src.stre_list[s_count].f_count;
                dst.stre_list[s_count].f_count = f_count;
                if (f_count != 0)
                {
                    dst.stre_list[s_count].func_list = new int[src.stre_list[s_count].f_count];
                    for (int i = 0; i < src.stre_list[s_count].f_count; i++)
                    {
                        dst.stre_list[s_count].func_list[i] = src.stre_list[s_count].func_list[i];
                    }
                }
            }
            return 0;
        }
    }

    public class TSTRE_INFO : IDisposable
    {
        public int stream;
        public int f_count;
        public int[] func_list;
        bool disposed = false;
        public TSTRE_INFO()
        {
            func_list = new int[16];
        }
        ~TSTRE_INFO()
        {
            Dispose();
        }
        /// <summary>
        /// Disposing only resets the fields, since the class holds no native memory.
        /// </summary>
        public void Dispose()
        {
            if (!(disposed))
            {
                clear();
            }
            disposed = true;
        }

        public void clear()
        {
            stream = 0;
            f_count = 0;
            func_list = new int[0];
        }
    }
    /// <summary>
    /// Per-stream lists of rejected functions. The parameterless constructor leaves stre_list null,
    /// so init must be called before set_strack or add_err.
    /// </summary>
    public class TSPOOL_ERR_INFO
    {
        public int rsack;
        public int err_count;
        public TSTRE_ERR_INFO[] stre_list;

        public TSPOOL_ERR_INFO()
        {
        }
        public TSPOOL_ERR_INFO(int rsack)
        {
            this.rsack = rsack;
            stre_list = new TSTRE_ERR_INFO[128];
        }
        public void init(int rsack)
        {
            this.rsack = rsack;
            stre_list = new TSTRE_ERR_INFO[128];
        }
        public void clear()
        {
            rsack = 0;
            err_count = 0;
            stre_list = new TSTRE_ERR_INFO[128];
        }

        public int set_strack(int stream, int strack)
        {
            if ((stream < 0) || (stream >= 128))
            {
                return -1;
            }
            if (stre_list[stream] == null)
                stre_list[stream] = new TSTRE_ERR_INFO();
            stre_list[stream].strack = strack;
            return 0;
        }

        /// <summary>
        /// Appends func (0 to 255) to stream's error list, growing it by one each time. err_count
        /// rises only on a stream's first error; for example, three errors on stream 1 give
        /// err_count 1 and f_count 3.
        /// </summary>
        public int add_err(int stream, int func)
        {
            if ((stream < 0) || (stream >= 128))
            {
                return -1;
            }
            if ((func < 0) || (func >= 256))
            {
                return -1;
            }
            if (stre_list[stream] == null)
                stre_list[stream] = new TSTRE_ERR_INFO();
            if (stre_list[stream].f_count == 0)
            {

                stre_list[stream].func_list = new int[1];
                err_count++;
            }
            else
            {
                // Grows the array by one element, keeping the existing entries, so f_count always
                // equals the list length.
                Array.Resize(ref stre_list[stream].func_list, stre_list[stream].f_count + 1);
            }
            stre_list[stream].func_list[stre_list[stream].f_count] = func;
            stre_list[stream].f_count++;
            stre_list[stream].flag = 1;

            return 0;
        }
    }
    public class TSTRE_ERR_INFO
    {
        public int flag;
        public int strack;
        public int stream;
        public int f_count;
        public int[] func_list;
    }
    public class TTERM_INFO
    {
        public int tid;
        public string text;

        public void clear()
        {
            tid = 0;
            text = "";
        }
        public void set_msg(int tid, string msg_text)
        {
            this.tid = tid;
            this.text = msg_text;
        }
        /// <summary>
        /// A null dst is replaced by a new instance through the ref parameter.
        /// </summary>
        public static new int copy(ref TTERM_INFO dst, TTERM_INFO src)
        {
            if (src == null) return -1;

            if (dst == null)
                dst = new TTERM_INFO();

            dst.tid = src.tid;
            dst.text = src.text;

            return 0;
        }

    }
    public class TTERM_MULTI_INFO
    {
        public int tid;
        public int count;
        public string[] list;

        public TTERM_MULTI_INFO()
        {
        }
        public TTERM_MULTI_INFO(int tid)
        {
            this.tid = tid;
        }

        public void clear()
        {
            tid = 0;
            count = 0;
            list = new string[0];
        }
        /// <summary>
        /// Grows list by exactly one slot per message, so list.Length always equals count.
        /// </summary>
        public void add_msg(string msg)
        {
            if (list == null)
                list = new string[0];
            Array.Resize(ref list, count + 1);
            list[count++] = msg;
        }
        // msg += s appends s through add_msg; msg itself stands for this object.
        public TTERM_MULTI_INFO msg { get { return this; } set { } }
        /// <summary>
        /// Modifies and returns the left-hand instance itself, so info + "x" changes info as well.
        /// </summary>
        public static TTERM_MULTI_INFO operator +(TTERM_MULTI_INFO info, string msg) { info.add_msg(msg); return info; }
        /// <summary>
        /// When src.count is 0, dst.count becomes 0 but dst.list keeps whatever it held.
        /// </summary>
        public static new int copy(ref TTERM_MULTI_INFO dst, TTERM_MULTI_INFO src)
        {
            if (src == null) return -1;

            if (dst == null)
                dst = new TTERM_MULTI_INFO();

            dst.tid = src.tid;
            dst.count = src.count;

            if (src.count > 0)
            {
                dst.list = new string[src.count];

                for (int i = 0; i < src.count; i++)
                {
                    dst.list[i] = src.list[i];
                }
            }
            return 0;
        }
    }
    /// <summary>
    /// Trace definition read by reg_tr_mon_go to set up a slot; dsper_time is the parsed form of
    /// the dsper string, set through set_parameter.
    /// </summary>
    public class TTRACE_INFO : IDisposable
    {
        public int flag;
        public int index;
        public int state;
        public string name;
        public string trid;
        public int format;
        public string dsper;
        public int dsper_time;
        public int totsmp;
        public int repgsz;
        public int gsz_fmt;
        public int svid_count;
        public uint/*DWORD*/[] svid_list;

        bool disposed = false;

        public TTRACE_INFO()
        {
        }
        ~TTRACE_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!(disposed))
            {
                clear();
                disposed = true;
            }
        }
        /// <summary>
        /// totsmp ends at 16 because the second assignment overrides the first; dsper_time is not
        /// reset.
        /// </summary>
        public void clear()
        {
            trid = "";
            dsper = "0";
            totsmp =  0;
            totsmp = 16;
            repgsz = 0;
            gsz_fmt = 16;
            svid_count = 0;
            svid_list = null;
        }

        /// <summary>
        /// Keeps dsper_time consistent with dsper by parsing it with class_S2F23.dsper_str_to_bin.
        /// </summary>
        public void set_parameter(string dsper, int totsmp, int repgsz)
        {
            this.dsper = dsper;
            this.dsper_time = class_S2F23.dsper_str_to_bin(this.dsper);
            this.totsmp = totsmp;
            this.repgsz = repgsz;
        }

        /// <summary>
        /// Rejects an SVID unknown to M_SV with -1; otherwise appends it and grows the list by one.
        /// </summary>
        public int add_svid(uint svid)
        {
            TV_INFO dst = EngAPI.M_SV.get_TV_INFO(svid);

            if (dst == null)
            {
                return -1;
            }
            if (svid_count == 0)
            {
                svid_list = new uint[1];
            }
            else
                Array.Resize(ref svid_list, svid_count + 1);

            svid_list[svid_count] = svid;

            svid_count++;

            return 0;
        }
        /// <summary>
        /// svid_list is newly allocated only when src has SVIDs; with none, dst.svid_list keeps its
        /// old array.
        /// </summary>
        public new static int copy(ref TTRACE_INFO dst, TTRACE_INFO src)
        {
            if (src == null) return -1;

            if (dst == null)
                dst = new TTRACE_INFO();

            dst.index = src.index;
            dst.state = src.state;
            dst.name = src.name;
            dst.flag = src.flag;
            dst.trid = src.trid;
            dst.format = src.format;
            dst.dsper = src.dsper;
            dst.dsper_time = src.dsper_time;
            dst.totsmp = src.totsmp;
            dst.repgsz = src.repgsz;
            dst.gsz_fmt = src.gsz_fmt;
            dst.svid_count = src.svid_count;
            if (src.svid_count > 0)
            {
                dst.svid_list = new uint[src.svid_count];
            }
            for (int i = 0; i < src.svid_count; i++)
                dst.svid_list[i] = src.svid_list[i];

            return 0;
        }
    }

    /// <summary>
    /// Collected trace report holding count SV values in sv_list. Dispose, or the finalizer if
    /// Dispose was not called, frees their native buffers.
    /// </summary>
    public class TTRACE_DATA : IDisposable
    {
        public string trid;
        public int smpln;
        public string stime ;

        public int count ;

        public TTRACE_SV[] sv_list;

        bool disposed = false;

        public TTRACE_DATA()
        {
        }
        ~TTRACE_DATA()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!(disposed))
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        /// <summary>
        /// Frees each value buffer and zeroes its pointer, so repeated calls free nothing twice;
        /// count and sv_list themselves are kept.
        /// </summary>
        public void clear()
        {
            trid = "";
            smpln = 0;
            stime = "";

            for (int i = 0; i < count; i++)
            {
                if (sv_list[i].sv != System.IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(sv_list[i].sv);
                    sv_list[i].sv = System.IntPtr.Zero;
                }
                sv_list[i].format = 0;
                sv_list[i].asize = 0;
            }
        }

        /// <summary>
        /// Stores a separate TTRACE_SV built by TTRACE_SV.copy, so the caller keeps ownership of
        /// info.
        /// </summary>
        public void add_sv(TTRACE_SV info)
        {
            if (count == 0)
            {
                sv_list = new TTRACE_SV[1];
            }
            else
                Array.Resize(ref sv_list, count + 1);

            sv_list[count] = new TTRACE_SV();

            TTRACE_SV.copy(ref sv_list[count], info);
            
            count++;
        }

        /// <summary>
        /// Each SV goes through TTRACE_SV.copy, so dst gets its own entries and its own value
        /// pointers.
        /// </summary>
        public new static int copy(ref TTRACE_DATA dst, TTRACE_DATA src)
        {
            if (src == null) return -1;

            if (dst == null)
                dst = new TTRACE_DATA();

            dst.trid = src.trid;
            dst.smpln = src.smpln;
            dst.stime = src.stime;
            dst.count = src.count;

            if (src.count > 0)
            {
                dst.sv_list = new TTRACE_SV[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.sv_list[i] = new TTRACE_SV();
                    TTRACE_SV.copy(ref dst.sv_list[i], src.sv_list[i]);
                }
            }
            return 0;
        }
    }
   /// <summary>
   /// One traced value; sv is a native buffer released by clear. The link fields are not touched by
   /// clear or copy.
   /// </summary>
   public class TTRACE_SV : IDisposable
    {
        public uint svid;
        public int format;
        public int asize;
        public IntPtr sv;

        public int link_count;
        public TTRACE_SV[] link_list;

        bool disposed = false;

        public TTRACE_SV()
        {
        }
        ~TTRACE_SV()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!(disposed))
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        public void clear()
        {
            if (sv != System.IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(sv);
                sv = System.IntPtr.Zero;
            }
            format = asize = 0;
        }

        /// <summary>
        /// Stores the pointer returned by PtrToFormatData for the caller's buffer; clear releases
        /// the stored one.
        /// </summary>
        public void set(uint svid, int fmt, IntPtr sv, int size)
        {
            this.svid = svid;
            this.format = fmt;
            this.asize = size;
            this.sv = class_data_lib.PtrToFormatData(sv, fmt, size, 5563);
        }

        /// <summary>
        /// dst.sv is set from PtrToFormatData on src.sv and is released by dst's own clear;
        /// link_count and link_list are not copied.
        /// </summary>
        public new static int copy(ref TTRACE_SV dst, TTRACE_SV src)
        {
            if (src == null) return -1;
            if (dst == null)
                dst = new TTRACE_SV();

            dst.svid = src.svid;
            dst.format = src.format;
            dst.asize = src.asize;
            dst.sv = class_data_lib.PtrToFormatData(src.sv, src.format, src.asize, 5564);
            return 0;
        }

    }
}
