/*
 * Moves received messages and their replies between the HSMS layer and the processing code, using
 * two locked queues of message-table indices, each served by its own polling thread. recv_req
 * stores an incoming message in a free M_TMGR_S slot, maps its transaction id to that slot and
 * queues the index. PollRecvReqThread logs the message and either passes it on through MsgPassReq
 * or hands it to MsgRecvProc. Later, send_rsp finds the slot by transaction id, attaches the reply
 * and a callback, and queues it. PollSendRspThread then sends the reply, reports the result to the
 * callback and frees the slot.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace CYVADOR
{
    public class MsgRecvReq
    {
        /// <summary>
        /// Initial capacity only, not a limit on queued messages.
        /// </summary>
        private const int MAX_RcvPriQueue = 1024;
        private const int SleepTime = 2;

        private static Thread thread_req;


        /// <summary>
        /// One lock guards both recv_req_queue and send_rsp_queue, so producers and both threads
        /// contend on it.
        /// </summary>
        private static object syncObject = new Object();

        private static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
        public static Queue<Int32> recv_req_queue = new Queue<Int32>(MAX_RcvPriQueue);
        public static Queue<MsgPassReq.TMSG_QUEUE_INFO> pass_req_queue = new Queue<MsgPassReq.TMSG_QUEUE_INFO>(MAX_RcvPriQueue);

        public static void put_req_queue(Int32 mgrx)
        {
            get_mutex();
            recv_req_queue.Enqueue(mgrx);
            rls_mutex();
        }

        /// <summary>
        /// Returns -1 on an empty queue. The lock is released on both return paths.
        /// </summary>
        public static Int32 get_req_queue()
        {
            Int32 rv;
            get_mutex();
            if (recv_req_queue.Count <= 0)
            {
                rls_mutex();
                return -1;
            }
            rv = recv_req_queue.Dequeue();
            rls_mutex();
            return rv;
        }

        public static Int32 any_recv_req_queue()
        {
            Int32 rv;
            get_mutex();
            rv = recv_req_queue.Count;
            rls_mutex();
            return rv;
        }

        /// <summary>
        /// Returns -1 when the table has no free slot; the message is then not stored or queued.
        /// Otherwise returns 0 once the index is queued.
        /// </summary>
        public static Int32 recv_req(ref CYVADOR.DSHMSG smsg, Int32 trid)
        {
            Int32 mgrx = CYVADOR.EngAPI.M_TMGR_S.get_free_tab_index();

            if (mgrx == -1)
            {
                return -1;
            }
            TMSG_MGR_INFO tmsg;
            tmsg = new TMSG_MGR_INFO();

            // The trid-to-slot mapping is registered here so send_rsp can later find this slot
            // from the transaction id alone.
            CYVADOR.EngAPI.M_TMGR_S.put_mgrx_by_trid(trid, mgrx);
            CYVADOR.HSMS_LIB.copy_DSHMSG(ref tmsg.smsg, smsg);
            tmsg.trid = trid;
            // Every entry is marked ATR_PASS_REQ, whether it is later passed on or processed
            // locally.
            tmsg.attr = COMM_CONST.ATR_PASS_REQ;
            CYVADOR.EngAPI.M_TMGR_S.put_mgr_tab(mgrx, tmsg);

            put_req_queue(mgrx);
            return 0;
        }

		
		
        /// <summary>
        /// Stop and active flags for the receive thread. They work like the pair in MsgRecvProc,
        /// and the thread resets them on exit.
        /// </summary>
        private static int stop_req_flag = 0;
        private static int active_flag = 0;
		
        public static void start_recv_req_thread()
        {
            thread_req = new System.Threading.Thread(new System.Threading.ThreadStart(PollRecvReqThread));
            thread_req.Start();
        }

        /// <summary>
        /// Only raises the flag and waits 10 ms. It does not wait for the thread, so callers poll
        /// get_active_flag to see it finish.
        /// </summary>
        public static void stop_recv_req_thread()
        {
            stop_req_flag = 1;
            Thread.Sleep(10);
        }
		
        public static int get_active_flag()
        {
            return active_flag;
        }
		
        private static void PollRecvReqThread()
        {
            active_flag = 1;
            EngAPI.OutLog(" <thread>  PollRecvThread() start");

            // Takes at most one index per pass and sleeps SleepTime (2 ms) between passes.
            while (stop_req_flag == 0)
            {
                TMSG_MGR_INFO tmsg_mgr;
                int mgrx;

                mgrx = get_req_queue();
                if (mgrx != -1)
                {
                    tmsg_mgr = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                    if (tmsg_mgr != null)
                    {
                        DSHMSG smsg = tmsg_mgr.smsg;
                        EngAPI.logClass.put_log("<< Received SECS MSG S" + smsg.stream.ToString() +
                                                           "F" + smsg.function.ToString() +
                                                           " W=" + smsg.wbit.ToString() +
                                                           " ei=0 trid=" + tmsg_mgr.trid.ToString());

                        // Messages listed in the pass table are forwarded instead of being handled
                        // by MsgRecvProc.
                        bool pass_flag = class_TPRI_PASS.check_pass_msgid(smsg.stream, smsg.function);
                        if (pass_flag == true)
                        {
                            MsgPassReq.pass_recv_msg(ref smsg, (uint)tmsg_mgr.trid);
                            // With the wait bit off, no reply will come back through send_rsp, so
                            // the transaction id and table slot are released at once. With it on,
                            // the slot stays registered for the reply.
                            if (smsg.wbit == CYVADOR.EngAPI.CWBIT_OFF)
                            {
                                CYVADOR.HSMS.D_FreeTrid(tmsg_mgr.trid);
                                int debugInfo = 0;
                                CYVADOR.HSMS.D_GetDebugInfo(1, ref debugInfo);
                                CYVADOR.EngAPI.M_TMGR_S.free_tab(mgrx);

                            } // wbit = 0
								

                        }
                        else
                        {
                            // The slot stays allocated, and MsgRecvProc takes over the index.
                            MsgRecvProc.put_proc_queue(mgrx);
                        }
                    }
                }
                Thread.Sleep(SleepTime);
            }
            stop_req_flag = 0;
            EngAPI.OutLog(" <thread>  PollRecvThread() end");
            active_flag = 0;
        }



        /// <summary>
        /// Indices of slots whose reply is ready to send. 256 is the initial capacity, not a limit.
        /// </summary>
        public static Queue<Int32> send_rsp_queue = new Queue<Int32>(256);

		
        public static void put_rsp_queue(Int32 mgrx)
        {
            get_mutex();
            send_rsp_queue.Enqueue(mgrx);
            rls_mutex();
        }

        public static Int32 get_rsp_queue()
        {
            Int32 i;
            get_mutex();
            if (send_rsp_queue.Count <= 0)
            {
                i = -1;
            }
            else
            {
                i = send_rsp_queue.Dequeue();
            }
            rls_mutex();
            return i;
        }

        public static Int32 any_send_rsp_queue()
        {
            Int32 rv;
            get_mutex();
            rv = send_rsp_queue.Count;
            rls_mutex();
            return rv;
        }

        /// <summary>
        /// If no slot matches the trid, the transaction id is freed, the callback runs at once with
        /// result -1, and -1 is returned. Otherwise the reply and callback are stored in the slot
        /// and marked sent before they actually go out, the index is queued for PollSendRspThread,
        /// and 0 is returned.
        /// </summary>
        public static Int32 send_rsp(ref DSHMSG smsg, Int32 trid, class_CALLBACK.callback_rsp_end callback)
        {
            int mgrx = CYVADOR.EngAPI.M_TMGR_S.get_mgrx_by_trid(trid);
            if (mgrx < 0)
            {
                CYVADOR.HSMS.D_FreeTrid(trid);
                callback(ref smsg, trid, -1);
                return -1;
            }

            TMSG_MGR_INFO tmsg = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
            tmsg.rmsg = smsg;
            tmsg.state = COMM_CONST.DA_STS_SENT;
            tmsg.callback_rsp_end = callback;
            put_rsp_queue(mgrx);
            return 0;
        }
		
        /// <summary>
        /// Separate stop and active flags for the send thread, independent of the receive thread's
        /// pair.
        /// </summary>
        private static int stop_flag = 0;
        private static int active_flag2 = 0;

        private static Thread thread;


		
		
        public static void start_send_rsp_thread()
        {
            thread = new System.Threading.Thread(new System.Threading.ThreadStart(PollSendRspThread));
            thread.Start();
        }

        /// <summary>
        /// Like stop_recv_req_thread, it does not wait for the thread. Poll get_active_flag2 for
        /// completion.
        /// </summary>
        public static void stop_send_rsp_thread()
        {
            stop_flag = 1;
            Thread.Sleep(10);
        }
		
        public static int get_active_flag2()
        {
            return active_flag2;
        }


        static void PollSendRspThread()
        {
            active_flag2 = 1;
            EngAPI.OutLog(" <thread>  PollSendRspThread() start");

            int mgrx;
            // Sends at most one reply per pass and sleeps 5 ms between passes.
            while (stop_flag == 0)
            {
                mgrx = get_rsp_queue();
                if (mgrx != -1)
                {
                    TMSG_MGR_INFO tmsg_mgr = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                    if (tmsg_mgr != null)
                    {
                        // errInfo from the send is both logged and passed to the stored callback.
                        // The callback runs before the slot is freed, so the reply is still in
                        // place when it reads it.
                        int errInfo = HSMS.D_SendResponse(ref tmsg_mgr.rmsg, tmsg_mgr.trid);
                        EngAPI.logClass.put_log(">> Sent     SECS MSG S" + tmsg_mgr.rmsg.stream.ToString() +
                                                           "F" + tmsg_mgr.rmsg.function.ToString() +
                                                           " W=" + tmsg_mgr.rmsg.wbit.ToString() +
                                                           " ei=" + errInfo.ToString() +
                                                           " trid=" + tmsg_mgr.trid.ToString());
                        tmsg_mgr.callback_rsp_end(ref tmsg_mgr.rmsg, tmsg_mgr.trid, errInfo);
                        EngAPI.M_TMGR_S.free_tab(mgrx);

                    }
                }
                Thread.Sleep(5);
            }

            // On stop, queued replies are not sent and their callbacks never run; only the
            // transaction id and the slot are released.
            while((mgrx = get_rsp_queue()) != -1)
            {
                TMSG_MGR_INFO tmsg_mgr = CYVADOR.EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                HSMS.D_FreeTrid(tmsg_mgr.trid);
                EngAPI.M_TMGR_S.free_tab(mgrx);

            }

            stop_flag = 0;
            EngAPI.OutLog(" <thread>  PollSendRspThread() end");
            active_flag2 = 0;
        }
    }
}
