/*
 * Moves outgoing HSMS requests through two worker threads, using indexes into the message-manager
 * table EngAPI.M_TMGR_S as tickets. send_req fills a table slot and enqueues its index on
 * send_req_queue. PollReqThread takes one index at a time and, depending on control side,
 * communication state and spool state, either sends it with HSMS.D_SendRequest and records the
 * transaction id against the slot, or completes it at once through recv_rsp. recv_rsp stores the
 * end status and reply in the slot and enqueues the index on recv_rsp_queue, where PollRspThread
 * either runs the caller's callback and frees the slot or wakes a caller blocked in send_req. The
 * slot's TMSG_MGR_INFO object is the lock shared by send_req's timeout path and PollRspThread, and
 * requests only complete once both threads have been started.
 */
namespace CYVADOR
{
    using System;

    using PRILAVEL_COM_LIB_HSMS;
    
    public class MsgSendReq
    {
        /// <summary>
        /// Slot indexes waiting to be sent. Synchronized makes single Enqueue and Dequeue calls
        /// thread-safe, and 128 is only the starting capacity; the queue grows past it.
        /// </summary>
        public static System.Collections.Queue send_req_queue = System.Collections.Queue.Synchronized(new System.Collections.Queue(128));
        /// <summary>
        /// Stop request for PollReqThread: set to 1 by stop_send_req_thread and put back to 0 by
        /// the thread itself when it exits, so the thread can be started again.
        /// </summary>
        private static int stop_flag = 0;
        /// <summary>
        /// 1 from the moment PollReqThread starts until its last step, so a caller of
        /// stop_send_req_thread can poll get_active_flag to learn when it has really ended.
        /// </summary>
        private static int active_flag = 0;
        private const int BLOCK_LENGTH = 244;

        public static void put_req_queue(int mgrx)
        {
            send_req_queue.Enqueue(mgrx);
        }

        /// <summary>
        /// Locks SyncRoot so the Count check and the Dequeue happen as one step; otherwise another
        /// consumer could empty the queue between them and Dequeue would throw. Returns -1 for an
        /// empty queue, the same value get_free_tab_index uses for no slot, so it is never a real
        /// index.
        /// </summary>
        public static int get_req_queue()
        {
            lock (send_req_queue.SyncRoot)
            {
                if (send_req_queue.Count <= 0) return -1;
                return (int)send_req_queue.Dequeue();
            }
        }

        /// <summary>
        /// Only a snapshot: the count can change as soon as it is returned.
        /// </summary>
        public static int any_send_req_queue()
        {
            return send_req_queue.Count;
        }

        /// <summary>
        /// Returns -1 when no table slot is free. With a callback it returns 0 right after queuing,
        /// and the callback later runs on PollRspThread with the reply and end status. Without one
        /// it blocks for up to 50 seconds and returns the end status, copying the reply to u_rmsg
        /// only when that status is 0, or returns -11 when no reply arrived.
        /// </summary>
        public static int send_req(
               ref DSHMSG smsg, IntPtr u_rmsg, int attr,
               class_CALLBACK.callback_send_rsp callback, IntPtr upara)
        {
            int ret = 0;
            int mgrx = EngAPI.M_TMGR_S.get_free_tab_index();
            if (mgrx == -1) return -1;
            TMSG_MGR_INFO info = new TMSG_MGR_INFO();
            HSMS_LIB.copy_DSHMSG(ref info.smsg, smsg);
            // An S0F0 reply header is the marker for no reply; it stays so unless recv_rsp stores
            // a copy of a real message.
            info.rmsg.stream = info.rmsg.function = 0;
            info.u_rmsg = u_rmsg;
            info.attr = attr;
            info.callback_rsp = callback;
            info.upara = upara;
            // A null callback selects blocking mode. The event is created before the slot is
            // published, so PollRspThread never finds a blocking slot without one.
            if (callback == null)
            {
                info.block_mode = 1;
                info.mr_event = new System.Threading.ManualResetEvent(false);
            }
            // The slot is stored before its index is queued, so PollReqThread never dequeues an
            // index whose table entry is missing.
            EngAPI.M_TMGR_S.put_mgr_tab(mgrx, info);
            put_req_queue(mgrx);
            if (info.block_mode == 1)
            {
                bool ok = info.mr_event.WaitOne(50000);
                lock (info)
                {
                    // Re-checking the event inside the lock catches a reply that PollRspThread
                    // signalled between the timeout and taking the lock; that reply is then used
                    // rather than dropped.
                    if (!ok && !info.mr_event.WaitOne(0))
                    {
                        // No reply in time: the slot is handed to PollRspThread, which frees it
                        // when the reply or failure arrives.
                        info.block_mode = 0;
                        info.mr_event.Dispose();
                        return -11;
                    }
                }
                // From here the caller owns the slot: PollRspThread only signalled it, so the
                // request message, the reply and the slot are freed on this side.
                info.mr_event.Dispose();
                HSMS_LIB.free_DSHMSG(ref info.smsg);
                // Example: a send failure stores end status -11 with an empty reply, giving S0F0
                // and -11 here. A spooled request stores status 1 with a copy of the request, so
                // ret becomes 1 and nothing is copied to u_rmsg.
                if ((info.rmsg.stream == 0) && (info.rmsg.function == 0))
                {
                    ret = -11;
                }
                else
                {
                    ret = info.end_status;
                    if (ret == 0)
                    {
                        HSMS_LIB.copy_DSHMSG_to_ptr(info.u_rmsg, info.rmsg);
                        HSMS_LIB.free_DSHMSG(ref info.rmsg);
                    }
                }
                EngAPI.M_TMGR_S.free_tab(mgrx);
            }
            // In callback mode nothing has been sent yet, so 0 only means the request was queued.
            return ret;
        }

        private static System.Threading.Thread thread;

        public static void start_send_req_thread()
        {
            thread = new System.Threading.Thread(PollReqThread);
            thread.Start();
        }

        /// <summary>
        /// Doesn't wait for the thread to end: the 10 ms sleep covers roughly one 5 ms polling
        /// pass, and get_active_flag tells whether it has stopped.
        /// </summary>
        public static void stop_send_req_thread()
        {
            stop_flag = 1;
            System.Threading.Thread.Sleep(10);
        }

        public static int get_active_flag()
        {
            return active_flag;
        }

        /// <summary>
        /// Each pass handles at most one request and then sleeps 5 ms. On the equipment side it
        /// drains the spool queue while a spool export runs, and otherwise checks communication and
        /// spooling state for each new request. On the other side it applies a simpler
        /// communication check and never spools.
        /// </summary>
        private static void PollReqThread()
        {
            active_flag = 1;
            EngAPI.OutLog(" <thread>  PollReqThread() start");
            UInt32 svid = 0;
            UInt16 val = 0;
            int flg, trid = 0;
            bool ok = false;
            int spool_index = 0;
            int mgrx = 0;
            int stream, func;
            DSHMSG smsg;
            TMSG_MGR_INFO info;
            int side = 0;
            int hsms_state = 0;
            int comm_state = 0;
            // The inner while(true) runs once; its breaks jump to the sleep and skip the rest of
            // the pass.
            while (stop_flag == 0)
            {
                side = EngAPI.get_control_side();
                while (true)
                {
                    if (side == class_const.SIDE_EQ)
                    {
                        if (class_EngStatus.get_spool_state() == (int)SPOOL_EXPORT.SPOOL_EXPORT_PROC)
                        {
                            // val still holds the spooling-control value read for the last normal
                            // request (0 before any), so export pauses while communication is down
                            // only if spooling was enabled then.
                            if ((class_EngStatus.get_comm_state() != class_const.ST_COMMUNICATING) && (val != 0))
                            {
                                break;
                            }
                            // An empty spool queue ends the export and moves the spool state to
                            // SPOOL_AFTER_HOST_CONTROL; from the next pass, requests come from
                            // send_req_queue again.
                            ok = class_Spool.get_spool_msg_queue(ref mgrx);
                            if (!ok)
                            {
                                class_EngStatus.set_spool_state((int)SPOOL_EXPORT.SPOOL_AFTER_HOST_CONTROL);
                                break;
                            }
                            info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                            if (info == null)
                            {
                                break;
                            }
                            smsg = info.smsg;
                            flg = HSMS.D_SendRequest(EngAPI.config.comm_device, ref info.smsg, ref trid);
                            if (flg == 0)
                            {
                                // Records the slot under its transaction id so it can be found by
                                // that id later.
                                EngAPI.M_TMGR_S.put_mgrx_by_trid(trid, mgrx);
                            }
                            else
                            {
                                // A send failure completes the slot with end status -11 and no
                                // reply copy, at stage HSMS_SEND_REQ.
                                recv_rsp(ref info.smsg, mgrx, -1, -11, (int)MGR_STAGE.HSMS_SEND_REQ);
                            }
                        }
                        else
                        {
                            mgrx = get_req_queue();
                            if (mgrx != -1)
                            {
                                info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                                if (info == null)
                                {
                                    break;
                                }
                                smsg = info.smsg;
                                val = 0;
                                // An undefined SPOOLING_CONTROL constant or a failed read leaves
                                // val at 0, which turns spooling off for this request.
                                if (class_Reserved_V.get_reserved_ECID((int)ECID_RESERVED.SPOOLING_CONTROL, ref svid) != -1)
                                {
                                    flg = EngAPI.M_EC.get_value(svid, ref val);
                                    if (flg < 0)
                                    {
                                        val = 0;
                                    }
                                }
                                // The spool status variable is 1 only when communication is down
                                // and spooling is enabled; e.g. not communicating with val 1 gives
                                // 1, while communicating with val 1 gives 0.
                                if ((class_EngStatus.get_comm_state() != class_const.ST_COMMUNICATING) && (val != 0))
                                {
                                    flg = 1;
                                }
                                else
                                {
                                    flg = 0;
                                }
                                class_EngStatus.set_sv_spool_state(flg);
                                stream = smsg.stream;
                                func = smsg.function;
                                spool_index = 0;
                                // S1F1 and S1F13 skip the communication check below and always go
                                // to D_SendRequest, since they are the messages that probe and
                                // establish communication.
                                if (stream == 1)
                                {
                                    if ((func == 13) || (func == 1)) spool_index = 1;
                                }
                                if (spool_index != 1)
                                {
                                    hsms_state = class_EngStatus.get_HSMS_comm_state();
                                    comm_state = class_EngStatus.get_comm_state();
                                    // Any other message is held back when communication is down or
                                    // the HSMS state is nonzero. It is copied into a fresh slot on
                                    // the spool queue only if CheckSpoolMsg returns 1 and spooling
                                    // is enabled; with no free slot the copy is skipped. Either
                                    // way the original request completes with end status 1 and a
                                    // copy of itself as the reply, and is not sent.
                                    if ((comm_state != class_const.ST_COMMUNICATING) || (hsms_state != 0))
                                    {
                                        class_Spool.init_spool_file(1, 1000, 10, 0);
                                        if ((class_Spool.CheckSpoolMsg(smsg.stream, smsg.function) == 1) && (val != 0))
                                        {
                                            int spool_mgrx = EngAPI.M_TMGR_S.get_free_tab_index();
                                            if (spool_mgrx != -1)
                                            {
                                                TMSG_MGR_INFO spool_info = new TMSG_MGR_INFO();
                                                HSMS_LIB.copy_DSHMSG(ref spool_info.smsg, smsg);
                                                EngAPI.M_TMGR_S.put_mgr_tab(spool_mgrx, spool_info);
                                                class_Spool.put_spool_msg_queue(spool_mgrx);
                                            }
                                            recv_rsp(ref info.smsg, mgrx, -1, 1, (int)MGR_STAGE.HSMS_SEND_REQ);
                                        }
                                        else
                                        {
                                            recv_rsp(ref info.smsg, mgrx, -1, 1, (int)MGR_STAGE.HSMS_SEND_REQ);
                                        }
                                        // Skips the D_SendRequest below.
                                        break;
                                    }
                                }
                                flg = HSMS.D_SendRequest(EngAPI.config.comm_device, ref info.smsg, ref trid);
                                if (flg == 0)
                                {
                                    EngAPI.M_TMGR_S.put_mgrx_by_trid(trid,  mgrx);
                                }
                                else
                                {
                                    recv_rsp(ref info.smsg, mgrx, -1, -11, (int)MGR_STAGE.HSMS_SEND_REQ);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Host side, with no spooling. A request is refused with -11 only when the
                        // HSMS state is 0, the message is not S1F1 or S1F13, and the communication
                        // state is not communicating; in every other case it is sent. Example:
                        // S2F41 with HSMS state 0 while not communicating is refused, but S1F13 in
                        // the same state is sent.
                        mgrx = get_req_queue();
                        var spool_flg = 1;
                        if (mgrx != -1)
                        {
                            hsms_state = class_EngStatus.get_HSMS_comm_state();
                            comm_state = class_EngStatus.get_comm_state();
                            info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                            if (info == null)
                            {
                                break;
                            }
                            smsg = info.smsg;
                            stream = smsg.stream;
                            func = smsg.function;
                            spool_index = 0;
                            if (stream == 1)
                            {
                                if ((func == 13) || (func == 1)) spool_index = 1;
                            }
                            if (hsms_state == 0)
                            {
                                if (spool_index == 0)
                                {
                                    if (comm_state != class_const.ST_COMMUNICATING)
                                    {
                                        spool_flg = 0;
                                    }
                                }
                            }
                            if (spool_flg == 1)
                            {
                                flg = HSMS.D_SendRequest(EngAPI.config.comm_device, ref info.smsg, ref trid);
                                if (flg == 0)
                                {
                                    EngAPI.M_TMGR_S.put_mgrx_by_trid(trid, mgrx);
                                }
                                else
                                {
                                    recv_rsp(ref info.smsg, mgrx, -1, -11, (int)MGR_STAGE.HSMS_SEND_REQ);
                                }
                            }
                            else
                            {
                                recv_rsp(ref info.smsg, mgrx, -1, -11, (int)MGR_STAGE.HSMS_SEND_REQ);
                            }
                        }
                    }
                    break;
                }
                System.Threading.Thread.Sleep(5);
            }
            // After the stop, queued requests are freed without being sent or answered; a caller
            // blocked on one of them gets -11 when its 50 second wait ends.
            while (true)
            {
                mgrx = get_req_queue();
                if (mgrx == -1) break;
                EngAPI.M_TMGR_S.free_tab(mgrx);
            }
            stop_flag = 0;
            EngAPI.OutLog(" <thread>  PollReqThread() end");
            active_flag = 0;
        }

        /// <summary>
        /// Slot indexes whose result is ready, consumed by PollRspThread, with the same locking
        /// rules as send_req_queue.
        /// </summary>
        public static System.Collections.Queue recv_rsp_queue = System.Collections.Queue.Synchronized(new System.Collections.Queue(128));
        /// <summary>
        /// Stop request and running flag for PollRspThread, handled the same way as stop_flag and
        /// active_flag.
        /// </summary>
        private static int stop_rsp_flag = 0;
        private static int active_flag2 = 0;

        public static void put_rsp_queue(int mgrx)
        {
            recv_rsp_queue.Enqueue(mgrx);
        }

        /// <summary>
        /// Same atomic check-and-dequeue as get_req_queue; returns -1 when empty.
        /// </summary>
        public static int get_rsp_queue()
        {
            lock (recv_rsp_queue.SyncRoot)
            {
                if (recv_rsp_queue.Count <= 0) return -1;
                return (int)recv_rsp_queue.Dequeue();
            }
        }

        public static int any_recv_rsp_queue()
        {
            return recv_rsp_queue.Count;
        }

        /// <summary>
        /// Completes slot mgx, which must already be in the table. The end status and stage are
        /// stored, the message is copied in as the reply only when end_status is 0 or more, and the
        /// index is queued for PollRspThread. A negative status leaves an empty reply, which a
        /// blocking send_req reads as -11.
        /// </summary>
        public static int recv_rsp(ref DSHMSG smsg, int mgx, int trid, int end_status, int mgr_state)
        {
            TMSG_MGR_INFO info = EngAPI.M_TMGR_S.get_mgr_tab(mgx);
            DSHMSG temp_msg = new DSHMSG();
            if (end_status >= 0)
            {
                HSMS_LIB.copy_DSHMSG(ref temp_msg, smsg);
            }
            info.end_status = end_status;
            info.state = mgr_state;
            info.rmsg = temp_msg;
            put_rsp_queue(mgx);
            return 0;
        }

        private static System.Threading.Thread thread_rsp;

        public static void start_recv_rsp_thread()
        {
            thread_rsp = new System.Threading.Thread(PollRspThread);
            thread_rsp.Start();
        }

        public static void stop_recv_rsp_thread()
        {
            stop_rsp_flag = 1;
            System.Threading.Thread.Sleep(10);
        }

        public static int get_active_flag2()
        {
            return active_flag2;
        }

        /// <summary>
        /// Each pass takes at most one completed slot and then sleeps 5 ms.
        /// </summary>
        private static void PollRspThread()
        {
            active_flag2 = 1;
            EngAPI.OutLog(" <thread>  PollRspThread() start");
            while (stop_rsp_flag == 0)
            {
                while (true)
                {
                    int mgrx = get_rsp_queue();
                    if (mgrx != -1)
                    {
                        TMSG_MGR_INFO info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                        if (info == null)
                        {
                            break;
                        }
                        // Same lock as send_req's timeout check, so a slot is either handed back
                        // to a waiting caller or, after that caller gave up, cleaned up here,
                        // never both.
                        lock (info)
                        {
                            // Non-blocking slots end here, whether they had a callback from the
                            // start or were given up by a timed-out caller. The callback runs on
                            // this thread with the reply, then both messages and the slot are
                            // freed.
                            if (info.block_mode == 0)
                            {
                                if (info.callback_rsp != null)
                                {
                                    info.callback_rsp(ref info.rmsg, info.end_status, info.upara);
                                }
                                HSMS_LIB.free_DSHMSG(ref info.rmsg);
                                HSMS_LIB.free_DSHMSG(ref info.smsg);
                                EngAPI.M_TMGR_S.free_tab(mgrx);
                            }
                            else
                            {
                                // Blocking slots are only signalled; the waiting send_req reads
                                // the result and frees everything.
                                info.mr_event.Reset();
                                class_data_lib.set_int32_to_ptr(info.status_ptr, info.end_status);
                                info.mr_event.Set();
                            }
                        }
                    }
                    break;
                }
                System.Threading.Thread.Sleep(5);
            }
            stop_rsp_flag = 0;
            EngAPI.OutLog(" <thread>  PollRspThread() end");
            active_flag2 = 0;
        }
    }
}
