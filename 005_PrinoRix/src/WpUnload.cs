/*
 * Runs the unload half of a carrier cycle on a worker thread, with the same loop shape as the
 * process thread. Each pass either blocks on the static trigEvent and reads the next message into
 * qmsg through wait_msg, or, after a looping step, sleeps 100 ms and reuses the last message; the
 * step is reread from DshWpInfo's unload state. The EQ loop starts on a carrier-created message,
 * runs through the close-FOUP and removal events, resets the monitor and bumps the process count.
 * It then posts DSHWP_UNLOAD_READY, or ends when an end reservation is set. The HOST loop reacts
 * to the carrier-created message and to S6F11 messages, updating the monitor and status values for
 * the step DshWpInfo holds.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading;
using System.Media;

using CYVADOR;

using static PrinoRix.wp_func;

namespace PrinoRix
{
    /// <summary>
    /// An instance registers itself as DshWpInfo.wp_unload, and start_unload chooses the HOST or EQ
    /// loop.
    /// </summary>
    public class WpUnload
    {
        /// <summary>
        /// Static and filled in start_unload. It is the target of all monitor messages from this
        /// class.
        /// </summary>
        public static IntPtr h_monitor;
        /// <summary>
        /// Static, so a new WpUnload replaces the event the earlier one made. stop_unload and
        /// error_abort set it to wake a waiting thread.
        /// </summary>
        public static AutoResetEvent trigEvent;
        public Queue<IntPtr> msg_queue;
        formMain fm;
        static IntPtr h_main;

        /// <summary>
        /// Starts at 1 and is replaced from DshWpInfo when a carrier-created message arrives.
        /// </summary>
        int port;
        string carid;
        int load_port_association_status;
        TCAR_INFO car_class;
        DshWpInfo wp_info;
        Thread thread;
        public DshWpInfo.DSH_WP_MSG qmsg;
        public int eqid=0;
        public int state=0;
        public int sub_state=0;
        public bool trig_flag=false;
        /// <summary>
        /// Static. Set to 1 while an unload loop is running and to 0 after it exits.
        /// </summary>
        public static int active_flag;
        public int abort_flag=0;
        public int stop_flag=0;
        public WpUnload()
        {
            set_state(0);
            fm = formMain.fm;
            h_main = fm.Handle;
            trigEvent = new AutoResetEvent(false);
            msg_queue = new Queue<IntPtr>(16);
            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();
            DshWpInfo.wp_unload = this;
            // Default port until set_port or a carrier-created message replaces it.
            port = 1;
        }

        // ポート番号セット
        public void set_port(Int32 ptn)
        {
            port = ptn;
        }

        public void set_carid(string carid)
        {
            this.carid = carid;
        }

        public static bool activated = false;

        void set_state(int st)
        {
            state = st;
            // DshWpInfo's copy is the one the loops read each pass, so both copies must be
            // written.
            DshWpInfo.set_unload_state(st);
        }

        // アンロード処理スレッド起動
        public void start_unload()
        {
            // The shared unload step is set to EQ_UNLOAD_READY before the thread starts, so the
            // first pass sees that step.
            eqid = DshWpInfo.eqid;
            h_main = fm.Handle;
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state(WP_SUB.EQ_UNLOAD_READY);
            if (fm.get_side() == 0)
            {
                thread = new Thread(HOST_unload_thread);
            }
            else
            {
                thread = new Thread(EQ_unload_thread);
            }
            thread.Start();
        }

        // アンロード処理スレッド停止
        public void stop_unload()
        {
            // Setting trigEvent after raising the flag wakes a thread blocked in WaitOne. It then
            // reaches the abort check and leaves the loop.
            abort_flag = 1;
            trigEvent.Set();
        }

        // エラー中止
        void error_abort(string err_str)
        {
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }

        // EQアンロード処理
        void EQ_unload_thread()
        {
            active_flag = 1;
            int res = 0;
            state = WP_SUB.EQ_UNLOAD_READY;
            sub_state = 0;
            int looping = 0;
            car_class = new TCAR_INFO();
            while (abort_flag == 0)
            {
                if (looping == 0)
                {
                    trigEvent.WaitOne();
                    res = wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    // A DSHWP_ABORT message ends the loop just as stop_unload does.
                    if (qmsg.code == DshWpInfo.DSHWP_ABORT) abort_flag = 1;
                    if (abort_flag != 0) break;
                }
                else
                {
                    Thread.Sleep(100);
                }
                looping = 0;
                state = DshWpInfo.get_unload_state();
                switch (state)
                {
                    case WP_SUB.EQ_UNLOAD_READY:
                        if (qmsg.code == DshWpInfo.DSHWP_MSG_CARRIERA_CREATED)
                        {
                            // port ends with the get_port() value, because it is read again three
                            // lines below.
                            port = DshWpInfo.v_portid;
                            WinAPI.SendMessage(h_main, formMain.WM_SET_UNLOAD_NG, (IntPtr)1, 0);// Unload NG 表示
                            carid = DshWpInfo.get_carid();
                            port = DshWpInfo.get_port();
                            send_monitor_pt_dock("", carid, "");
                            // looping makes the next pass run this step after 100 ms without
                            // waiting for a message.
                            set_state(WP_SUB.EQ_FOUP_WAIT_FOR_CULLOUT);
                            disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち");
                            looping = 1;
                        }
                        break;

                    case WP_SUB.EQ_FOUP_WAIT_FOR_CULLOUT:                // FOUPｸﾛｰｽﾞ完了, 搬出待ち
                        {
                            send_monitor_msg(WP_SUB.DSHWP_CARIN_COMPLETED, 0);
                            // Sends CloseFoup, CarComplete and ReadyToUnload in this order. The
                            // first failure aborts, and the events after it are not sent.
                            res = send_s6f11_wait(CEID.CE_CloseFoup);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CloseFoup");
                                break;
                            }
                            res = send_s6f11_wait(CEID.CE_CarComplete);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_CarComplete");
                                break;
                            }
                            res = send_s6f11_wait(CEID.CE_ReadyToUnload);
                            if (res != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_ReadyToUnload");
                                break;
                            }

                            int load_car_access_status = EQP_State.READY_TO_UNLOAD;// ｽﾃｰﾀｽ演算値 3
                            EngAPI.M_SV.set_value(8206, load_car_access_status);
                            set_state(WP_SUB.EQ_READY_TO_UNLOAD);
                            disp_state(" 搬出開始");
                            looping = 1;
                        }
                        break;

                    case WP_SUB.EQ_READY_TO_UNLOAD:           // 搬出開始状態
                        send_monitor_msg(WP_SUB.DSHWP_READY_TO_UNLOAD, 0);
                        send_monitor_pt_dock(carid, "", "");
                        int status = 1;// 1: Loaded
                        EngAPI.M_SV.set_value(8199, status);// 8199 LoadPortMaterialPresentState 1: Present
                        // Sends LoadTransferBlocked, MaterialRemoved and LoadNotAssociated in
                        // order, with SV 8204 cleared just before the last one.
                        res = send_s6f11_wait(CEID.CE_LoadTransferBlocked);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                            break;
                        }
                        res = send_s6f11_wait(CEID.CE_MaterialRemoved);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_MaterialRemoved");
                            break;
                        }
                        load_port_association_status = 0;// Not Association
                        EngAPI.M_SV.set_value(8204, load_port_association_status);
                        res = send_s6f11_wait(CEID.CE_LoadNotAssociated);
                        if (res != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadNotAssociated");
                            break;
                        }

                        WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CAR_IN, (IntPtr)0, (IntPtr)port);// FOUP CullOut表示
                        // Empty strings clear the pt, dock and work texts for the port.
                        send_monitor_pt_dock("", "", "");
                        disp_cycle_time();
                        disp_state(" 搬出完了, Ready to load");
                        // ターン終了処理、Loader状態:Ready Load表示、Wait状態移行
                        set_state(WP_SUB.EQ_UNLOAD_READY);// 次のキャリアが投入されれば、unloadに移り終点へ行くｓないときは、次のロードまで待つ
                        WinAPI.SendMessage(h_main, formMain.WM_SET_UNLOAD_NG, (IntPtr)(0), 0);// Unload NG 表示解除
                        // With no end reservation, DshWp is told the unloader is ready and the
                        // loop waits for the next carrier. Otherwise abort_flag ends the loop
                        // after this pass, and active_flag falls to 0.
                        if (DshWpInfo.get_end_reservation() == 0)
                        {
                            DshWpInfo.send_wp_msg((int)(DshWpInfo.WP_COMMAND.DSHWP_UNLOADING), DshWpInfo.DSHWP_UNLOAD_READY, 0, 0, IntPtr.Zero, IntPtr.Zero);// DshWPの状態を更新
                        }
                        else
                        {
                            WinAPI.SendMessage(h_main, formMain.WM_DISP_STB_FLAG_STATE, (IntPtr)(0), 0);// DEMO画面にstb=0,flag=0を表示
                            abort_flag = 1;
                        }
                        break;
                }// switch(state)
            }// Main Loop
            active_flag = 0;
        }

        // HOSTアンロード処理スレッド
        void HOST_unload_thread()
        {
            // The unload CE table is set up once, before the loop.
            WP_MSG.setup_unload_ce_wp_tab();
            active_flag = 1;
            int res = 0;
            state = WP_SUB.EQ_UNLOAD_READY;
            sub_state = 0;
            int looping = 0;
            car_class = new TCAR_INFO();
            while (abort_flag == 0)
            {
                if (looping == 0)
                {
                    trigEvent.WaitOne();
                    res = wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == DshWpInfo.DSHWP_ABORT) abort_flag = 1;
                    if (abort_flag != 0) break;
                }
                else
                {
                    Thread.Sleep(100);
                }
                looping = 0;
                state = DshWpInfo.get_unload_state();
                switch (state)
                {
                    case WP_SUB.EQ_UNLOAD_READY:
                        // Only the displays change here; the step stays at EQ_UNLOAD_READY. In
                        // this loop only EQ_UNLOAD_TURN_FINISH sets a step, back to READY, so the
                        // other steps come from DshWpInfo being set elsewhere.
                        if (qmsg.code == DshWpInfo.DSHWP_MSG_CARRIERA_CREATED)
                        {
                            WinAPI.SendMessage(h_main, formMain.WM_SET_UNLOAD_NG, (IntPtr)1, 0);// DEMO画面画面にUnload Process NG 表示
                            carid = DshWpInfo.get_carid();
                            port = DshWpInfo.get_port();
                            send_monitor_pt_dock("", carid, "");

                            WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CAR_IN, (IntPtr)2, (IntPtr)port);// FOUP CullOut表示

                        }
                        break;

                    case WP_SUB.EQ_FOUP_WAIT_FOR_CULLOUT:                // FOUPｸﾛｰｽﾞ完了, 搬出待ち
                        // This step and the ones after it act only on S6F11 messages and ignore
                        // other codes.
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち");
                            send_monitor_msg(WP_SUB.DSHWP_CARIN_COMPLETED, 0);
                            int load_car_access_status = EQP_State.READY_TO_UNLOAD;// ｽﾃｰﾀｽ演算値 3
                            EngAPI.M_SV.set_value(8206, load_car_access_status);
                        }
                        break;

                    case WP_SUB.EQ_READY_TO_UNLOAD:           // 搬出開始状態
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            disp_state(" 搬出開始");
                            send_monitor_msg(WP_SUB.DSHWP_READY_TO_UNLOAD, 0);
                            send_monitor_pt_dock(carid, "", "");
                            int status = 1;// 1: Loaded
                            EngAPI.M_SV.set_value(8199, status);// 8199 LoadPortMaterialPresentState 1: Present

                        }
                        break;

                    // This step exists only in the HOST loop. It clears the association value,
                    // resets the displays, bumps the count and returns to EQ_UNLOAD_READY.
                    case WP_SUB.EQ_UNLOAD_TURN_FINISH:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S6F11)
                        {
                            load_port_association_status = 0;// Not Association
                            EngAPI.M_SV.set_value(8204, load_port_association_status);
                            WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CAR_IN, (IntPtr)0, (IntPtr)port);// FOUP CullOut表示
                            send_monitor_pt_dock("", "", "");
                            disp_cycle_time();
                            disp_state(" 搬出完了, Ready to load");
                            set_state(WP_SUB.EQ_UNLOAD_READY);// 次のキャリアが投入されれば、unloadに移り終点へ行くｓないときは、次のロードまで待つ
                            DshWpInfo.send_wp_msg((int)(DshWpInfo.WP_COMMAND.DSHWP_UNLOADING), DshWpInfo.DSHWP_UNLOAD_READY, 0, 0, IntPtr.Zero, IntPtr.Zero);// DshWPの状態を更新
                            WinAPI.SendMessage(h_main, formMain.WM_SET_UNLOAD_NG, (IntPtr)(0), 0);// DEMO画面画面にUnload Process NG 解除
                        }
                        break;
                }// switch(state)
            }// Main Loop
            active_flag = 0;
        }

        // Primary電文送信&Reply電文受信後の正否判定まで監視
        int send_s6f11_wait(uint ceid)
        {
            // Returns SendS6F11_wait's result or, when that is 0, its errno. For example, a result
            // of 0 with errno 2 returns 2, which the EQ loop treats as a failure. tc supplies the
            // event name for the log and is disposed before returning.
            int errno = 0;
            var tc = new TCE_INFO(ceid);
            class_SendS6F11 cls = new class_SendS6F11();
            int ei = cls.SendS6F11_wait(ceid, ref errno);// CEID
            if (ei == 0) ei = errno;
            if (ei == 0)
            {
                OutLog("  s6f11 ceid=" + ceid + "  " + tc.name);
            }
            else
            {
                OutLog("  s6f11 send error ei=" + ei + " ceid=" + ceid + "  " + tc.name);
            }
            tc.Dispose();
            return ei;
        }

        void send_monitor_msg(int wm, int wPar)
        {
            WinAPI.SendMessage(h_monitor, wm, (IntPtr)wPar, IntPtr.Zero);
        }

        /// <summary>
        /// FoupID、dockID、加工IDを、Monitor画面に送り表示。併せて入出力ポートの背景色も変化。
        /// </summary>
        /// <param name="pt_txt">FoupID</param>
        /// <param name="dock_txt">dockID</param>
        /// <param name="work_txt">加工ID</param>
        void send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt)
        {
            // This local hides the port field and takes DshWpInfo.get_port() on each call, so
            // set_port has no effect on these messages.
            Int32 port = DshWpInfo.get_port();
            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_PT_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_DOCK_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, formMain.WM_SET_WORK_TXT, lpString, (IntPtr)port);
            Marshal.FreeCoTaskMem(lpString);
        }

        void disp_state(string str)
        {
            // When the monitor is SOPE_INACTIVE, nothing is sent. Each buffer is freed right after
            // SendMessage, so the monitor must copy the text while handling it.
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE) return;
            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, formMain.WM_DGV_STATE, lpString, (IntPtr)0);
            Marshal.FreeCoTaskMem(lpString);
        }

        void disp_cycle_time()
        {
			// The cycle time is always sent as the fixed text "0".
			string wStr = "0";// サイクルタイム表示
			IntPtr lpString = Marshal.StringToCoTaskMemAnsi(wStr);
			WinAPI.SendMessage(h_monitor, formMain.WM_DISP_CYCLE_TIME, lpString, (IntPtr)0);
			Marshal.FreeCoTaskMem(lpString);

			// The count is bumped before it is read, so the monitor shows the new total.
			DshWpInfo.bump_wp_count();// ウエハプロセスカウンタ
			WinAPI.SendMessage(h_monitor, formMain.WM_DISP_PROC_COUNT, DshWpInfo.get_wp_count(), IntPtr.Zero);
		}

        void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
    }
}
