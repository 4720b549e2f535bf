/*
 * Runs one wafer-process job cycle on a worker thread as a state machine whose step is stored in
 * DshWpInfo, choosing a HOST-side or EQ-side loop from formMain.get_side(). Each pass either
 * blocks on the static trigEvent and pulls the next message into qmsg through wait_msg, or, after
 * a step that set looping, sleeps 100 ms and reuses the last qmsg so several steps run back to
 * back. The step is reread from DshWpInfo on every pass, so a step set from another thread takes
 * effect on the next pass. The EQ loop reports each stage with S6F11 events and status values,
 * while the HOST loop sends S15F13, S16F11, S14F9 and S14F11 and follows S6F11 messages. A send
 * the loop treats as failed sets abort_flag and ends the loop.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

using ElriVan;
using CYVADOR;

using static PrinoRix.wp_func;

namespace PrinoRix
{
    /// <summary>
    /// An instance registers itself as DshWpInfo.wp_proc when constructed, and start_proc must be
    /// called before any message can drive it.
    /// </summary>
    public class WpProc
    {
        /// <summary>
        /// Static and filled in start_proc from DshWpInfo; every monitor message and display string
        /// in this class goes to this window.
        /// </summary>
        public static IntPtr h_monitor;
        /// <summary>
        /// Static, so each new WpProc replaces the event the previous one made. Each Set releases
        /// one WaitOne and then resets on its own.
        /// </summary>
        public static AutoResetEvent trigEvent;
        /// <summary>
        /// Passed by ref to wait_msg together with qmsg. The 16 is only a starting capacity, and
        /// the queue grows past it.
        /// </summary>
        public Queue<IntPtr> msg_queue;
        formMain fm;
        /// <summary>
        /// Main form handle that receives WM_SET_PROC_NG. It is refreshed in start_proc in case the
        /// form handle changed after construction.
        /// </summary>
        static IntPtr h_main;
        
        DshWpInfo wp_info;
        Thread thread;
        /// <summary>
        /// Holds the last message read. It stays unchanged during looping passes, so a code check
        /// in a later step still sees that earlier message.
        /// </summary>
        public DshWpInfo.DSH_WP_MSG qmsg;
        TCAR_INFO car_class;
        public int eqid = 0;
        /// <summary>
        /// Local copy only; each pass overwrites it with DshWpInfo.get_proc_state().
        /// </summary>
        public int state = 0;
        /// <summary>
        /// Static, so it is shared by every instance and shows whether the last started thread is
        /// still inside its loop.
        /// </summary>
        public static int active_flag;  // 処理状態： 1 active
        /// <summary>
        /// Any nonzero value ends the loop at its next check. It is passed by ref to wait_msg, so
        /// that call can also change it.
        /// </summary>
        public int abort_flag = 0;
        /// <summary>
        /// Starts at 1 and is replaced from DshWpInfo in the READY step. It goes out as lParam with
        /// the pt, dock and work text and with WM_DISP_CAR_IN.
        /// </summary>
        public int port = 1;

        /// <summary>
        /// Ids cached from DshWpInfo when their step runs. cjid stays in use through CJ_COMPLETE
        /// and EQ_CJ_DELETE, so it must not be cleared mid-cycle.
        /// </summary>
        string carid, rcpid, prjid, prj_state, cjid;
        /// <summary>
        /// Copied to SV 8230 and, in some steps, to M_CJ for cjid.
        /// </summary>
        int cj_state;
        int load_car_access_status;

        TRCP_ERR_INFO rsp_s15f13 = new TRCP_ERR_INFO();
        /// <summary>
        /// These response holders are static, so they are shared by all instances. Each send
        /// replaces the holder, which is disposed only when the send result was 0.
        /// </summary>
        static TPRJ_ERR_INFO s16f11_rsp;
        static TOBJ_S14_ERR_INFO s14f9_rsp;
        static TOBJ_S14_ERR_INFO s14f11_rsp;

        public WpProc()
        {
            // set_state writes DshWpInfo as well, so the shared step is reset to 0 before this
            // instance is registered.
            set_state(0);
            fm = formMain.fm;
            trigEvent = new AutoResetEvent(false);
            msg_queue = new Queue<IntPtr>(16);
            h_main = fm.Handle;
            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();
            DshWpInfo.wp_proc = this;
        }

        public static bool activated = false;

        void set_state(int st)
        {
            state = st;
            // Both copies must be written. The loops read only DshWpInfo each pass, so assigning
            // just the field would be lost on the next pass.
            DshWpInfo.set_proc_state(st);
        }

        // 処理準備、スレッド起動
        public void start_proc()
        {
            // Copies the shared ids and handles, then puts the shared step at EQ_PROC_READY before
            // the thread starts, so the first pass sees that step.
            eqid = DshWpInfo.eqid;
            h_main = fm.Handle;
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state(WP_SUB.EQ_PROC_READY);
            // Side 0 runs the HOST loop and any other value runs the EQ loop.
            if (fm.get_side() == 0)
            {
                thread = new Thread(HOST_proc_thread);
            }
            else
            {
                thread = new Thread(EQ_proc_thread);
            }
            thread.Start();
        }

        // スレッド停止
        public void stop_proc()
        {
            // Only raises the flag. A thread blocked in WaitOne keeps waiting until trigEvent is
            // set.
            abort_flag = 1;
        }

        // CarIDセット
        public void set_carid(string cid)
        {
            carid = cid;
        }

        // 異常終了フラグセット
        public void set_abort_flag()
        {
            abort_flag = 1;
        }

        //  アボート前処理
        void error_abort(string err_str)
        {
            // Logs, raises abort_flag and sets trigEvent so a wait on the event returns. The
            // caller's break then leaves the switch, and the while test ends the loop.
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }

        // EQ Proc プロセス処理
        void EQ_proc_thread()
        {
            // EQ-side cycle: READY waits for S15F13, READY_RECEIVED for S16F11 and
            // Check_Pressed_Start for S14F9. Then looping runs Starting, Start_Go, EXEC_FINISH,
            // PRJ_COMPLETE and CJ_COMPLETE in turn, and EQ_CJ_DELETE waits for S14F11 before
            // returning to READY.
            active_flag = 1;
            int res = 0;
            state = WP_SUB.EQ_PROC_READY;
            int looping = 0;
            car_class = new TCAR_INFO();
            while (abort_flag == 0)
            {
                // With looping 0 the thread blocks for a new message. With looping 1 it sleeps 100
                // ms and keeps qmsg, so the next step runs without input.
                if (looping == 0)
                {
                    trigEvent.WaitOne();
                    res = wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (abort_flag != 0) break;
                }
                else
                {
                    Thread.Sleep(100);
                }
                looping = 0;
                state = DshWpInfo.get_proc_state();
                switch (state)
                {
                    case WP_SUB.EQ_PROC_READY:
                        // Any other code breaks out and leaves the step as it is, so the thread
                        // just waits for the next message.
                        if (qmsg.code != DshWpInfo.REQ_MSG_S15F13) break;
                        {
                            // wParam 1 turns the process NG display on, and wParam 0 in
                            // EQ_CJ_DELETE turns it off again.
                            WinAPI.SendMessage(h_main, formMain.WM_SET_PROC_NG, (IntPtr)1, 0);// Process NG 表示
                            port = DshWpInfo.get_port();
                            carid = DshWpInfo.get_carid();
                            send_monitor_pt_dock("", "", carid);
                            rcpid = DshWpInfo.get_rcpid();
                            EngAPI.M_SV.set_value((uint) SVID.CURR_RCP_ID, rcpid);
                            send_monitor_msg(WP_SUB.DSHWP_SET_RCP_INFO, rcpid);
                            set_state(WP_SUB.EQ_PROC_READY_RECEIVED);
                            // RCP情報は、HOST側から送信するので、ここでは無し。S15F13
                        }
                        break;

                    case WP_SUB.EQ_PROC_READY_RECEIVED:
                        if (qmsg.code != DshWpInfo.REQ_MSG_S16F11) break;
                        {
                            prjid = DshWpInfo.get_prjid();
                            EngAPI.M_SV.set_value((uint) SVID.CURR_PRJ_ID, prjid);
                            send_monitor_msg(WP_SUB.DSHWP_SET_PRJ_INFO, prjid);
                            prj_state = "PRJOBPOOLED";
                            // SV 8228 is given the PRJ state text through the cycle in this order:
                            // PRJOBPOOLED, SETTINGUP, PROCESSING, PROCCOMPLETE, PRJOBCOMPLETE.
                            EngAPI.M_SV.set_value(8228, prj_state);
                            // The step is advanced before the event is sent. If the send fails,
                            // the loop ends anyway, so the advance has no later effect.
                            set_state(WP_SUB.EQ_PROC_Ready_Check_Pressed_Start);
                            res = send_s6f11_wait(CEID.CE_PrJobPooled);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_PrJobPooled");
                                break;
                            }
                            disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち");
                        }
                        break;

                    case WP_SUB.EQ_PROC_Ready_Check_Pressed_Start:
                        if (qmsg.code != DshWpInfo.REQ_MSG_S14F9) break;
                        {
                            cjid = DshWpInfo.get_cjid();
                            EngAPI.M_CJ.set_state(cjid, EQP_State.NOT_EXIST);
                            EngAPI.M_SV.set_value((uint) SVID.CURR_CJ_ID, cjid);
                            send_monitor_msg(WP_SUB.DSHWP_SET_CJ_INFO, cjid);
                            EngAPI.M_SV.set_value(8230, cj_state);
                            res = send_s6f11_wait(CEID.CE_CJobSelected);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CJobSelected");
                                break;
                            }
                            set_state(WP_SUB.EQ_PROC_Ready_Check_Pressed_Starting);
                            // Lets the next pass run Starting after 100 ms without waiting for a
                            // message.
                            looping = 1;
                        }
                        break;
                    // This step does not check qmsg. It only shows the text and moves on to
                    // Start_Go.
                    case WP_SUB.EQ_PROC_Ready_Check_Pressed_Starting:
                        disp_state(" Control Job Ready, 処理開始待ち");
                        set_state(WP_SUB.EQ_PROC_Controljob_Ready_Start_Go);// CJ準備完了表示、ホストCJスタート待ちへ
                        Thread.Sleep(100);
                        looping = 1;
                        break;
                    // Sends ExecBegan, PrJobSetup, CarInAccess, SubstInProcess and PrJobProcessing
                    // in this order. The first failure aborts, and the events after it are not
                    // sent.
                    case WP_SUB.EQ_PROC_Controljob_Ready_Start_Go:
                        // 処理プロセス開始、CJ開始
                        send_monitor_msg(WP_SUB.DSHWP_PRJ_IN_PROCESS, 0);
                        cj_state = EQP_State.CJOB_EXECUTING;
                        EngAPI.M_SV.set_value(8230, cj_state);
                        disp_state(" 処理中, 処理終了待ち");
                        res = send_s6f11_wait(CEID.CE_ExecBegan);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_ExecBegan");
                            break;
                        }
                        prj_state = "SETTINGUP";
                        EngAPI.M_SV.set_value(8228, prj_state);
                        res = send_s6f11_wait(CEID.CE_PrJobSetup);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobSetup");
                            break;
                        }

                        res = send_s6f11_wait(CEID.CE_CarInAccess);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CarInAccess");
                            break;
                        }

                        res = send_s6f11_wait(CEID.CE_SubstInProcess);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_SubstInProcess");
                            break;
                        }
                        prj_state = "PROCESSING";
                        EngAPI.M_SV.set_value(8228, prj_state);

                        res = send_s6f11_wait(CEID.CE_PrJobProcessing);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobProcessing");
                            break;
                        }
                        Thread.Sleep(1000); // 仮の処理時間
                        set_state(WP_SUB.EQ_PROC_EXEC_FINISH); //処理終了表示
                        disp_state(" 処理終了");
                        looping = 1;
                        break;

                    case WP_SUB.EQ_PROC_EXEC_FINISH:
                        send_monitor_msg(WP_SUB.DSHWP_PRJ_FINISH, 0);
                        // wParam 2 together with the port number selects the FOUP cull-out
                        // display.
                        WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CAR_IN, (IntPtr)2, (IntPtr)port);// FOUP CullOut表示
                        // SV 8221 is set to 2 here, and the unload cycle takes over from this
                        // point.
                        load_car_access_status = 2;// Complete
                        EngAPI.M_SV.set_value(8221, load_car_access_status);
                        res = send_s6f11_wait(CEID.CE_SubstProcessingComplete);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_SubstProcessingComplete");
                            break;
                        }
                        prj_state = "PROCCOMPLETE";
                        EngAPI.M_SV.set_value(8228, prj_state);
                        res = send_s6f11_wait(CEID.CE_ProcessingComplete);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_ProcessingComplete");
                            break;
                        }
                        prj_state = "PRJOBCOMPLETE";
                        EngAPI.M_SV.set_value(8228, prj_state);

                        res = send_s6f11_wait(CEID.CE_PrJobComplete);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_PrJobComplete");
                            break;
                        }
                        set_state(WP_SUB.PRJ_COMPLETE);
                        disp_state(" PRJ COMPLETE");
                        looping = 1;
                        break;

                    // A pass-through step. It moves to CJ_COMPLETE on the next looping pass.
                    case WP_SUB.PRJ_COMPLETE:
                        set_state(WP_SUB.CJ_COMPLETE);
                        looping = 1;
                        break;

                    case WP_SUB.CJ_COMPLETE:
                        cj_state = EQP_State.CJOB_COMPLETED;
                        EngAPI.M_SV.set_value(8230, cj_state);

                        EngAPI.M_CJ.set_state(cjid, cj_state);

                        // looping stays 0 here, so after the event the thread blocks, and only a
                        // message with code S14F11 moves it on.
                        set_state(WP_SUB.EQ_CJ_DELETE);
                        res = send_s6f11_wait(CEID.CE_CJobComplete);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_CJobComplete");
                            break;
                        }
                        disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち");
                        break;

                    case WP_SUB.EQ_CJ_DELETE:
                        if (qmsg.code != DshWpInfo.REQ_MSG_S14F11) break;
                        {
                            // The job is deleted first, and then M_CJ is given NOT_EXIST for the
                            // same cjid.
                            EngAPI.M_CJ.delete(cjid);
                            cj_state = EQP_State.NOT_EXIST;
                            EngAPI.M_CJ.set_state(cjid, cj_state);
                            res = send_s6f11_wait(CEID.CE_CJobDeleted);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CJobDeleted");
                                break;
                            }
                            WinAPI.SendMessage(h_main, formMain.WM_SET_PROC_NG, (IntPtr)(0), 0);// Process NG 表示解除
                            // Tells DshWp to go back to the loading/carrier-in state. The step
                            // returns to READY without looping, so the next cycle waits for a new
                            // S15F13.
                            DshWpInfo.send_wp_msg(DshWpInfo.DSHWP_LOADING, DshWpInfo.DSHWP_LOAD_CARIN, 0, 0, IntPtr.Zero, IntPtr.Zero);// DshWPの状態を更新
                            disp_state(" CJ 削除完了, FOUP閉待ち");
                            set_state(WP_SUB.EQ_PROC_READY);
                        }
                        break;
                }// switch(state)
            }// Main Loop
            active_flag = 0;
        }

        // HOST Proc プロセス処理
        void HOST_proc_thread()
        {
            // The process CE table is set up once, before the first message is handled.
            WP_MSG.setup_proc_ce_wp_tab();
            active_flag = 1;
            int res = 0;
            // Overwritten at the top of each pass by DshWpInfo.get_proc_state().
            state = WP_SUB.EQ_PROC_READY;
            int looping = 0;
            car_class = new TCAR_INFO();
            while (abort_flag == 0)
            {
                if (looping == 0)
                {
                    trigEvent.WaitOne();
                    res = wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (abort_flag != 0) break;
                }
                else
                {
                    Thread.Sleep(100);
                }
                looping = 0;
                state = DshWpInfo.get_proc_state();
                switch (state)
                {
                    case WP_SUB.EQ_PROC_READY:

                        // A REQ_PROC message starts the HOST cycle. Any other code leaves the step
                        // at READY.
                        if (qmsg.code == DshWpInfo.REQ_PROC)
                        {
                            WinAPI.SendMessage(h_main, formMain.WM_SET_PROC_NG, (IntPtr)1, 0);// Process NG 表示
                            port = DshWpInfo.get_port();
                            carid = DshWpInfo.get_carid();
                            send_monitor_pt_dock("", "", carid);
                            OutLog($"Proc carid={carid}");
                            rcpid = DshWpInfo.get_rcpid();
                            EngAPI.M_SV.set_value((uint) SVID.CURR_RCP_ID, rcpid);
                            send_monitor_msg(WP_SUB.DSHWP_SET_RCP_INFO, rcpid);

                            // Only a negative result aborts. A zero or positive result lets the
                            // cycle continue.
                            res = send_rcp_info();// RCP情報を送信   
                            if (res < 0)
                            {
                                abort_flag = 1;
                                break;
                            }
                            set_state(WP_SUB.EQ_PROC_READY_RECEIVED);
                            disp_state(" Process Program Ready, ﾎｽﾄ Process Job待ち");
                            Thread.Sleep(100);
                            // The next pass runs READY_RECEIVED with the same qmsg. That step
                            // checks no code, so it runs at once and sends S16F11.
                            looping = 1;
                        }
                        break;

                    case WP_SUB.EQ_PROC_READY_RECEIVED:
                        prjid = DshWpInfo.get_prjid();
                        EngAPI.M_SV.set_value((uint) SVID.CURR_PRJ_ID, prjid);
                        send_monitor_msg(WP_SUB.DSHWP_SET_PRJ_INFO, prjid);
                        // Set before S16F11 goes out. From here each step acts only on S6F11
                        // messages and ignores other codes.
                        set_state(WP_SUB.EQ_PROC_Ready_Check_Pressed_Start);
                        res = send_prj_info();  // PRJ情報を送信
                        if (res < 0)
                        {
                            abort_flag = 1;
                            break;
                        }
                        OutLog(" ****prj_State = PRJOBPOOLED");
                        prj_state = "PRJOBPOOLED";
                        EngAPI.M_SV.set_value(8228, prj_state);
                        disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち");
                        break;

                    case WP_SUB.EQ_PROC_Ready_Check_Pressed_Start:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            cjid = DshWpInfo.get_cjid();
                            TCJ_INFO cj = EngAPI.M_CJ.get_TCJ_INFO(cjid);
                            // A cjid with no control job in M_CJ aborts the thread before S14F9 is
                            // sent.
                            if (cj == null)
                            {
                                abort_flag = 1;
                                break;
                            }
                            else
                            {
                                cj_state = EQP_State.NOT_EXIST;
                                EngAPI.M_CJ.set_state(cjid, cj_state);
                            }
                            EngAPI.M_SV.set_value((uint) SVID.CURR_CJ_ID, cjid);
                            send_monitor_msg(WP_SUB.DSHWP_SET_CJ_INFO, cjid);
                            // Sends S14F9. A negative result aborts the loop.
                            res = send_cj_info();        // CJ情報を保持し、OKを返す
                            if (res < 0)
                            {
                                abort_flag = 1;
                                break;
                            }
                            EngAPI.M_SV.set_value(8230, cj_state);
                            set_state(WP_SUB.EQ_PROC_Ready_Check_Pressed_Starting);
                            disp_state(" Control Job Ready");
                        }
                        break;
                    // Only shows text. No line in this loop sets Start_Go, so the step changes
                    // only when DshWpInfo is set elsewhere; it is reread each pass.
                    case WP_SUB.EQ_PROC_Ready_Check_Pressed_Starting:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            disp_state(" Control Job Ready, 処理開始待ち");
                        }
                        break;

                    case WP_SUB.EQ_PROC_Controljob_Ready_Start_Go:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            // 処理プロセス開始、CJ開始
                            send_monitor_msg(WP_SUB.DSHWP_PRJ_IN_PROCESS, 0);
                            cj_state = EQP_State.CJOB_EXECUTING;
                            EngAPI.M_CJ.set_state(cjid, cj_state);
                            disp_state(" 処理中, 処理終了待ち");
                            // The step moves on before the status values are written. SETTINGUP
                            // and PROCESSING are written one after the other, so SV 8228 ends as
                            // PROCESSING.
                            set_state(WP_SUB.EQ_PROC_EXEC_FINISH);
                            prj_state = "SETTINGUP";
                            EngAPI.M_SV.set_value(8228, prj_state);
                            prj_state = "PROCESSING";
                            EngAPI.M_SV.set_value(8228, prj_state);
                        }
                        break;

                    case WP_SUB.EQ_PROC_EXEC_FINISH:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            disp_state(" 処理終了");
                            // wParam is 1 here, while the EQ loop sends the same message with 0.
                            send_monitor_msg(WP_SUB.DSHWP_PRJ_FINISH, 1);
                            WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CAR_IN, (IntPtr)2, (IntPtr)port);// FOUP CullOut表示
                            load_car_access_status = 2;
                            EngAPI.M_SV.set_value(8221, load_car_access_status);
                            prj_state = "PROCCOMPLETE";
                            EngAPI.M_SV.set_value(8228, prj_state);
                            prj_state = "PRJOBCOMPLETE";
                            EngAPI.M_SV.set_value(8228, prj_state);
                            set_state(WP_SUB.PRJ_COMPLETE);
                        }
                        break;

                    // Only shows text. CJ_COMPLETE is reached only when the shared step is set
                    // outside this loop.
                    case WP_SUB.PRJ_COMPLETE:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            disp_state(" PRJ COMPLETE");
                        }
                        break;

                    case WP_SUB.CJ_COMPLETE:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            cj_state = EQP_State.CJOB_COMPLETED;
                            EngAPI.M_CJ.set_state(cjid, cj_state);
                            Thread.Sleep(20);
                            // The step stays CJ_COMPLETE until the state is changed from outside
                            // this thread.
                            res = send_cj_delete();
                            if (res < 0)
                            {
                                abort_flag = 1;
                                break;
                            }
                            disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち");
                        }
                        break;

                    // Clears the CJ status value, lifts the NG display, returns DshWp to loading
                    // and goes back to READY, where it waits for the next REQ_PROC.
                    case WP_SUB.EQ_CJ_DELETE:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            cj_state = EQP_State.NOT_EXIST;
                            EngAPI.M_SV.set_value(8230, cj_state);
                            WinAPI.SendMessage(h_main, formMain.WM_SET_PROC_NG, (IntPtr)(0), 0);// Process NG 表示解除
                            DshWpInfo.send_wp_msg(DshWpInfo.DSHWP_LOADING, DshWpInfo.DSHWP_LOAD_CARIN, 0, 0, IntPtr.Zero, IntPtr.Zero);// DshWPの状態を更新
                            disp_state(" CJ 削除完了, FOUP閉待ち");
                            set_state(WP_SUB.EQ_PROC_READY);
                        }
                        break;
                }// switch(state)
            }// Main Loop
            active_flag = 0;
        }

        // Primary電文送信&Reply電文受信後の正否判定まで監視
        int send_s6f11_wait(uint ceid)
        {
            // Returns SendS6F11_wait's result or, when that is 0, the errno it filled in. For
            // example, a result of 0 with errno 5 returns 5, which the EQ loop treats as a
            // failure. The TCE_INFO is made only to log the event name and is disposed before
            // returning.
            int errno = 0;
            var cls = new class_SendS6F11();
            int ei = cls.SendS6F11_wait(ceid, ref errno);// CEID
            if (ei == 0) ei = errno;
            var ce_info = new TCE_INFO(ceid);
            if (ei == 0)
            {
                OutLog("  s6f11 ceid=" + ceid + "  " + ce_info.name);
            }
            else
            {
                OutLog("  s6f11 send error ei=" + ei + " ceid=" + ceid + "  " + ce_info.name);
            }
            ce_info.Dispose();
            return ei;
        }

        // Monitorにメッセージを通知
        void send_monitor_msg(int wm, int wPar)
        {
            // The number goes directly in wParam, and lParam is zero.
            WinAPI.SendMessage(h_monitor, wm, (IntPtr)wPar, IntPtr.Zero);
        }

        void send_monitor_msg(int wm, string wPar)
        {
            // The text is marshalled as ANSI into CoTaskMem and its pointer sent as wParam. The
            // buffer is freed as soon as SendMessage returns, so the monitor must copy the text
            // while handling the message.
            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(wPar);
            WinAPI.SendMessage(h_monitor, wm, lpString, IntPtr.Zero);
            Marshal.FreeCoTaskMem(lpString);
        }

        /// <summary>
        /// Sends the three texts as three separate messages, with the port field as lParam. Each
        /// buffer is freed before the next one is made, and an empty string clears that text.
        /// </summary>
        void send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt)
        {
            IntPtr lpString;
            lpString = Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_PT_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_DOCK_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_WORK_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);
        }
        // Monitor 状態表示
        void disp_state(string str)
        {
            // When the monitor state is -1, nothing is sent.
            if (DshWpInfo.get_monitor_state() == -1) return;
               IntPtr lpString = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, formMain.WM_DGV_STATE, lpString, (IntPtr)0);
            Marshal.FreeCoTaskMem(lpString);
        }

        void OutLog(string str)
        {
            // A newline is appended so each call becomes one log line.
            formMain.fm.OutLog(str + "\n");
        }

        // RCP情報をS15F13で送信
        int send_rcp_info()
        {
            // Gets rcpid from the job list at DshWpInfo.job_index, then sends S15F13 and waits. It
            // returns -1 when the id lookup fails or when the send succeeds but rmack is nonzero,
            // and otherwise the send result.
            OutLog("===== send_s15f13_info() ");
            string rcpid = "";
            int ret = dsh_job_list.JOB_get_rcpid(DshWpInfo.job_index, ref rcpid);
            if (ret < 0)
            {
                OutLog("  !! rcpid not get");
                // MessageBox.Show is modal, so this worker thread stops here until the box is
                // closed.
                MessageBox.Show("  !! rcpid not found");
                return -1;
            }
            class_SendS15F13 cls = new class_SendS15F13();
            TRCP_ERR_INFO rcp = new TRCP_ERR_INFO();

            ret = cls.SendS15F13_wait(rcpid, true, ref rcp);
            if (ret == 0)
            {
                // A send result of 0 only means the reply came back; a nonzero rmack in it still
                // counts as a failure.
                if (rcp.rmack != 0)
                {
                    OutLog("  !! S15F13 rmack = " + rcp.rmack.ToString());
                    ret = -1;
                }
                rcp.Dispose();
            }
            if (ret < 0) OutLog("  !! S15F13 Send error");
            return ret;
        }

        int send_prj_info()
        {
            // Same shape as send_rcp_info, for S16F11. It returns -1 when the prjid lookup fails
            // or when acka is false after a 0 send result, and otherwise the send result.
            OutLog($"  send_prj_info() DshWpInfo.job_index={DshWpInfo.job_index}");
            string prjid = "";
            int ret = dsh_job_list.JOB_get_prjid(DshWpInfo.job_index, ref prjid);
            if (ret < 0)
            {
                OutLog("  !! prjid not get");
                MessageBox.Show("  !! prjid not found");
                 return -1;
            }
            var cls = new class_SendS16F11();
            s16f11_rsp = new TPRJ_ERR_INFO();
            ret = cls.SendS16F11_wait(prjid, ref s16f11_rsp);
            if (ret == 0)
            {
                if (!s16f11_rsp.acka)
                {
                    OutLog("  !! S16F11 acka error");
                    ret = -1;
                }
                s16f11_rsp.Dispose();
            }
            else
            {
                OutLog("  !! S16F11 Send error");
            }
            return ret;
        }

        /// <summary>
        /// Sends S14F9 for the control job. It returns -1 when the id is missing or objack is not
        /// 0, and otherwise the send result.
        /// </summary>
        int send_cj_info()
        {
            string cjid = "";
            OutLog($"  send_cj_info() DshWpInfo.job_index={DshWpInfo.job_index}");
            int ret = dsh_job_list.JOB_get_cjid(DshWpInfo.job_index, ref cjid);
            if (ret < 0)
            {
                OutLog("  !! cjid not get");
                MessageBox.Show("  !! cjid not found");
                return -1;
            }
            var cls = new class_SendS14F9();
            // The static holder is replaced on every call, so only the last S14F9 response is
            // kept.
            s14f9_rsp = new TOBJ_S14_ERR_INFO();
            ret = cls.SendS14F9_wait(cjid, ref s14f9_rsp);
            if (ret == 0)
            {
                if (s14f9_rsp.objack != 0)
                {
                    OutLog("  S14F9 objack error");
                    ret = -1;
                }
                s14f9_rsp.Dispose();
            }
            else
            {
                OutLog("  !! S14F9 Send error");
            }
            return ret;
        }

        /// <summary>
        /// Sends S14F11 to delete the control job. Like send_cj_info, it returns -1 when the id is
        /// missing or objack is not 0, and otherwise the send result.
        /// </summary>
        int send_cj_delete()
        {
            string cjid = "";
            OutLog($"  send_cj_delete() DshWpInfo.job_index={DshWpInfo.job_index}");
            int ret = dsh_job_list.JOB_get_cjid(DshWpInfo.job_index, ref cjid);
            if (ret < 0)
            {
                OutLog("  !! cjid not get");
                MessageBox.Show("  !! cjid not found");
                return -1;
            }
            class_SendS14F11 cls = new class_SendS14F11();
            // Replaced on every call, in the same way as s14f9_rsp.
            s14f11_rsp = new TOBJ_S14_ERR_INFO();
            ret = cls.SendS14F11_wait(cjid, ref s14f11_rsp);
            if (ret == 0)
            {
                if (s14f11_rsp.objack != 0)
                {
                    OutLog("  S14F11 objack error");
                    ret = -1;
                }
                s14f11_rsp.Dispose();
            }
            else
            {
                OutLog("  !! S14F11 Send error");
            }
            return ret;
        }
    }
}
