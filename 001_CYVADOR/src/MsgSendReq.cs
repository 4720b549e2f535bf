/*
 * Queues outgoing SECS messages and completes them on two worker threads. send_req or
 * send_req_ctrl checks the connection state, and send_req_cmn copies the message into a free
 * EngAPI.M_TMGR_S slot and enqueues the slot index on send_req_queue. PollReqThread dequeues
 * indices and sends, spools or refuses each message, then posts the completion to recv_rsp_queue,
 * either through recv_rsp or directly. PollRspThread takes those indices and either runs the
 * caller's callback and frees the slot, or signals the ManualResetEvent that a blocking
 * send_req_cmn caller waits on, after which that caller frees the slot. Both queues share one
 * monitor, and both threads must be running for any send to complete.
 */
using System;
using System.Collections.Generic;
using System.Threading;

namespace CYVADOR
{
    public class MsgSendReq
    {
        const int SleepTime = 2;    // 2 mili-second sleep
        const int MAX_SendPriQueue = 1024;
        const int BLOCK_LENGTH = 244;

        /// <summary>
        /// Single lock guarding both send_req_queue and recv_rsp_queue; it is taken through
        /// get_mutex and released through rls_mutex.
        /// </summary>
        static object syncObject = new Object();
        static Thread thread;
        static Thread thread_rsp;

        // Send Req Thread
        public static Queue<int> send_req_queue = new Queue<int>(MAX_SendPriQueue);
        /// <summary>
        /// Set to 1 by stop_send_req_thread to end the PollReqThread loop; the thread resets it to
        /// 0 on exit, so the thread can be started again.
        /// </summary>
        static int stop_flag = 0;
        /// <summary>
        /// Is 1 while PollReqThread runs, until its queue has been drained. It is read through
        /// get_active_flag, because stop_send_req_thread does not wait for the thread to end.
        /// </summary>
        static int active_flag = 0;

        //thread for PollRspThread
        public static Queue<int> recv_rsp_queue = new Queue<int>(MAX_SendPriQueue);
        /// <summary>
        /// Plays the same role for PollRspThread that stop_flag plays for PollReqThread, and is
        /// likewise reset by the thread on exit.
        /// </summary>
        static int stop_rsp_flag = 0;
        static int active_flag2 = 0;

        //mutex for queue
        static void get_mutex()
        {
            // Blocks until the lock is free; every call must be paired with rls_mutex on the same
            // thread, or every other queue user blocks.
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }

        // send_req_queue for Send queue
        public static void put_req_queue(int mgrx)
        {
            get_mutex();
            send_req_queue.Enqueue(mgrx);
            rls_mutex();
        }

        /// <summary>
        /// Returns the oldest slot index, or -1 when the queue is empty; send_req_cmn never
        /// enqueues -1, so the value can't be confused with a queued index.
        /// </summary>
        public static int get_req_queue()
        {
            int mgrx;

            get_mutex();
            if (send_req_queue.Count <= 0)
            {
                mgrx = -1;
            }
            else
            {
                mgrx = send_req_queue.Dequeue();
            }
            rls_mutex();

            return mgrx;
        }

        /// <summary>
        /// Count read under the lock; it can be stale as soon as the lock is released.
        /// </summary>
        public static int any_send_req_queue()
        {
            int count;
            get_mutex();
            count = send_req_queue.Count;
            rls_mutex();

            return count;
        }

        //--------------------------
        public static int send_req(ref DSHMSG smsg, IntPtr u_rmsg, int attr,
            class_CALLBACK.callback_send_rsp callback, IntPtr upara)
        {
            // Refuses with -1 unless HSMS_state is 0 and GEM_comm_state is 5; only then is the
            // message handed to send_req_cmn, whose result is returned.
            int rtcd;

            /* check HSMS connection */
            rtcd = EngAPI.HSMS_state;
            if (rtcd != 0)
            {
                return -1;
            }

            /* check GEM connection */
            rtcd = EngAPI.GEM_comm_state;
            if (rtcd != 5)
            {
                return -1;
            }

            return send_req_cmn(ref smsg, u_rmsg, attr, callback, upara);
        }

        /// <summary>
        /// Same as send_req but without the GEM_comm_state check, so only HSMS_state 0 is required.
        /// </summary>
        public static int send_req_ctrl(ref DSHMSG smsg, IntPtr u_rmsg, int attr,
            class_CALLBACK.callback_send_rsp callback, IntPtr upara)
        {
            int rtcd;

            /* check HSMS connection */
            rtcd = EngAPI.HSMS_state;
            if (rtcd != 0)
            {
                return -1;
            }

            return send_req_cmn(ref smsg, u_rmsg, attr, callback, upara);
        }

        // --------------------------
        public static int send_req_cmn(ref DSHMSG smsg, IntPtr u_rmsg, int attr,
            class_CALLBACK.callback_send_rsp callback, IntPtr upara)
        {
            // Stays ECG_PRILAVEL_NORMAL when the call does not block, because the call then
            // returns right after queuing and the outcome reaches the callback instead.
            int rtcd = RETURN_CODE.ECG_PRILAVEL_NORMAL;
            int tab_index;
            TMSG_MGR_INFO pinfo;

            // Having no free slot gives -1 before anything is allocated or queued.
            tab_index = EngAPI.M_TMGR_S.get_free_tab_index();
            if (tab_index == -1)
            {
                return -1;
            }

            pinfo = new TMSG_MGR_INFO();

            // The message is copied into the slot, so the caller's smsg can be reused after this
            // returns; the copy is freed when the request completes.
            HSMS_LIB.copy_DSHMSG(ref pinfo.smsg, smsg);
            // The reply starts as S0F0; after the wait, a wait-bit message whose reply is still
            // S0F0 is taken as a timeout.
            pinfo.rmsg.stream = pinfo.rmsg.function = 0;
            pinfo.u_rmsg = u_rmsg;
            pinfo.attr = attr;
            pinfo.callback_rsp = callback;
            pinfo.upara = upara;

            // A null callback selects blocking mode, in which the caller waits on mr_event and
            // reads the result from the slot itself.
            if (callback == null)
            {
                pinfo.block_mode = MSG_HSMS_MODE.TAN_BLOCK_MODE;
                pinfo.mr_event = new ManualResetEvent(false);
            }

            // The slot must be filled before its index is queued, because PollReqThread looks the
            // slot up as soon as it dequeues the index.
            EngAPI.M_TMGR_S.put_mgr_tab(tab_index, pinfo);

            // The event is taken before queuing, since PollRspThread clears the field after it
            // signals.
            ManualResetEvent mr_event = pinfo.mr_event;

            //tasm queue event
            put_req_queue(tab_index);

            if (pinfo.block_mode == MSG_HSMS_MODE.TAN_BLOCK_MODE)
            {
                try
                {
                    // Waits at most 50000 ms (50 s). The return value is ignored; the outcome is
                    // judged only from the slot fields written by PollReqThread or recv_rsp.
                    mr_event.WaitOne(50000);
                }
                catch (ObjectDisposedException)
                {
                    // Already signalled and released by PollRspThread.
                }

                // A wait-bit message whose reply is still S0F0 got no reply in time, and the
                // result is EI_TR_TIMEOUT.
                if (smsg.wbit != 0 && pinfo.rmsg.stream == 0 &&
                    pinfo.rmsg.function == 0)
                {
                    rtcd = HSMS.EI_TR_TIMEOUT;
                }
                else
                {
                    // Otherwise the slot's end_status is returned, for example -11 when
                    // D_SendRequest failed, or 1 when the message was held back because
                    // communication was down.
                    rtcd = pinfo.end_status;
                    if (rtcd == 0)
                    {
                        // On success the reply is copied into the caller's unmanaged buffer
                        // u_rmsg, and the slot's own copy is then released.
                        HSMS_LIB.copy_DSHMSG_to_ptr(pinfo.u_rmsg, pinfo.rmsg);
                        HSMS_LIB.free_DSHMSG(ref pinfo.rmsg);
                    }
                }
                HSMS_LIB.free_DSHMSG(ref pinfo.smsg);

                // In blocking mode the caller frees the slot, not PollRspThread.
                EngAPI.M_TMGR_S.free_tab(tab_index);
            }
            return rtcd;
        }

        // ==============================================================================
        public static void start_send_req_thread()
        {
            // Each call creates and starts a new PollReqThread.
            thread = new Thread(new ThreadStart(PollReqThread));
            thread.Start();
        }

        public static void stop_send_req_thread()
        {
            // thread stop 
            stop_flag = 1;

            // Only sleeps 10 ms and does not join, so the loop may still be running; callers poll
            // get_active_flag to see it end.
            Thread.Sleep(10);
        }

        public static int get_active_flag()
        {
            return active_flag;
        }

        private static void PollReqThread()
        {
            active_flag = 1;

            EngAPI.OutLog(" <thread>  PollReqThread() start");

            // eid and evals live outside the loop, so the spool branch reuses the evals value read
            // for the last queued message that was processed.
            uint eid = 0;
            ushort evals = 0;
            int comm_state;

            int rtcd;
            bool send_set = false;

            int tid = 0;

            int tab_index = 0;
            int msg_state;
            int add_flag = 0;
            int hsms_state;
            int off_flag = 0;

            int S, F;
            DSHMSG smsg;
            TMSG_MGR_INFO pinfo;

            int side;

            while (stop_flag == 0)
            {
                // On the equipment side the thread serves the spool while spool_state is 4 and
                // send_req_queue otherwise; any other side takes the branch further down.
                side = EngAPI.get_control_side();

                if (side == class_const.SIDE_EQ)
                {
                    // While spool_state is 4, send_req_queue is not read, and queued requests wait
                    // until the spool runs empty.
                    if (class_EngStatus.get_spool_state() == 4)
                    {
                        // Spooled messages are sent only while communicating, or when the last
                        // evals seen was 0.
                        if (class_EngStatus.get_comm_state() == class_const.ST_COMMUNICATING || evals == 0)
                        {
                            send_set = class_Spool.get_spool_msg_queue(ref tab_index);
                            if (send_set == false)
                            {
                                // An empty spool ends spooling by setting spool_state to 0, so the
                                // next pass serves send_req_queue again.
                                class_EngStatus.set_spool_state(0);
                            }
                            else
                            {
                                pinfo = EngAPI.M_TMGR_S.get_mgr_tab(tab_index);
                                if (pinfo != null)
                                {
                                    smsg = pinfo.smsg;

                                    // A successful send maps the transaction id to the slot
                                    // through put_mgrx_by_trid; a failed send completes the slot
                                    // with end_status -11 and state 10.
                                    rtcd = HSMS.D_SendRequest(EngAPI.config.comm_device, ref pinfo.smsg, ref tid);
                                    if (rtcd == 0)
                                    {
                                        EngAPI.M_TMGR_S.put_mgrx_by_trid(tid, tab_index);
                                    }
                                    else
                                    {
                                        recv_rsp(ref pinfo.smsg, tab_index, -1, -11, 10);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // A result of -1 means nothing is queued, and the pass only sleeps.
                        tab_index = get_req_queue();

                        if (tab_index != -1)
                        {
                            pinfo = EngAPI.M_TMGR_S.get_mgr_tab(tab_index);
                            if (pinfo != null)
                            {
                                smsg = pinfo.smsg;

                                // evals is read from the EC reserved as ECX_RSV_SPOOL_ENABLE. A lookup
                                // failure leaves it at 0, which keeps add_flag at 0.
                                evals = 0;
                                if (class_Reserved_V.get_reserved_ECID(class_const.ECX_RSV_SPOOL_ENABLE, ref eid) != -1)
                                {
                                    rtcd = EngAPI.M_EC.get_value(eid, ref evals);
                                    if (rtcd < 0)
                                    {
                                        evals = 0;
                                    }
                                }

                                // add_flag is 1 only when communication is down and spooling is
                                // enabled (evals non-zero); it is published through
                                // set_sv_spool_state for every dequeued message.
                                if (class_EngStatus.get_comm_state() != class_const.ST_COMMUNICATING && evals != 0)
                                {
                                    //spool
                                    add_flag = 1;
                                }
                                else
                                {
                                    add_flag = 0;
                                }

                                class_EngStatus.set_sv_spool_state(add_flag);

                                S = smsg.stream;
                                F = smsg.function;
                                // S1F1 and S1F13 get msg_state 1 and skip the state check below,
                                // so they are sent even when not communicating.
                                msg_state = 0;
                                //S1 F13  S1 F1
                                if (S == 1)
                                {
                                    if (F == 13 || F == 1)
                                    {
                                        msg_state = 1;
                                    }
                                }

                                if (msg_state != 1)
                                {
                                    hsms_state = class_EngStatus.HSMS_comm_state;
                                    comm_state = class_EngStatus.get_comm_state();

                                    // Any other message is held back when the communication state
                                    // is not communicating or when HSMS_comm_state is non-zero.
                                    if (comm_state != class_const.ST_COMMUNICATING || hsms_state != 0)
                                    {
                                        class_Spool.init_spool_file(1, 1000, 10, 0);
                                        //spool on
                                        if (class_Spool.CheckSpoolMsg(smsg.stream, smsg.function) == 1 && evals != 0)
                                        {
                                            // Both outcomes of CheckSpoolMsg complete the slot the
                                            // same way, with end_status 1 and state 10. continue
                                            // skips both the send and the sleep at the end of the
                                            // loop, so each branch sleeps itself.
                                            recv_rsp(ref pinfo.smsg, tab_index, -1, 1, 10);
                                            //spool task
                                            Thread.Sleep(SleepTime);
                                            continue;
                                        }
                                        else
                                        {
                                            recv_rsp(ref pinfo.smsg, tab_index, -1, 1, 10);
                                            Thread.Sleep(SleepTime);
                                            continue;
                                        }
                                    }
                                }
                                // The send result and transaction id are logged whether the send
                                // succeeded or not.
                                rtcd = HSMS.D_SendRequest(EngAPI.config.comm_device, ref pinfo.smsg, ref tid);

                                EngAPI.logClass.put_log(">> Sent     SECS MSG " + "S" + pinfo.smsg.stream.ToString()
                                        + "F" + pinfo.smsg.function.ToString() + " W=" + pinfo.smsg.wbit.ToString()
                                        + " ei=" + rtcd.ToString() + " trid=" + tid.ToString());

                                if (rtcd == 0)
                                {
                                    // A message without the wait bit expects no reply, so it
                                    // completes at once with end_status 0; one with the wait bit
                                    // is mapped to its transaction id and stays pending.
                                    if (smsg.wbit == 0)
                                    {
                                        recv_rsp(ref pinfo.smsg, tab_index, -1, 0, 2);
                                    }
                                    else
                                    {
                                        EngAPI.M_TMGR_S.put_mgrx_by_trid(tid, tab_index);
                                    }
                                }
                                else
                                {
                                    recv_rsp(ref pinfo.smsg, tab_index, -1, -11, 10);
                                }//send
                            }
                        }
                    }
                }
                else
                {
                    // On the non-equipment side, off_flag starts at 1, which means send, for every
                    // dequeued index.
                    tab_index = get_req_queue();
                    off_flag = 1;

                    if (tab_index != -1)
                    {
                        hsms_state = class_EngStatus.HSMS_comm_state;
                        comm_state = class_EngStatus.get_comm_state();

                        pinfo = EngAPI.M_TMGR_S.get_mgr_tab(tab_index);
                        if (pinfo != null)
                        {
                            smsg = pinfo.smsg;

                            S = smsg.stream;
                            F = smsg.function;
                            msg_state = 0;
                            if (S == 1)
                            {
                                if (F == 13 || F == 1)
                                {
                                    msg_state = 1;
                                }
                            }

                            // A message is refused only when HSMS is connected (state 0), it is
                            // neither S1F1 nor S1F13, and the communication state is not
                            // communicating. For example, S6F11 sent under those conditions is
                            // completed with -11 and never sent.
                            if (hsms_state == 0 && msg_state == 0 && comm_state != class_const.ST_COMMUNICATING)
                            {
                                off_flag = 0;
                            }

                            if (off_flag == 1)
                            {
                                rtcd = HSMS.D_SendRequest(EngAPI.config.comm_device, ref pinfo.smsg, ref tid);

                                EngAPI.logClass.put_log(">> Sent     SECS MSG " + "S" + pinfo.smsg.stream.ToString()
                                        + "F" + pinfo.smsg.function.ToString() + " W=" + pinfo.smsg.wbit.ToString()
                                        + " ei=" + rtcd.ToString() + " trid=" + tid.ToString());

                                if (rtcd == 0)
                                {
                                    // Unlike recv_rsp, this path fills the slot directly and keeps
                                    // smsg. trid holds the real transaction id, end_status and
                                    // state are 0, and rmsg is an empty message.
                                    if (smsg.wbit == 0)
                                    {
                                        pinfo = EngAPI.M_TMGR_S.get_mgr_tab(tab_index);

                                        DSHMSG new_msg = new DSHMSG();
                                        pinfo.trid = tid;
                                        pinfo.end_status = 0;
                                        pinfo.state = 0;
                                        pinfo.rmsg = new_msg;
                                        put_rsp_queue(tab_index);
                                    }
                                    else
                                    {
                                        EngAPI.M_TMGR_S.put_mgrx_by_trid(tid, tab_index);
                                    }
                                }
                                else
                                {
                                    recv_rsp(ref pinfo.smsg, tab_index, -1, -11, 10);
                                }
                            }
                            else
                            {
                                // A refused message is completed with end_status -11 and state 10
                                // without being sent.
                                recv_rsp(ref pinfo.smsg, tab_index, -1, -11, 10);
                            }
                        }
                    }
                }

                // A 2 ms pause per pass bounds the polling rate, and each pass handles at most one
                // message.
                Thread.Sleep(SleepTime);
            }

            //free queue
            while ((tab_index = get_req_queue()) != -1)
            {
                // After a stop, slots still queued are freed without posting a response, so no
                // callback runs and no blocked caller is signalled for them.
                EngAPI.M_TMGR_S.free_tab(tab_index);
            }

            // thread stop end
            stop_flag = 0;
            EngAPI.OutLog(" <thread>  PollReqThread() end");
            active_flag = 0;
        }

        // ==============================================================================
        // queue for recv_rsp_queue
        public static void put_rsp_queue(int mgrx)
        {
            get_mutex();
            recv_rsp_queue.Enqueue(mgrx);
            rls_mutex();
        }

        public static int get_rsp_queue()
        {
            int mgrx;

            get_mutex();
            if (recv_rsp_queue.Count <= 0)
            {
                mgrx = -1;
            }
            else
            {
                mgrx = recv_rsp_queue.Dequeue();
            }
            rls_mutex();

            return mgrx;
        }

        public static int any_recv_rsp_queue()
        {
            int count;
            get_mutex();
            count = recv_rsp_queue.Count;
            rls_mutex();

            return count;
        }

        /// <summary>
        /// Completes slot mgrx by recording trid, end_status and mgr_state as given and queuing the
        /// slot for PollRspThread. It returns ECG_PRILAVEL_NORMAL on every path.
        /// </summary>
        public static int recv_rsp(ref DSHMSG smsg, int mgrx, int trid, int end_status, int mgr_state)
        {
            TMSG_MGR_INFO pinfo;
            DSHMSG new_msg;

            pinfo = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
            new_msg = new DSHMSG();

            // rmsg is a copy of the passed message only for wait-bit messages with a non-negative
            // status, and an empty message otherwise. PollReqThread passes the sent message itself
            // with status 1, so rmsg then repeats the sent stream and function, and send_req_cmn
            // returns end_status instead of a timeout.
            if (pinfo.smsg.wbit != 0 && end_status >= 0)
            {
                HSMS_LIB.copy_DSHMSG(ref new_msg, smsg);
            }

            pinfo.trid = trid;
            pinfo.end_status = end_status;
            pinfo.state = mgr_state;
            pinfo.rmsg = new_msg;

            // A message without the wait bit has no further use for its copy, so that copy is
            // freed before queuing.
            if (pinfo.smsg.wbit == 0)
            {
                HSMS_LIB.free_DSHMSG(ref pinfo.smsg);
            }
            // The slot is queued only after all its fields are written, so PollRspThread never
            // sees a half-filled slot.
            put_rsp_queue(mgrx);

            return RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }

        // ==============================================================================
        public static void start_recv_rsp_thread()
        {
            // Each call creates and starts a new PollRspThread.
            thread_rsp = new Thread(new ThreadStart(PollRspThread));
            thread_rsp.Start();
        }

        public static void stop_recv_rsp_thread()
        {
            // thread stop 
            stop_rsp_flag = 1;

            // Sleeps 10 ms without joining; get_active_flag2 shows when the loop has actually
            // ended.
            Thread.Sleep(10);
        }

        public static int get_active_flag2()
        {
            return active_flag2;
        }

        private static void PollRspThread()
        {
            int tab_index, block_mode;
            int end_status;
            TMSG_MGR_INFO pinfo;
            class_CALLBACK.callback_send_rsp callback_rsp;
            IntPtr upara;
            active_flag2 = 1;

            EngAPI.OutLog(" <thread>  PollRspThread() start");

            while (stop_rsp_flag == 0)
            {
                tab_index = get_rsp_queue();
                if (tab_index != -1)
                {
                    pinfo = EngAPI.M_TMGR_S.get_mgr_tab(tab_index);

                    // A null slot is skipped and its index dropped.
                    if (pinfo != null)
                    {
                        callback_rsp = pinfo.callback_rsp;
                        upara = pinfo.upara;
                        block_mode = pinfo.block_mode;

                        end_status = pinfo.end_status;

                        //log
                        if (pinfo.smsg.wbit != 0)
                        {
                            // The reply is logged only for wait-bit messages, because other
                            // messages have no reply.
                            EngAPI.logClass.put_log("<< Received SECS MSG " + "S" + pinfo.rmsg.stream.ToString()
                        + "F" + pinfo.rmsg.function.ToString() + " W=" + pinfo.rmsg.wbit.ToString()
                        + " ei=0 trid=" + pinfo.trid.ToString());
                        }

                        // In non-blocking mode the callback receives the reply, the status and the
                        // user parameter, and then both messages and the slot are freed here.
                        if (block_mode == MSG_HSMS_MODE.TAN_NON_BLOCK_MODE)
                        {
                            if (callback_rsp != null)
                            {
                                callback_rsp(ref pinfo.rmsg, end_status, upara);
                            }
                            HSMS_LIB.free_DSHMSG(ref pinfo.rmsg);
                            HSMS_LIB.free_DSHMSG(ref pinfo.smsg);
                            EngAPI.M_TMGR_S.free_tab(tab_index);
                        }
                        else
                        {
                            // In blocking mode, end_status is written to status_ptr and the event
                            // wakes the waiting send_req_cmn caller, which then reads and frees
                            // the slot. The event is disposed and cleared, which is why
                            // send_req_cmn copies its reference before queuing.
                            class_data_lib.set_int32_to_ptr(pinfo.status_ptr, end_status);
                            pinfo.mr_event.Set();
                            pinfo.mr_event.Dispose();
                            pinfo.mr_event = null;
                        }
                    }
                }

                Thread.Sleep(SleepTime);
            }

            // thread stop end
            stop_rsp_flag = 0;
            EngAPI.OutLog(" <thread>  PollRspThread() end");
            active_flag2 = 0;
        }
    }
}
