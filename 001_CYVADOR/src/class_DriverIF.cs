/*
 * Runs the HSMS driver link for the engine. start_driver brings up the driver, port and device
 * from the config and launches a background poll thread. stop_driver stops that thread and then
 * tears the three down in reverse order. The thread polls the device and hands each event code it
 * does not treat as idle to AnalizePollResult, which sorts received messages into replies, host
 * primaries and unwanted ones. Replies and send errors are matched to a waiting sender through
 * resolve_mgr_by_trid, and host primaries go to MsgRecvReq unless the communication state calls
 * for an SxF0 answer. Static fields carry the stop handshake and activity state between the caller
 * and the thread.
 */
using System;
using System.Threading;

namespace CYVADOR {
public class class_DriverIF
{
    /// <summary>
    /// Event handle that the poll thread creates as manual-reset and initially unsignaled, and
    /// closes when it exits; it stays IntPtr.Zero until the thread first runs.
    /// </summary>
    public static IntPtr evt_poll = IntPtr.Zero;

    /// <summary>
    /// Stop handshake with the poll thread: 0 means keep polling, 1 is set by stop_poll to ask the
    /// thread to leave its loop, and 2 is written by the thread once the loop has ended.
    /// </summary>
    private static int stop_flag = 0;
    /// <summary>
    /// Set to 1 while poll_msg_thread runs its body and to 0 when the body ends; read through
    /// get_active_flag.
    /// </summary>
    private static int active_flag = 0;
    /// <summary>
    /// Latest poll thread, replaced on each start_msg_poll.
    /// </summary>
    private static Thread thread;
    //--------------------------------------------------------

    public static int start_driver(ref string err_str)
    {
        // Starts the link in a fixed order: the comm definition file must exist, then the driver,
        // port and device are started, and the poll thread is launched only after all three
        // succeed. A failed step stops what was already started and returns -1 with err_str set;
        // success returns 0 and leaves err_str untouched.
        if (!System.IO.File.Exists(EngAPI.config.comm_def))
        {
            err_str = "!!! " + EngAPI.config.comm_def + " not found";
            return -1;
        }

        HSMS.D_CyvaDor3();

        // A negative return from any of the three start calls counts as failure.
        int ret = HSMS.D_StartDriver(EngAPI.config.comm_def);
        if (ret < 0)
        {
            err_str = "dshdr2 : driver start error";
            return -1;
        }
        ret = HSMS.D_StartPort(EngAPI.config.comm_port);
        if (ret < 0)
        {
            HSMS.D_StopDriver();
            err_str = "dshdr2 : port start errot";
            return -1;
        }
        ret = HSMS.D_StartDevice(EngAPI.config.comm_device);
        if (ret < 0)
        {
            HSMS.D_StopDriver();
            HSMS.D_StopPort(EngAPI.config.comm_port);
            err_str = "dshdr2 : device start errot";
            return -1;
        }

        // Polling starts only after the device is up, so the thread's first D_PollDevice finds the
        // device started.
        start_msg_poll();

        return 0;
    }

    /// <summary>
    /// Stops the poll thread first and waits for it, so no poll or receive call runs while the
    /// device, port and driver are shut down in that order.
    /// </summary>
    public static void stop_driver()
    {
        stop_poll();
        HSMS.D_StopDevice(EngAPI.config.comm_device);
        HSMS.D_StopPort(EngAPI.config.comm_port);
        HSMS.D_StopDriver();
    }

    /// <summary>
    /// stop_flag is cleared before Start so that the new thread's loop does not see a leftover
    /// value and exit at once.
    /// </summary>
    public static void start_msg_poll()
    {
        thread = new Thread(poll_msg_thread);
        stop_flag = 0;
        thread.Start();
    }

    /// <summary>
    /// Signals the thread with 1 and sleeps in 5 ms steps until the thread writes 2, so on return
    /// the poll loop has ended. The flag is then reset to 0 for the next start_msg_poll.
    /// </summary>
    public static void stop_poll()
    {
        stop_flag = 1;
        do
        {
            Thread.Sleep(5);
        } while (stop_flag != 2);
        stop_flag = 0;
    }

    public static int get_active_flag()
    {
        return active_flag;
    }

    /// <summary>
    /// Thread body that loops while stop_flag is 0, polling the configured device for the next
    /// event and its transaction id. The return value is either a status code, which only leads to
    /// a 3 ms sleep, or an event code that is passed to AnalizePollResult with the message filled
    /// in.
    /// </summary>
    private static void poll_msg_thread()
    {
        DSHMSG smsg;
        int trid = 0;
        int len;

        active_flag = 1;

        EngAPI.OutLog(" <thread>  Driver I/F poll_msg_thread() start");

        evt_poll = WinAPI.CreateEvent(0, /*for manual reset*/true, /*initial state*/false, IntPtr.Zero);

        int device = EngAPI.config.comm_device;

        smsg = new DSHMSG();
        len = System.Runtime.InteropServices.Marshal.SizeOf(smsg);


        while (stop_flag == 0)
        {
            // trid is reset on each pass, so a poll that does not set it leaves 0 rather than the
            // previous transaction's id.
            trid = 0;

            len = HSMS.D_PollDevice(device, ref smsg, ref trid);
            // Negative results other than EI_POLL_FALSE are logged, and the switch below still
            // decides what happens to them.
            if (len < 0 && len != HSMS.EI_POLL_FALSE)
            {
                EngAPI.OutLog("###### <thread>  Driver I/F poll_msg_thread() ei=" + len.ToString());
            }

            // These codes are treated as idle, and the thread only pauses 3 ms to avoid a busy
            // loop. Every other value, including other negative codes, goes to AnalizePollResult.
            switch (len)
            {
                case HSMS.EI_NORMAL:
                case HSMS.EI_ERROR:
                case HSMS.EI_DVR_NOT_OPENED:
                case HSMS.EI_DVR_ALREADY_OPENED:
                case HSMS.EI_POLL_FALSE:
                    Thread.Sleep(3);
                    break;
                default:
                    AnalizePollResult(len, device, ref smsg, trid);
                    break;
            }
        }
        // Acknowledges stop_poll, which is sleeping until it sees 2.
        stop_flag = 2;

        WinAPI.CloseHandle(evt_poll);

        EngAPI.OutLog(" <thread>  Driver I/F poll_msg_thread() end");

        active_flag = 0;
    }

    /// <summary>
    /// Handles one poll event eix for transaction trid. For EI_POLL_TRUE and EI_SEND_OK, the
    /// message header picks the path: an even function without the W bit is a reply, an odd
    /// function outside stream 9 is a primary from the host, and anything else is discarded.
    /// Completion, timeout, failure and abort codes go to the sending manager through
    /// resolve_mgr_by_trid, and unknown codes are reported to it as EI_SEND_FAIL.
    /// </summary>
    public static void AnalizePollResult(int eix, int device, ref DSHMSG smsgx, int trid)
    {
        int ret;
        int strm;
        int func;
        int stmfunc;
        int wbit;
        int length;
        int rec_ret;
        int rec_status = 0;
        int comm_state;

        DSHMSG smsg;
        smsg = new DSHMSG();
        smsg = smsgx;

        strm = smsg.stream;
        func = smsg.function;
        // Packs stream and function into one key, e.g. S6F6 gives 6*256+6 = 0x0606, matching the
        // message-code case labels below.
        stmfunc = strm * 256 + func;
        wbit = smsg.wbit;


        // Empty message handed to resolve_mgr_by_trid for error events, where there is no reply
        // body.
        DSHMSG temp_smsg = new DSHMSG();
        switch (eix)
        {
            // Passes mgr_state 2 and end status 0, the same values used for a good reply below. No
            // buffer is allocated in this branch, so only the trid is released.
            case HSMS.EI_SEND_W2_OK:
                resolve_mgr_by_trid(trid, 2, 0, ref smsg);
                HSMS.D_FreeTrid(trid);  // mgr だけで良い
                break;
            case HSMS.EI_POLL_TRUE:
            case HSMS.EI_SEND_OK:
                length = smsg.length;

                // Example: S6F12 has function 12, which is even, and with wbit 0 it is handled as
                // a reply. S6F11 has the odd function 11 and takes the host-message branch unless
                // its stream is 9.
                if ((func & 1) == 0 && wbit == 0)
                {
                    /**
                     * receive from Reply
                     */
                    if (length > 0)
                    {
                        // The buffer for D_Receive to fill is sized length + 10; a zero length
                        // leaves the buffer as IntPtr.Zero.
                        smsg.buffer = PRILAVEL_Malloc.AllocMem(length + 10,
                            DebugDef.D_MALLOC_DSHMSG + 1);
                    }
                    else
                    {
                        smsg.buffer = IntPtr.Zero;
                    }
                    ret = HSMS.D_Receive(trid, ref smsg);
                    if (ret == 0)
                    {
                        if (smsg.function == 0)
                        {
                            // A reply with function 0 is an SxF0, so the waiting manager gets
                            // EI_SEND_FAIL instead of 0.
                            rec_ret = HSMS.EI_SEND_FAIL;
                        }
                        else
                        {
                            rec_ret = 0;
                        }
                        rec_status = resolve_mgr_by_trid(trid,
                                                    2,
                                                    rec_ret, ref smsg);
                        // When a manager owned the trid, it now has the reply, so the trid and the
                        // message are released here. A result of -1 means no manager was waiting,
                        // and the reply falls through to the stream/function checks below.
                        if (rec_status != -1)
                        {
                            HSMS.D_FreeTrid(trid);
                            DrvIF_free_DSHMSG(ref smsg, 0);
                            return;
                        }
                    }
                    HSMS.D_FreeTrid(trid);

                    if (ret != 0)
                        return;

                    // Replies that no manager claimed are handled by their packed stream/function
                    // key.
                    switch (stmfunc)
                    {
                        case class_const.M_S2F40:
                        case class_const.M_S3F16:
                        case class_const.M_S4F26:
                        case HSMS.S6F6:
                        case class_const.M_S7F30:
                        case class_const.M_S14F24:
                        case class_const.M_S15F2:
                        case class_const.M_S16F2:
                            // If DALRODEX_INFO.mb_event is set, the first item is read as a binary
                            // item into DALRODEX_INFO.mb_ack, but only when the body is at least 3
                            // bytes. The event is then signaled so that its waiter can pick up
                            // mb_ack.
                            if (DALRODEX_INFO.mb_event != IntPtr.Zero)
                            {
                                if (smsg.length >= 3)
                                {
                                    HSMS.D_InitItemGet(ref smsg);
                                    HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref DALRODEX_INFO.mb_ack, 1);
                                }
                                WinAPI.SetEvent(DALRODEX_INFO.mb_event);
                            }
                            DrvIF_free_DSHMSG(ref smsg, 1);
                            return;
                        case class_const.M_S1F2:
                        case class_const.M_S1F4:
                        case HSMS.S1F14:
                        case class_const.M_S5F2:
                            return;
                        default:
                            DrvIF_free_DSHMSG(ref smsg, 2);
                            return;
                    }
                }
                else if ((func & 1) != 0 && strm != 9)
                {
                    /**
                     * message from Host
                     */
                    if (length > 0)
                    {
                        // Host primaries get a buffer of exactly length bytes, unlike the length +
                        // 10 used on the reply path.
                        smsg.buffer = PRILAVEL_Malloc.AllocMem(length,
                            DebugDef.D_MALLOC_DSHMSG + 2);
                    }
                    else
                    {
                        smsg.buffer = IntPtr.Zero;
                    }

                    ret = HSMS.D_Receive(trid, ref smsg);
                    if (ret == 0)
                    {
                        if (smsg.stream == 1 && smsg.function == 13)
                        {
                            // The received S1F13 is passed to setup_mdln_softrev_S1F13 before it
                            // goes on to recv_req.
                            EngAPI.setup_mdln_softrev_S1F13(ref smsg);
                            // ST_COMMUNICATING means messages are passed on normally; any other
                            // value answers the host with SxF0 instead. S1F13 is always passed on,
                            // and a missing SVID (0xFFFFFFFF) or missing table entry counts as
                            // ST_COMMUNICATING.
                            comm_state = class_const.ST_COMMUNICATING;
                        }
                        else
                        {
                            UInt32 sv_id = 0;

                            sv_id = EngAPI.get_comm_state_svid();
                            if (sv_id == 0xFFFFFFFF)
                            {
                                comm_state = class_const.ST_COMMUNICATING;
                            }
                            else
                            {
                                TV_INFO inf_tab = EngAPI.M_SV.get_TV_INFO(sv_id);
                                if (inf_tab != null) {
                                // The state is the SV's current value, converted to a number
                                // through its own format so that it can be compared with
                                // class_const.ST_COMMUNICATING.
                                comm_state = class_data_lib.get_numeric_value_by_format(inf_tab.value,
                                                        inf_tab.format);
                                }else{
                                comm_state = class_const.ST_COMMUNICATING;
                                }
                            }
                        }



                        if (comm_state != class_const.ST_COMMUNICATING)
                        {
                            // check_if_sxf0 returns 0 in every case, so the trid is freed here
                            // whether or not an SxF0 was sent.
                            if (check_if_sxf0(ref smsg, trid) == 0)
                            {
                                HSMS.D_FreeTrid(trid);
                            }
                        }
                        else
                        {
                            // If the received body is empty, its buffer is freed and set to
                            // IntPtr.Zero before recv_req gets the message.
                            if (smsg.length == 0)
                            {
                                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                                smsg.buffer = IntPtr.Zero;
                            }
                            // The trid is not freed in this branch; it goes with the message to
                            // recv_req.
                            MsgRecvReq.recv_req(ref smsg, trid);
                        }

                    }
                    // The local message is freed on every outcome of this branch, including a
                    // failed D_Receive.
                    DrvIF_free_DSHMSG(ref smsg, 3);
                }
                else
                {
                    /**
                     * No need message
                     */
                    DrvIF_free_DSHMSG(ref smsg, 4);
                    HSMS.D_FreeTrid(trid);
                }
                break;
            // Error events report mgr_state 10 and the event code to the manager along with an
            // empty message. Negative trids are skipped, and a trid is freed only when a manager
            // was found.
            case HSMS.EI_TR_TIMEOUT:
                EngAPI.OutLog(" ## EI_TR_TIMEOUT detected");
                if (trid >= 0)
                {
                    rec_status = resolve_mgr_by_trid(trid,
                                    10,
                                    HSMS.EI_TR_TIMEOUT, ref temp_smsg);
                    if (rec_status >= 0)
                    {
                        HSMS.D_FreeTrid(trid);
                    }
                }
                break;
            case HSMS.EI_SEND_FAIL:
                EngAPI.OutLog(" ## EI_SEND_FAIL detected");
                if (trid >= 0)
                {
                    rec_status = resolve_mgr_by_trid(trid,
                                10,
                                HSMS.EI_SEND_FAIL, ref temp_smsg);
                    if (rec_status >= 0)
                    {
                        HSMS.D_FreeTrid(trid);
                        // Of the error events, only the send-failure case also frees the polled
                        // message.
                        DrvIF_free_DSHMSG(ref smsg, -11);
                    }
                }
                break;
            case HSMS.EI_ABORT:
                EngAPI.OutLog(" ## EI_ABORT detected");
                if (trid >= 0)
                {
                    rec_status = resolve_mgr_by_trid(trid,
                                    10,
                                    HSMS.EI_ABORT, ref temp_smsg);
                    if (rec_status >= 0)
                    {
                        HSMS.D_FreeTrid(trid);
                    }
                }
                break;
            // Unrecognized codes are passed to the manager as EI_SEND_FAIL, and the actual code
            // appears only in the log.
            default: /* others */
                EngAPI.OutLog(" ## Others Detected - Error code = " + eix.ToString() + "  detected");
                if (trid >= 0)
                {
                    rec_status = resolve_mgr_by_trid(trid,
                                    10,
                                    HSMS.EI_SEND_FAIL, ref temp_smsg);
                    if (rec_status >= 0)
                    {
                        HSMS.D_FreeTrid(trid);
                    }
                }
                break;
        }
    }

    /// <summary>
    /// Answers a host primary with SxF0 on the same trid when the sender expects a reply; stream 9
    /// messages and messages without the W bit get no answer. Example: an S2F41 with the W bit set,
    /// arriving when the state is not communicating, is answered with S2F0. Returns 0 on both
    /// paths.
    /// </summary>
    public static int check_if_sxf0(ref DSHMSG smsg, int trid)
    {
        DSHMSG s0f0;
        s0f0 = new DSHMSG();

        if (smsg.stream == 9 || smsg.wbit == 0)
            return 0;

        HSMS_LIB.setup_DSHMSG(ref s0f0, smsg.stream, 0, 0, 0x20);
        HSMS.D_SendResponse(ref s0f0, trid);

        return 0;
    }

    /// <summary>
    /// Finds the send manager waiting on trid through M_TMGR_S and hands it the message, end status
    /// and mgr_state via MsgSendReq.recv_rsp. Returns -1 when no manager owns the trid and 0
    /// otherwise.
    /// </summary>
    public static int resolve_mgr_by_trid(int trid, int mgr_state,
                                          int end_status, ref DSHMSG smsg)
    {
        int mgrx;

        mgrx = EngAPI.M_TMGR_S.get_mgrx_by_trid(trid);
        if (mgrx == -1)
        {
            return -1;
        }

        MsgSendReq.recv_rsp(ref smsg, mgrx, trid, end_status, mgr_state);

        return 0;
    }

    /// <summary>
    /// Frees a message through HSMS_LIB.free_DSHMSG and logs instead of throwing if that call
    /// raises AccessViolationException. The index only labels the call site in the log line.
    /// </summary>
    private static void DrvIF_free_DSHMSG(ref DSHMSG smsg, int index)
    {
        IntPtr t = smsg.buffer;
        try
        {
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
        catch (AccessViolationException e)
        {
            EngAPI.OutLog("!! HSMS_LIB.free_DSHMSG() Event Handler at class_DreiverIF.cs  index = " + index.ToString() + " e =" + e.ToString());
        }
        return;
    }

}
}
