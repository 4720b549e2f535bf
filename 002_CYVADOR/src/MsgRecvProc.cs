using System.Threading;
using System.Collections;
using System.Windows.Forms;
using BelviRen;

namespace CYVADOR
{
    /// <summary>
    /// Single static dispatcher for received host messages. One worker thread drains a queue of
    /// manager-table indexes and hands each message to its SxFy handler.
    /// </summary>
    public class MsgRecvProc
    {
        /// <summary>
        /// Only one worker is tracked. Calling start_proc_req_thread twice overwrites this
        /// reference without stopping the first thread.
        /// </summary>
        private static Thread thread_req; 		// 전문 처리 thread

        /// <summary>
        /// 수신 처리 queue
        /// </summary>
        public static Queue proc_req_queue = new Queue(128);

        private static int stop_req_flag = 0;   // 처리 thread를 중단할 것을 요청
        private static int active_flag = 0;     // 처리 thread의 현재 상태, 1->active, 0->idle

        /// <summary>
        /// 수신 전문 처리 thread에게 전문 처리 요청인 mgr_index를 index한 queue 사용
        /// </summary>
        public static void put_proc_queue(int mgrx)
        {
            // Stores only the manager-table index, not the message. The message itself stays in
            // EngAPI.M_TMGR_S until the worker or the shutdown drain frees it.
            lock (proc_req_queue.SyncRoot)
            {
                proc_req_queue.Enqueue(mgrx);
            }
        }

        /// <summary>
        /// 전문 처리 request queue에서 get, 있을 경우 mgr index return
        /// </summary>
        public static int get_proc_queue()
        {
            // Returns -1 when the queue is empty. Callers treat -1 as "nothing to do", so a valid
            // index must never be -1.
            lock (proc_req_queue.SyncRoot)
            {
                if (proc_req_queue.Count > 0)
                    return (int)proc_req_queue.Dequeue();
                else
                    return -1;
            }
        }

        /// <summary>
        /// Reports the current queue depth. It is read without a lock, so the value can be stale as
        /// soon as it returns.
        /// </summary>
        public static int any_proc_req_queue()
        {
            return proc_req_queue.Count;
        }

        /// <summary>
        /// process thread를 수행하기 위해, 전문 처리 thread를 start함
        /// </summary>
        public static void start_proc_req_thread()
        {
            // The thread is created as a foreground thread, so the process cannot exit until
            // MsgProcThread sees stop_req_flag and returns.
            thread_req = new Thread(new ThreadStart(MsgProcThread));
            thread_req.Start();
        }

        /// <summary>
        /// 전문 처리 thread를 요청함, thread의 active 상태 get flag를 이용,
        /// 처리 중인 작업이 완전히 끝낸 후 안전하게 종료함.
        /// </summary>
        public static void stop_proc_req_thread()
        {
            // Only raises the request. The worker checks it between 5 ms sleeps, so after the 10
            // ms wait callers should poll get_active_flag until it reads 0 before assuming the
            // queue is drained.
            stop_req_flag = 1;
            Thread.Sleep(10);		// give a time to thread
        }

        /// <summary>
        /// 전문 처리 thread의 현재 상태 get함, 1이면 처리중임
        /// </summary>
        public static int get_active_flag()
        {
            // Reads 1 from thread start until the very last statement of MsgProcThread. A 0
            // therefore means the leftover queue has already been freed.
            return active_flag;
        }

        /// <summary>
        /// Worker loop. Each pass handles at most one queued message and then sleeps 5 ms, so
        /// throughput is roughly bounded to one message per pass.
        /// </summary>
        private static void MsgProcThread()
        {
            TMSG_MGR_INFO info;
            DSHMSG msg;
            int mgrx, trid;
            int old_id;

            // Set before anything else so a stop request issued right after start still sees the
            // thread as active.
            active_flag = 1;	// set active

            EngAPI.OutLog(" <thread>  MsgProcThread() start");

            while (stop_req_flag == 0)
            {
                // This inner while is a single-pass block, not a loop. Every path ends in break,
                // which lets the queue-empty and missing-table checks bail out early.
                while (true)
                {
                    //--------------------
                    // get mgrx from queue
                    //--------------------
                    if ((mgrx = MsgRecvProc.get_proc_queue()) == -1) break;

                    //-------------------
                    // get mgr_table info
                    //-------------------
                    if ((info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx)) == null) break;
                    // The handler receives the message by ref from the manager table entry.
                    msg = info.smsg;
                    // trid identifies the host transaction. Handlers pass it back so the reply is
                    // matched to this primary.
                    trid = info.trid;

                    //-------------------------
                    // make id : strm * 256 + f
                    //-------------------------
                    old_id = msg.stream * 256 + msg.function;

                    // The key is stream * 256 + function, for example S2F41 gives 2 * 256 + 41 =
                    // 553. TMsgID values must use the same encoding or no case will match.
                    switch (old_id)
                    {
                        //------------
                        // primary
                        //------------
                        case (int)TMsgID.S1F1:      // S1F1 R
                            S1F1_Proc.S1F1_r_proc(ref msg, trid);			// S1F1 R
                            break;

                        case (int)TMsgID.S1F3:      // S1F3 R
                            S1F3_Proc.S1F3_r_proc(ref msg, trid);           // S1F3 R
                            break;

                        case (int)TMsgID.S1F13:     // S1F13 S
                            S1F13_Proc.S1F13_r_proc(ref msg, trid);         // S1F13 R
                            break;

                        case (int)TMsgID.S1F15:     // S1F15 S
                            S1F15_Proc.S1F15_r_proc(ref msg, trid);         // S1F15 R
                            break;

                        case (int)TMsgID.S1F17:      // S1F17 R
                            S1F17_Proc.S1F17_r_proc(ref msg, trid);          // S1F17 R
                            break;

                        case (int)TMsgID.S1F11:       // S1F11 R
                            S1F11_Proc.S1F11_r_proc(ref msg, trid);           // S1F11 R
                            break;

                        case (int)TMsgID.S2F13:      // S2F13 R
                            S2F13_Proc.S2F13_r_proc(ref msg, trid);        // S2F13 S
                            break;

                        case (int)TMsgID.S2F15:      // S2F15 R
                            S2F15_Proc.S2F15_r_proc(ref msg, trid);          // S2F15 S
                            break;

                        case (int)TMsgID.S2F17:      // S2F17 R
                            S2F17_Proc.S2F17_r_proc(ref msg, trid);          // S2F17 S
                            break;

                        case (int)TMsgID.S2F23:      // S2F23 R
                            S2F23_Proc.S2F23_r_proc(ref msg, trid);          // S2F23 S
                            break;

                        case (int)TMsgID.S2F29:      // S2F29 R
                            S2F29_Proc.S2F29_r_proc(ref msg, trid);          // S2F29 S
                            break;

                        case (int)TMsgID.S2F31:      // S2F31 R
                            S2F31_Proc.S2F31_r_proc(ref msg, trid);          // S2F31 S
                            break;

                        case (int)TMsgID.S2F33:      // S2F33 R
                            S2F33_Proc.S2F33_r_proc(ref msg, trid);          // S2F33 S
                            break;

                        case (int)TMsgID.S2F35:      // S2F35 R
                            S2F35_Proc.S2F35_r_proc(ref msg, trid);          // S2F35 S
                            break;

                        case (int)TMsgID.S2F37:      // S2F37 R
                            S2F37_Proc.S2F37_r_proc(ref msg, trid);          // S2F37 S
                            break;

                        case (int)TMsgID.S2F39:      // S2F39 R
                            S2F39_Proc.S2F39_r_proc(ref msg, trid);          // S2F39 S
                            break;

                        case (int)TMsgID.S2F41:      // S2F41 R
                            S2F41_Proc.S2F41_r_proc(ref msg, trid);          // S2F41 S
                            break;

                        case (int)TMsgID.S2F43:      // S2F43 R
                            S2F43_Proc.S2F43_r_proc(ref msg, trid);          // S2F43 S
                            break;

                        case (int)TMsgID.S2F45:      // S2F45 R
                            S2F45_Proc.S2F45_r_proc(ref msg, trid);          // S2F45 S
                            break;

                        case (int)TMsgID.S2F47:      // S2F47 R
                            S2F47_Proc.S2F47_r_proc(ref msg, trid);          // S2F47 S
                            break;

                        case (int)TMsgID.S2F49:      // S2F49 R
                            S2F49_Proc.S2F49_r_proc(ref msg, trid);          // S2F49 S
                            break;

                        case (int)TMsgID.S3F17:      // S3F17 R
                            S3F17_Proc.S3F17_r_proc(ref msg, trid);          // S3F17 S
                            break;

                        case (int)TMsgID.S3F23:      // S3F23 R
                            S3F23_Proc.S3F23_r_proc(ref msg, trid);          // S3F23 S
                            break;

                        case (int)TMsgID.S3F25:      // S3F25 R
                            S3F25_Proc.S3F25_r_proc(ref msg, trid);          // S3F25 S
                            break;

                        case (int)TMsgID.S3F27:      // S3F27 R
                            S3F27_Proc.S3F27_r_proc(ref msg, trid);          // S3F27 S
                            break;

                        case (int)TMsgID.S5F1:      // S5F1 R
                            S5F1_Proc.S5F1_r_proc(ref msg, trid);          // S5F1 S
                            break;

                        case (int)TMsgID.S5F3:      // S5F3 R
                            S5F3_Proc.S5F3_r_proc(ref msg, trid);          // S5F3 S
                            break;

                        case (int)TMsgID.S5F5:      // S5F5 R
                            S5F5_Proc.S5F5_r_proc(ref msg, trid);          // S5F5 S
                            break;

                        case (int)TMsgID.S5F7:      // S5F7 R
                            S5F7_Proc.S5F7_r_proc(ref msg, trid);          // S5F7 S
                            break;

                        case (int)TMsgID.S6F1:      // S6F1 R
                            S6F1_Proc.S6F1_r_proc(ref msg, trid);          // S6F1 S
                            break;

                        case (int)TMsgID.S6F11:      // S6F11 R
                            S6F11_Proc.S6F11_r_proc(ref msg, trid);          // S6F11 S
                            break;

                        case (int)TMsgID.S6F15:      // S6F15 R
                            S6F15_Proc.S6F15_r_proc(ref msg, trid);          // S6F15 S
                            break;

                        case (int)TMsgID.S6F19:      // S6F19 R
                            S6F19_Proc.S6F19_r_proc(ref msg, trid);          // S6F19 S
                            break;

                        // S6F21 is accepted but no handler is called for it.
                        case (int)TMsgID.S6F21:      // S6F21 R
                            break;

                        case (int)TMsgID.S6F23:      // S6F23 R
                            S6F23_Proc.S6F23_r_proc(ref msg, trid);          // S6F23 S
                            break;

                        case (int)TMsgID.S7F1:      // S7F1 R
                            S7F1_Proc.S7F1_r_proc(ref msg, trid);          // S7F1 S
                            break;

                        case (int)TMsgID.S7F3:      // S7F3 R
                            S7F3_Proc.S7F3_r_proc(ref msg, trid);          // S7F3 S
                            break;

                        case (int)TMsgID.S7F5:      // S7F5 R
                            S7F5_Proc.S7F5_r_proc(ref msg, trid);          // S7F5 S
                            break;

                        case (int)TMsgID.S7F17:      // S7F17 R
                            S7F17_Proc.S7F17_r_proc(ref msg, trid);          // S7F17 S
                            break;

                        case (int)TMsgID.S7F19:      // S7F19 R
                            S7F19_Proc.S7F19_r_proc(ref msg, trid);          // S7F19 S
                            break;

                        case (int)TMsgID.S7F23:      // S7F23 R
                            S7F23_Proc.S7F23_r_proc(ref msg, trid);          // S7F23 S
                            break;

                        case (int)TMsgID.S7F25:      // S7F25 R
                            S7F25_Proc.S7F25_r_proc(ref msg, trid);          // S7F25 S
                            break;

                        case (int)TMsgID.S7F27:      // S7F27 R
                            S7F27_Proc.S7F27_r_proc(ref msg, trid);          // S7F27 S
                            break;

                        case (int)TMsgID.S7F29:      // S7F29 R
                            S7F29_Proc.S7F29_r_proc(ref msg, trid);          // S7F29 S
                            break;

                        case (int)TMsgID.S10F1:      // S10F1 R
                            S10F1_Proc.S10F1_r_proc(ref msg, trid);
                            break;
                        case (int)TMsgID.S10F3:      // S10F3 R
                            S10F3_Proc.S10F3_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S10F5:      // S10F5 R
                            S10F5_Proc.S10F5_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S14F9:      // S14F9 R
                            S14F9_Proc.S14F9_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S14F11:
                            S14F11_Proc.S14F11_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S15F1:      // S15F1 R
                            S15F1_Proc.S15F1_r_proc(ref msg, trid);          // S15F1 S
                            break;

                        case (int)TMsgID.S15F3:      // S15F3 R
                            S15F3_Proc.S15F3_r_proc(ref msg, trid);          // S15F3 S
                            break;

                        case (int)TMsgID.S15F5:      // S15F5 R
                            S15F5_Proc.S15F5_r_proc(ref msg, trid);         // S15F5 S
                            break;

                        case (int)TMsgID.S15F7:      // S15F7 R
                            S15F7_Proc.S15F7_r_proc(ref msg, trid);         // S15F7 S
                            break;

                        case (int)TMsgID.S15F9:      // S15F9 R
                            S15F9_Proc.S15F9_r_proc(ref msg, trid);         // S15F9 S
                            break;

                        case (int)TMsgID.S15F13:      // S15F13 R
                            S15F13_Proc.S15F13_r_proc(ref msg, trid);         // S15F13 S
                            break;

                        case (int)TMsgID.S15F17:      // S15F17 R
                            S15F17_Proc.S15F17_r_proc(ref msg, trid);         // S15F17 S
                            break;

                        case (int)TMsgID.S16F5:    // S16F5 R
                            S16F5_Proc.S16F5_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F11:    // S16F11 R
                            S16F11_Proc.S16F11_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F15:    // S16F15 R
                            S16F15_Proc.S16F15_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F17:    // S16F17 R
                            S16F17_Proc.S16F17_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F19:    // S16F19 R
                            S16F19_Proc.S16F19_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F21:    // S16F21 R
                            S16F21_Proc.S16F21_r_proc(ref msg, trid);
                            break;

                        case (int)TMsgID.S16F27:    // S16F27 R
                            S16F27_Proc.S16F27_r_proc(ref msg, trid);
                            break;
                    }

                    // Messages whose id matches no case fall through here with no reply and no log
                    // entry.
                    break;
                }

                // Yields the CPU between passes and bounds how fast stop_req_flag is noticed.
                Thread.Sleep(5);	// release time
            }

            //------------------------------
            // free not processed buffer
            //------------------------------
            while ((mgrx = get_proc_queue()) != -1)
            {
                // Shutdown drain: any index still queued is freed without being processed,
                // releasing both the transaction id and the table slot.
                info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                // get_mgr_tab is used here without the null check made in the main loop, so a
                // freed slot left in the queue would throw at this point.
                HSMS.D_FreeTrid(info.trid);
                EngAPI.M_TMGR_S.free_tab(mgrx);
            }

            // Cleared so that a later start_proc_req_thread does not exit immediately.
            stop_req_flag = 0;      // 종료 요청 flag를 clear
            EngAPI.OutLog(" <thread>  MsgProcThread() end");
            // Must stay the last statement, because callers use 0 to mean the drain and logging
            // are finished.
            active_flag = 0; 		// thread가 종료되면 active flag를 0로 clear함
        }

    }
}
