/*
 * Runs a worker thread that takes indices into the M_TMGR_S message table from a locked queue and
 * hands each received SECS message to its stream/function handler. Indices arrive through
 * put_proc_queue. MsgRecvReq sends here every message it does not pass on. For each index the
 * thread reads the table entry, builds a key from stream and function, and calls the matching
 * *_Proc handler with the message and its transaction id. Messages with no case go to
 * check_if_sxf0. Nothing is consumed until start_proc_req_thread runs, and after
 * stop_proc_req_thread the queued indices are released without being processed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace CYVADOR
{
    public class MsgRecvProc
    {
        /// <summary>
        /// Initial capacity of the queue only. Queue&lt;T&gt; grows past it, so this does not limit
        /// how many messages can be pending.
        /// </summary>
        private const int MAX_RcvPriQueue = 1024;
        private const int SleepTime = 2;
        /// <summary>
        /// Lock shared by get_mutex and rls_mutex. Every access to proc_req_queue goes through it,
        /// because producers and the worker run on different threads.
        /// </summary>
        private static object syncObject = new object();

        /// <summary>
        /// Handle of the running worker, kept so stop_proc_req_thread can join it.
        /// </summary>
        private static Thread thread_req;


        private static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
        /// <summary>
        /// Pending table indices in arrival order, handled first-in first-out by MsgProcThread.
        /// </summary>
        public static Queue<Int32> proc_req_queue = new Queue<Int32>(MAX_RcvPriQueue);

        public static void put_proc_queue(Int32 mgrx)
        {
            get_mutex();
            proc_req_queue.Enqueue(mgrx);
            rls_mutex();
        }

        /// <summary>
        /// Returns -1 when the queue is empty, and both loops in MsgProcThread treat -1 as "nothing
        /// left". The count check and the dequeue happen under one lock, so no other thread can
        /// empty the queue between them.
        /// </summary>
        public static Int32 get_proc_queue()
        {
            Int32 rv;
            get_mutex();
            if (proc_req_queue.Count <= 0)
            {
                rv = -1;
            }
            else
            {
                rv = proc_req_queue.Dequeue();
            }

            rls_mutex();
            return rv;
        }
		
        /// <summary>
        /// Returns the count at the moment of the call. It may be stale as soon as the lock is
        /// released.
        /// </summary>
        public static Int32 any_proc_req_queue()
        {
            Int32 rv;
            get_mutex();
            rv = proc_req_queue.Count;
            rls_mutex();
            return rv;
        }
		
		
        /// <summary>
        /// Set to 1 to ask the worker to leave its loop. The worker resets it to 0 on exit, so the
        /// thread can be started again.
        /// </summary>
        private static int stop_req_flag = 0;
        /// <summary>
        /// Stays 1 from the start of MsgProcThread until its very last step, so a caller can poll
        /// get_active_flag to learn when shutdown has finished.
        /// </summary>
        private static int active_flag = 0;
		
        public static void start_proc_req_thread()
        {
            thread_req = new System.Threading.Thread(new System.Threading.ThreadStart(MsgProcThread));
            thread_req.Start();
        }

        /// <summary>
        /// Join is skipped when this runs on the worker itself, since a thread cannot wait for its
        /// own end. In that case, or when no thread was ever started, it pauses 10 ms and returns
        /// while the flag takes effect.
        /// </summary>
        public static void stop_proc_req_thread()
        {
            stop_req_flag = 1;
            Thread t = thread_req;
            if (t != null && t != Thread.CurrentThread)
            {
                t.Join();
            }
            else
            {
                Thread.Sleep(10);
            }
        }
		
        public static int get_active_flag()
        {
            return active_flag;
        }
		
        private static void MsgProcThread()
        {
            active_flag = 1;
            EngAPI.OutLog(" <thread>  MsgProcThread() start");

            int mgrx;
            // Polls rather than blocks. Each pass takes at most one index, then sleeps SleepTime
            // (2 ms) whether or not there was work.
            while (stop_req_flag == 0)
            {
                mgrx = get_proc_queue();
                if (mgrx != -1)
                {
                    TMSG_MGR_INFO tmsg_mgr = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                    // A null entry means the slot holds no message, so the index is skipped
                    // without a reply.
                    if (tmsg_mgr != null)
                    {
                        DSHMSG smsg = tmsg_mgr.smsg;
                        int trid = tmsg_mgr.trid;

                        // Packs stream and function into one key that the cases below are matched
                        // against. For example, stream 6 and function 11 give 6*256+11 = 1547. The
                        // key stays distinct per pair only while the function is below 256.
                        int msgid = smsg.stream * 256 + smsg.function;
                        switch (msgid)
                        {
                            case (int)IDMSG.S1F1: S1F1_Proc.S1F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S1F3: S1F3_Proc.S1F3_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S1F11: S1F11_Proc.S1F11_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S1F13: S1F13_Proc.S1F13_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S1F15: S1F15_Proc.S1F15_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S1F17: S1F17_Proc.S1F17_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F13: S2F13_Proc.S2F13_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F15: S2F15_Proc.S2F15_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F17: S2F17_Proc.S2F17_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F23: S2F23_Proc.S2F23_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F29: S2F29_Proc.S2F29_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F31: S2F31_Proc.S2F31_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F33: S2F33_Proc.S2F33_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F35: S2F35_Proc.S2F35_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F37: S2F37_Proc.S2F37_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F39: S2F39_Proc.S2F39_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F41: S2F41_Proc.S2F41_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F43: S2F43_Proc.S2F43_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F45: S2F45_Proc.S2F45_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F47: S2F47_Proc.S2F47_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S2F49: S2F49_Proc.S2F49_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S3F17: S3F17_Proc.S3F17_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S3F23: S3F23_Proc.S3F23_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S3F25: S3F25_Proc.S3F25_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S3F27: S3F27_Proc.S3F27_r_proc(ref smsg, trid); break;
                            // S3F35, S6F21, S14F1 and S14F19 are accepted with no handler, and no
                            // reply is sent from here.
                            case (int)IDMSG.S3F35: break;
                            case (int)IDMSG.S5F1: S5F1_Proc.S5F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S5F3: S5F3_Proc.S5F3_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S5F5: S5F5_Proc.S5F5_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S5F7: S5F7_Proc.S5F7_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S6F1: S6F1_Proc.S6F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S6F11: S6F11_Proc.S6F11_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S6F15: S6F15_Proc.S6F15_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S6F19: S6F19_Proc.S6F19_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S6F21: break;
                            case (int)IDMSG.S6F23: S6F23_Proc.S6F23_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F1: S7F1_Proc.S7F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F3: S7F3_Proc.S7F3_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F5: S7F5_Proc.S7F5_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F17: S7F17_Proc.S7F17_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F19: S7F19_Proc.S7F19_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F23: S7F23_Proc.S7F23_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F25: S7F25_Proc.S7F25_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F27: S7F27_Proc.S7F27_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S7F29: S7F29_Proc.S7F29_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S10F1: S10F1_Proc.S10F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S10F3: S10F3_Proc.S10F3_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S10F5: S10F5_Proc.S10F5_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S14F1: break;
                            case (int)IDMSG.S14F9: S14F9_Proc.S14F9_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S14F11: S14F11_Proc.S14F11_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S14F19: break;

                            case (int)IDMSG.S15F1: S15F1_Proc.S15F1_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F3: S15F3_Proc.S15F3_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F5: S15F5_Proc.S15F5_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F7: S15F7_Proc.S15F7_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F9: S15F9_Proc.S15F9_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F13: S15F13_Proc.S15F13_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S15F17: S15F17_Proc.S15F17_r_proc(ref smsg, trid); break;

                            case (int)IDMSG.S16F5: S16F5_Proc.S16F5_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S16F11: S16F11_Proc.S16F11_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S16F15: S16F15_Proc.S16F15_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S16F17: S16F17_Proc.S16F17_r_proc(ref smsg, trid); break;

                            case (int)IDMSG.S16F19: S16F19_Proc.S16F19_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S16F21: S16F21_Proc.S16F21_r_proc(ref smsg, trid); break;
                            case (int)IDMSG.S16F27: S16F27_Proc.S16F27_r_proc(ref smsg, trid); break;

                            // Any message without a case falls to check_if_sxf0, which decides
                            // whether a default reply goes out.
                            default: check_if_sxf0(ref smsg, trid); break;
						}
                    }
                }
                Thread.Sleep(SleepTime);
            }

            // After a stop request, remaining indices are not dispatched. Each one's transaction
            // id is released in HSMS and its table slot freed, so those messages never get a
            // reply.
            while ((mgrx = get_proc_queue()) != -1)
            {

                TMSG_MGR_INFO tmsg_mgr = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                HSMS.D_FreeTrid(tmsg_mgr.trid);

                EngAPI.M_TMGR_S.free_tab(mgrx);
            }
            // The worker clears the stop flag itself, after it has seen the request. active_flag
            // drops to 0 last, only after the drain and the log line.
            stop_req_flag = 0;
            EngAPI.OutLog(" <thread>  MsgProcThread() end");
            active_flag = 0;
        }


        /// <summary>
        /// Returns 0 without sending when the message is on stream 9 or has its wait bit off.
        /// Otherwise it returns 1 after sending a reply on the same stream. The dispatcher ignores
        /// the return value.
        /// </summary>
        private static int check_if_sxf0(ref DSHMSG smsg, int trid)
        {
            int strmCode = smsg.stream;
            if (strmCode == 9 || smsg.wbit == EngAPI.CWBIT_OFF)   // s9, w = 0
            {
                return 0;
            }
			
            DSHMSG rsmsg = new DSHMSG();
			
            // The reply carries the received stream, with zero for the other values set here.
            HSMS_LIB.setup_DSHMSG(ref rsmsg, (Int16)strmCode, (Int16)0, (byte)0x00, 0);

            // Sent under the received transaction id, so the reply is tied to the original
            // request.
            CYVADOR.EngAPI.SendResponse(ref rsmsg, (uint)trid);
            return 1;
        }
	}
}
