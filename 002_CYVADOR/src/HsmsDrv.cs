/*
 * Runs the HSMS driver for this program and dispatches everything it receives. start_driver brings
 * up driver, port and device from EngAPI.config in that order, rolling back earlier stages when a
 * later one fails, then starts a background thread. That thread repeatedly drains D_PollDevice
 * results into AnalizePollResult, which reads each message, hands replies and failures to the
 * transaction manager that owns the trid, forwards primaries to MsgRecvReq while communicating,
 * and releases buffers and trids. stop_driver ends the thread through a stop_flag handshake before
 * tearing the stages down. DALRODEX_INFO adds window-message logging, local clock access and
 * conversions between DT_TIME and digit strings.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_DriverIF
    {
        //SECS-Ⅱ message polling thread
        public static nint evt_poll = IntPtr.Zero;
        /// <summary>
        /// Handshake between stop_poll and the poll thread: 0 lets the loop run, 1 asks it to stop,
        /// and 2 is the thread's answer that its loop has ended.
        /// </summary>
        static int stop_flag = 0;
        static Thread thread;

        /// <summary>
        /// 1 while the poll thread body is running, 0 before it starts and after it finishes; read
        /// through get_active_flag.
        /// </summary>
        static int active_flag = 0;

        /// <summary>
        /// Returns 0 with the poll thread running, or -1 with err_str set. The file named by
        /// comm_def must exist before anything starts. Each failing stage rolls back only the
        /// stages already started: a port failure stops the driver, a device failure stops driver
        /// and port. The poll thread is started only after all three stages succeed.
        /// </summary>
        public static int start_driver(ref string err_str)
        {
            //
            if (!System.IO.File.Exists(EngAPI.config.comm_def))
            {
                err_str = "!!! " + EngAPI.config.comm_def + " not found";
                return (-1);
            }
            HSMS.D_CyvaDor3();
            int eix = HSMS.D_StartDriver(EngAPI.config.comm_def);
            if (eix < 0)
            {
                err_str = "dshdr2 : driver start error";
                return (-1);
            }
            eix = HSMS.D_StartPort(EngAPI.config.comm_port);
            if (eix < 0)
            {
                HSMS.D_StopDriver();
                err_str = "dshdr2 : port start errot";
                return (-1);
            }
            eix = HSMS.D_StartDevice(EngAPI.config.comm_device);
            if (eix < 0)
            {
                HSMS.D_StopDriver();
                HSMS.D_StopPort(EngAPI.config.comm_port);
                err_str = "dshdr2 : device start errot";
                return (-1);
            }
            //
            start_msg_poll();
            return (0);
        }

        /// <summary>
        /// stop_poll blocks until the poll loop has exited, so no D_PollDevice call is still
        /// running against the device when device, port and driver are released in turn.
        /// </summary>
        public static void stop_driver()
        {
            stop_poll();
            HSMS.D_StopDevice(EngAPI.config.comm_device);
            HSMS.D_StopPort(EngAPI.config.comm_port);
            HSMS.D_StopDriver();
        }

        /// <summary>
        /// stop_flag is set to 0 before Start, so a value of 1 or 2 left from an earlier run cannot
        /// make the new loop exit at once.
        /// </summary>
        public static void start_msg_poll()
        {
            thread = new Thread(new ThreadStart(poll_msg_thread));
            stop_flag = 0;
            thread.Start();
        }

        /// <summary>
        /// Blocks until the poll thread sets the flag to 2. If the thread is not running (a start
        /// that failed before it), this returns at once.
        /// </summary>
        public static void stop_poll()
        {
            if (thread == null || !thread.IsAlive) return;
            stop_flag = 1;
            while (true)
            {
                Thread.Sleep(5);
                if (stop_flag == 2) break;
            }
            // Returns the flag to its idle value once the thread has acknowledged, ready for the
            // next start_msg_poll.
            stop_flag = 0;
        }

        public static int get_active_flag()
        {
            return (active_flag);
        }

#nullable disable
        /// <summary>
        /// Each outer pass drains the device: D_PollDevice is called again and again, every result
        /// other than the listed end codes goes to AnalizePollResult, and only after an end code
        /// does the thread sleep 3 ms and check stop_flag. A stop request is therefore seen only
        /// between drains. On exit it answers stop_poll with 2, closes evt_poll and clears
        /// active_flag.
        /// </summary>
        static void poll_msg_thread()
        {
            active_flag = 1;
            EngAPI.OutLog(" <thread>  Driver I/F poll_msg_thread() start");

            evt_poll = WinAPI.CreateEvent(0,
                  true, false, IntPtr.Zero);

            int device = EngAPI.config.comm_device;
            int ret;
            int trid = 0;
            // One DSHMSG is reused for every poll; D_PollDevice fills it by reference and it is
            // passed on by reference.
            DSHMSG smsg = new DSHMSG();

            while (stop_flag == 0)
            {
                while (true)
                {
                    // Cleared before each poll so each result starts from 0 rather than the
                    // previous transaction's id.
                    trid = 0;
                    ret = HSMS.D_PollDevice(device, ref smsg, ref trid);
                    // These codes end the drain; every other return code is treated as an event
                    // and dispatched.
                    if ((ret == HSMS.EI_NORMAL) || (ret == HSMS.EI_ERROR) ||
                        (ret == HSMS.EI_DVR_NOT_OPENED) || (ret == HSMS.EI_DVR_ALREADY_OPENED) ||
                        (ret == HSMS.EI_ERROR) || (ret == HSMS.EI_POLL_FALSE)) break;
                    AnalizePollResult(ret, device, ref smsg, trid);
                }
                Thread.Sleep(3);
            }
            stop_flag = 2;
            WinAPI.CloseHandle(evt_poll);
            EngAPI.OutLog(" <thread>  Driver I/F poll_msg_thread() end");
            active_flag = 0;

        }

        /// <summary>
        /// Handles one poll result eix for transaction trid, using the message header in smsgx.
        /// command packs stream and function into one key for the class_const M_ values: stream 6,
        /// function 11 gives (6 &lt;&lt; 8) + 11 = 1547.
        /// </summary>
        public static void AnalizePollResult(int eix, int device, ref DSHMSG smsgx, int trid)
        {
            int ret, stream, func, command, wbit;
            int status = 0;
            int mgr_no = 0;
            DSHMSG smsg = smsgx;
            stream = smsg.stream;
            func = smsg.function;
            command = (stream << 8) + func;
            wbit = smsg.wbit;

            // Stays empty; it is the message handed to the manager for timeout and failure
            // results, which carry no received data.
            DSHMSG smsg2 = new DSHMSG();
            uint svid;
            int d_value;
            TV_INFO tv;

            switch (eix)
            {
                case HSMS.EI_POLL_TRUE:
                case HSMS.EI_SEND_OK:
                    {
                        int length = smsg.length;
                        // An even function with wbit 0 is a reply. The buffer is sized from the
                        // header length before D_Receive fills it; a zero length gets no buffer.
                        if (((func & 1) == 0) && (wbit == 0))
                        {
                            // reply message
                            if (length > 0)
                                smsg.buffer = DSH_Malloc.AllocMem(length, 9000);
                            else smsg.buffer = IntPtr.Zero;
                            ret = HSMS.D_Receive(trid, ref smsg);
                            // A received function 0 is the other side's abort (SxF0) and is
                            // reported to the manager as EI_SEND_FAIL; any other reply reports 0,
                            // and status also stays 0 when D_Receive failed.
                            if (ret == 0)
                            {
                                if (smsg.function == 0) status = HSMS.EI_SEND_FAIL;
                                else status = 0;
                            }

                            // resolve_mgr_by_trid returns -1 only when no manager owns trid; only such
                            // replies reach the command switch below.
                            mgr_no = resolve_mgr_by_trid(trid, 2, status, ref smsg);
                            // A manager took the reply, so its trid and message are released here
                            // and the command switch is skipped.
                            if (mgr_no != (-1))
                            {
                                HSMS.D_FreeTrid(trid);
                                HSMS_LIB.free_DSHMSG(ref smsg);
                                return;
                            }

                            HSMS.D_FreeTrid(trid);
                            if (ret != 0) return;
                            // Replies no manager claimed. For the second group, when a waiter has
                            // set DALRODEX_INFO.mb_event, the first item is read as one binary
                            // byte into mb_ack before the event is set, so the waiter finds the
                            // value in place once it wakes.
                            switch (command)
                            {
                                case class_const.M_S1F2:
                                case class_const.M_S1F4:
                                case class_const.M_S1F14:
                                case class_const.M_S5F2:
                                    break;
                                case class_const.M_S2F40:
                                case class_const.M_S3F16:
                                case class_const.M_S4F26:
                                case class_const.M_S6F6:
                                case class_const.M_S7F30:
                                case class_const.M_S14F24:
                                case class_const.M_S15F2:
                                case class_const.M_S16F2:
                                    // response
                                    if (DALRODEX_INFO.mb_event != IntPtr.Zero)
                                    {
                                        // Three bytes is the smallest body that holds a one-byte
                                        // binary item with its format and length bytes; shorter
                                        // bodies leave mb_ack unchanged.
                                        if (smsg.length >= 3)
                                        {
                                            HSMS.D_InitItemGet(ref smsg);
                                            HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref DALRODEX_INFO.mb_ack,
                                                1);
                                        }
                                        WinAPI.SetEvent(DALRODEX_INFO.mb_event);
                                    }
                                    HSMS_LIB.free_DSHMSG(ref smsg);
                                    break;
                                default: HSMS_LIB.free_DSHMSG(ref smsg); break;
                            }
                            //
                        }
                        else if (((func & 1) != 0) && (stream != 9))
                        {
                            // primary message
                            if (length > 0)
                                smsg.buffer = DSH_Malloc.AllocMem(length, 9001);
                            else smsg.buffer = IntPtr.Zero;
                            // Primary message: an odd function on any stream other than 9.
                            ret = HSMS.D_Receive(trid, ref smsg);
                            if (ret == 0)
                            {
                                // S1F13, the request that establishes communication, is always let
                                // through. Other primaries pass only when the SV named by
                                // get_comm_state_svid holds ST_COMMUNICATING; a missing SV id or
                                // missing TV_INFO also counts as communicating.
                                if (smsg.stream == 1 && smsg.function == 13) d_value = class_const.ST_COMMUNICATING;
                                else
                                {
                                    svid = EngAPI.get_comm_state_svid();
                                    if (svid != uint.MaxValue)
                                    {
                                        tv = EngAPI.M_SV.get_TV_INFO(svid);
                                        if (tv != null)
                                        {
                                            d_value = class_data_lib.get_numeric_value_by_format(tv.value, tv.format);
                                        }
                                        else d_value = class_const.ST_COMMUNICATING;
                                    }
                                    else d_value = class_const.ST_COMMUNICATING;
                                }

                                if (d_value == class_const.ST_COMMUNICATING)
                                {
                                    // respond 
                                    if (smsg.length == 0)
                                    {
                                        DSH_Malloc.FreeMemory(smsg.buffer);
                                        smsg.buffer = IntPtr.Zero;
                                    }
                                    // While communicating, the message and its trid go to
                                    // MsgRecvReq.recv_req; the trid is not freed on this path.
                                    MsgRecvReq.recv_req(ref smsg, trid);
                                }
                                else
                                {// off line 
                                    // Offline: check_if_sxf0 may answer the primary, and because
                                    // it returns 0 the trid is then freed here.
                                    if (check_if_sxf0(ref smsg, trid) == 0)
                                        HSMS.D_FreeTrid(trid);
                                }
                            }
                            // The message is released on the online and offline paths and also
                            // when D_Receive failed.
                            HSMS_LIB.free_DSHMSG(ref smsg);
                        }
                        else
                        {
                            // free memory
                            HSMS_LIB.free_DSHMSG(ref smsg);
                            // Odd functions on stream 9 and even functions with wbit set end here:
                            // discarded unread, with the trid released.
                            HSMS.D_FreeTrid(trid);
                        }
                        break;

                    }
                // Reported to the owner with state 2 and status 0 using the polled message; unlike
                // the reply branch, nothing is received first.
                case HSMS.EI_SEND_W2_OK:
                    resolve_mgr_by_trid(trid, 2, 0, ref smsg);
                    HSMS.D_FreeTrid(trid);
                    break;
                case HSMS.EI_TR_TIMEOUT:
                    // Timeouts and send failures go to the owner with state 10, their end status
                    // and the empty smsg2; the trid is freed whether or not a manager owned it.
                    mgr_no = resolve_mgr_by_trid(trid, 10, HSMS.EI_TR_TIMEOUT, ref smsg2);
                    HSMS.D_FreeTrid(trid);
                    break;
                case HSMS.EI_SEND_FAIL:
                    {
                        mgr_no = resolve_mgr_by_trid(trid, 10, HSMS.EI_SEND_FAIL, ref smsg2);
                        HSMS.D_FreeTrid(trid);
                        // free memory
                        HSMS_LIB.free_DSHMSG(ref smsg);
                    }
                    break;
                default:
                    // Any other code is reported the same way as a send failure.
                    mgr_no = resolve_mgr_by_trid(trid, 10, HSMS.EI_SEND_FAIL, ref smsg2);
                    HSMS.D_FreeTrid(trid);
                    break;
            }
        }

        /// <summary>
        /// Answers a primary received while offline. Stream 9 messages and messages without wbit
        /// get nothing; others get a response on the same stream, built by setup_DSHMSG and sent
        /// with D_SendResponse under trid. The result is 0 on every path, so the caller frees trid
        /// each time.
        /// </summary>
        public static int check_if_sxf0(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg2 = new DSHMSG();
            if ((smsg.stream == 9) || (smsg.wbit == 0)) return (0);
            HSMS_LIB.setup_DSHMSG(ref smsg2, smsg.stream, 0, 0, 32);
            HSMS.D_SendResponse(ref smsg2, trid);

            return (0);
        }

        /// <summary>
        /// Passes the result to the manager that owns trid and returns 0; -1 when no manager owns
        /// trid.
        /// </summary>
        public static int resolve_mgr_by_trid(int trid, int mgr_state, int end_status, ref DSHMSG smsg)
        {
            int mgr_no = EngAPI.M_TMGR_S.get_mgrx_by_trid(trid);
            if (mgr_no == -1) return (-1);
            // The return value of MsgSendReq.recv_rsp is not used.
            int ret = MsgSendReq.recv_rsp(ref smsg, mgr_no, trid, end_status, mgr_state);
            return (0);
        }

    }//end class

    /// <summary>
    /// Static helpers apart from the poll path: logging through a window message, the Windows local
    /// clock, an administrator check, free-resource counters and DT_TIME string conversion.
    /// </summary>
    public class DALRODEX_INFO
    {
        // Win32 APIs
        [DllImport("kernel32.dll")]
        public static extern bool SetLocalTime(ref SystemTime sysTime);

        [DllImport("kernel32.dll")]
        public static extern bool GetLocalTime(ref SystemTime sysTime);


        /// <summary>
        /// Window that receives log text and the message id sent to it, both set by set_log_handle;
        /// OutLog does nothing while the handle is zero.
        /// </summary>
        public static nint fm_handle = IntPtr.Zero;
        public static int WM_LOG = 0;
        /// <summary>
        /// Set by a waiter; AnalizePollResult signals it after storing in mb_ack the byte read from
        /// an unclaimed reply.
        /// </summary>
        public static nint mb_event;
        public static int mb_ack;

        /// <summary>
        /// Mirrors the Win32 SYSTEMTIME layout, eight 16-bit fields in this order; SetLocalTime and
        /// GetLocalTime read it by reference, so the fields must not be reordered or resized.
        /// </summary>
        public struct SystemTime
        {
            public ushort wYear;
            public ushort wMonth;
            public ushort wDayOfWeek;
            public ushort wDay;
            public ushort wHour;
            public ushort wMinute;
            public ushort wSecond;
            public ushort wMiliseconds;
        };


        public static void set_log_handle(nint h, int wmsg) { fm_handle = h; WM_LOG = wmsg; }
        /// <summary>
        /// The text is copied to ANSI unmanaged memory and freed right after SendMessage returns,
        /// so the receiving window must copy it while handling WM_LOG rather than keep the pointer.
        /// </summary>
        public static void OutLog(string str)
        {
            if (fm_handle == IntPtr.Zero) return;
            nint buffer = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(fm_handle, WM_LOG, buffer, 0);
            Marshal.FreeCoTaskMem(buffer);
        }
        /// <summary>
        /// Returns the value D_GetDebugInfo writes for the argument 1; the call's own return code
        /// is not checked.
        /// </summary>
        public static int get_free_transaction()
        {
            int wrk = 0;
            int ret = HSMS.D_GetDebugInfo(1, ref wrk);
            return (wrk);
        }
        public static int get_free_mgrtab()
        {
            return (EngAPI.M_TMGR_S.get_free_count());

        }
        /// <summary>
        /// True when the current Windows identity is in the built-in Administrators role.
        /// </summary>
        public static bool IsAdministrator()
        {
            System.Security.Principal.WindowsIdentity self =
              System.Security.Principal.WindowsIdentity.GetCurrent();
            System.Security.Principal.WindowsPrincipal p =
              new System.Security.Principal.WindowsPrincipal(self);
            return p.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator);
        }

        /// <summary>
        /// msecond holds milliseconds, while the string forms below carry hundredths of a second.
        /// </summary>
        public struct DT_TIME
        {
            public ushort year, month, day, hour, minute, second, msecond;
        }

        /// <summary>
        /// Reads fixed positions: 0-3 year, 4-5 month, 6-7 day, 8-9 hour, 10-11 minute, 12-13
        /// second, and 14-15 hundredths when the string has at least 16 characters, otherwise 0.
        /// Hundredths become milliseconds: "45" gives 450. A string shorter than 14 characters
        /// makes Substring throw, and a non-numeric field makes Convert.ToUInt16 throw.
        /// </summary>
        public static void make_DateTime_info(string st_str, ref DT_TIME dt)
        {
            int len = st_str.Length;
            string syear = st_str.Substring(0, 4);
            string smonth = st_str.Substring(4, 2);
            string sday = st_str.Substring(6, 2);
            string shour = st_str.Substring(8, 2);
            string sminute = st_str.Substring(10, 2);
            string ssec = st_str.Substring(12, 2);
            string smsec = "00";
            if (len >= 16)
                smsec = st_str.Substring(14, 2);
            dt.year = Convert.ToUInt16(syear);
            dt.month = Convert.ToUInt16(smonth);
            dt.day = Convert.ToUInt16(sday);
            dt.hour = Convert.ToUInt16(shour);
            dt.minute = Convert.ToUInt16(sminute);
            dt.second = Convert.ToUInt16(ssec);
            dt.msecond = Convert.ToUInt16(smsec);
            dt.msecond *= 10;
        }
        /// <summary>
        /// The year is taken modulo 100, so 1234 becomes "34"; milliseconds are dropped.
        /// </summary>
        public static void make_DateTimeStr12(ref string str, DT_TIME dt)
        {
            str = (dt.year % 100).ToString("D2") + dt.month.ToString("D2") + dt.day.ToString("D2") +
                  dt.hour.ToString("D2") + dt.minute.ToString("D2") + dt.second.ToString("D2");
        }
        /// <summary>
        /// Milliseconds divided by 10 are truncated to hundredths: 459 becomes "45", so a parse of
        /// this string gives back 450.
        /// </summary>
        public static void make_DateTimeStr16(ref string str, DT_TIME dt)
        {
            str = dt.year.ToString("D4") + dt.month.ToString("D2") + dt.day.ToString("D2") +
                  dt.hour.ToString("D2") + dt.minute.ToString("D2") + dt.second.ToString("D2") +
                   (dt.msecond / 10).ToString("D2");
        }


        /// <summary>
        /// wDayOfWeek is left 0, and the result of SetLocalTime is not checked.
        /// </summary>
        public static void SetDateTime(DT_TIME dt)
        {
            //   win32 API

            SystemTime wt = new SystemTime();

            wt.wYear = dt.year;
            wt.wMonth = dt.month;
            wt.wDay = dt.day;
            wt.wHour = dt.hour;
            wt.wMinute = dt.minute;
            wt.wSecond = dt.second;
            wt.wMiliseconds = dt.msecond;
            DALRODEX_INFO.SetLocalTime(ref wt);

        }
        /// <summary>
        /// The day of week reported by the clock is not carried into DT_TIME.
        /// </summary>
        public static void GetLocalTime(ref DT_TIME dt)
        {
            //win32 API
            SystemTime wt = new SystemTime();
            DALRODEX_INFO.GetLocalTime(ref wt);
            dt.year = wt.wYear;
            dt.month = wt.wMonth;
            dt.day = wt.wDay;
            dt.hour = wt.wHour;
            dt.minute = wt.wMinute;
            dt.second = wt.wSecond;
            dt.msecond = wt.wMiliseconds;

        }
    }//end class
}//end namespace
