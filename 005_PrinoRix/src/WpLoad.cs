/*
 * Runs a carrier load sequence on a background thread as a numbered state machine, in one of two
 * roles chosen by formMain.get_side(). In the equipment role it steps itself from state to state,
 * sending an S6F11 event report at each step and handing out carrier IDs from a fixed rotation. In
 * the host role it reacts to states reported through DshWpInfo, loads job data from the job list
 * and sends S3F17 carrier action requests. Each worker blocks on the static trigEvent, takes a
 * message from msg_queue into qmsg through wp_func.wait_msg, rereads the shared load state from
 * DshWpInfo and runs the matching case, mirroring progress to a monitor window with SendMessage.
 * The constructor must run before start_load, since it creates trigEvent and registers the
 * instance as DshWpInfo.wp_load; abort_flag ends the loop and clears active_flag.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using CYVADOR;
using ElriVan;

namespace PrinoRix
{
    public class WpLoad
    {
        /// <summary>
        /// Serves two roles: the sleep in milliseconds between forced cycles, and the idle state
        /// value 100 in which a load request is awaited.
        /// </summary>
        const int K_INTERVAL = 100;
        /// <summary>
        /// Main form taken from formMain.fm; its handle is the target of the load lamp messages.
        /// </summary>
        formMain fm;
        /// <summary>
        /// Static, so it is shared by every instance; start_load reads it again from the form each
        /// time.
        /// </summary>
        static IntPtr h_main;

        /// <summary>
        /// In the equipment role the port alternates 1, 2, 1, 2 on each load; next_port holds the
        /// value the next load will use.
        /// </summary>
        int port, next_port;
        /// <summary>
        /// Position in the three-entry carrier ID rotation used by get_next_carid; it only ever
        /// holds 0, 1 or 2.
        /// </summary>
        int carid_index;
        /// <summary>
        /// Carrier ID of the current load; it is empty until an ID is assigned or read back.
        /// </summary>
        String carid;

        /// <summary>
        /// These load status values are published as SVs by set_SV_value; init_SV_value resets them
        /// to their starting values.
        /// </summary>
        public int load_transfer_status = 0;
        public int load_carid_status = 0;
        public int load_slotmap_status = 0;
        public int load_port_association_status = 0;
        public int load_car_access_status = 0;
        /// <summary>
        /// Local copy of the load state. Each loop pass overwrites it from
        /// DshWpInfo.get_load_state, so the shared value is the one that counts.
        /// </summary>
        public int state = 0;
        /// <summary>
        /// Any nonzero value ends the worker loop. It is passed by reference into wp_func.wait_msg,
        /// so that call can also set it.
        /// </summary>
        public int abort_flag = 0;

        /// <summary>
        /// Inbox drained by wp_func.wait_msg after trigEvent is signalled.
        /// </summary>
        public Queue<IntPtr> msg_queue = new Queue<IntPtr>(16);

        TV_INFO sv_class;
        TCAR_INFO car_class;
        DshWpInfo wp_info;

        #region DshWpMonitor
        /// <summary>
        /// An AutoResetEvent, so each Set releases one WaitOne. Because the field is static, every
        /// new instance replaces the event used by all instances.
        /// </summary>
        public static AutoResetEvent trigEvent;
        public static IntPtr h_monitor;
        /// <summary>
        /// Worker thread created by start_load; its body is either EQ_load_thread or
        /// HOST_load_thread.
        /// </summary>
        Thread thread;
        #endregion

        /// <summary>
        /// Last message taken from the queue. States test qmsg.code to decide whether to act, and
        /// the value is kept through forced cycles.
        /// </summary>
        public DshWpInfo.DSH_WP_MSG qmsg;
        /// <summary>
        /// Set to 1 while a worker loop runs and back to 0 when it exits.
        /// </summary>
        public static int active_flag;

        /// <summary>
        /// Starts in state 0 through set_state, so DshWpInfo holds the same state before any thread
        /// runs. carid_index 0 and next_port 1 make the first equipment load use CARID_01 on port
        /// 1.
        /// </summary>
        public WpLoad()
        {
            set_state(0);
            fm = formMain.fm;
            h_main = fm.Handle;
            trigEvent = new AutoResetEvent(false);

            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();

            DshWpInfo.wp_load = this;
            carid_index = 0;
            next_port = 1;

            init_SV_value();
        }
        /// <summary>
        /// Only raises the flag. A worker blocked in trigEvent.WaitOne sees it once the event is
        /// next signalled.
        /// </summary>
        public void set_abort_flag()
        {
            abort_flag = 1;
        }
        /// <summary>
        /// Reports the slot it used through index and then advances. For example, from carid_index
        /// 0 it returns "CARID_01" with index 0 and leaves carid_index at 1. From carid_index 2 it
        /// returns "CARID_03" and wraps back to 0.
        /// </summary>
        String get_next_carid(ref int index)
        {
            String my_carid = "";

            index = carid_index;

            switch (carid_index)
            {
                case 0:
                    {
                        carid_index++;
                        my_carid = "CARID_01";
                        break;
                    }
                case 1:
                    {
                        carid_index++;
                        my_carid = "CARID_02";
                        break;
                    }
                case 2:
                    {
                        carid_index = 0;
                        my_carid = "CARID_03";
                        break;
                    }
            }
            return my_carid;
        }
        /// <summary>
        /// Writes the local field and DshWpInfo together, so the next get_load_state in the loop
        /// returns st.
        /// </summary>
        void set_state(int st)
        {
            state = st;
            DshWpInfo.set_load_state(st);
        }

        /// <summary>
        /// Takes fresh handles for the main form and the monitor, because either window may have
        /// been created after the constructor ran. It then enters idle state 100. Each call creates
        /// and starts a new thread.
        /// </summary>
        public void start_load()
        {
            h_main = fm.Handle;
            h_monitor = DshWpInfo.get_monitor_handle();

            set_state(K_INTERVAL);

            // Side 0 is the host role, which prepares DshWpInfo job data before its thread starts.
            // Any other side runs the equipment loop.
            if (fm.get_side() == 0) {   /*  host */
                DshWpInfo.setup_job_info();
                thread = new Thread(HOST_load_thread);
            }
            else {    /*  equipment */
                thread = new Thread(EQ_load_thread);

            }
            thread.Start();
        }

        public void stop_load()
        {
            abort_flag = 1;
        }

        /// <summary>
        /// Setting trigEvent wakes a thread blocked in WaitOne, so it rechecks abort_flag and
        /// leaves the loop rather than waiting for the next message.
        /// </summary>
        void error_abort(String err_str)
        {
            OutLog(err_str);

            abort_flag = 1;
            trigEvent.Set();
        }

        /// <summary>
        /// Equipment-role loop. Each case sends its event report and moves to the next state only
        /// when the report succeeds; on failure error_abort ends the loop and the state stays where
        /// it is.
        /// </summary>
        void EQ_load_thread()
        {
            active_flag = 1;

            int error_code = 0;
            state = K_INTERVAL;
            int force_cycle = 0;

            car_class = new TCAR_INFO();

            disp_state("IDLE状態");

            while (abort_flag == 0) {

                // Until the HSMS state is 0 and the communication state is COMMUNICATING, the loop
                // only polls every 10 ms and never waits on trigEvent.
                int hsms_st = class_EngStatus.HSMS_comm_state;
                int st = class_EngStatus.comm_state;

                if ((hsms_st != 0)
                    || (st != sim_const.ST_COMMUNICATING)) {
                    Thread.Sleep(10);
                    continue;
                }

                // With force_cycle 0 the loop blocks for a new message. With 1 it sleeps
                // K_INTERVAL and runs the next state with the same qmsg, which lets states 1, 2,
                // 4, 5 and 6 chain without outside input.
                if (force_cycle == 0) {
                    trigEvent.WaitOne();

                    error_code = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == DshWpInfo.REQ_STOP) abort_flag = 1;

                    if (abort_flag != 0) {
                        break;
                    }
                } else {
                    Thread.Sleep(K_INTERVAL);
                }
                force_cycle = 0;
                // The state is reread from DshWpInfo, so a state set in the previous pass, or by
                // other code, picks the case.
                state = DshWpInfo.get_load_state();

                switch (state) {
                    // Acts only on a REQ_LOAD request. Other messages leave the loop idle in 100.
                    case 100:
                        {
                            if (qmsg.code != DshWpInfo.REQ_LOAD)
                                break;
                            init_monitor_display();
                            System.Threading.Thread.Sleep(1000);

                            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0);

                            // Example: with next_port 1 this load uses port 1 and the next one
                            // will use port 2. The load after that uses port 1 again.
                            port = next_port;
                            if (next_port == 1) next_port = 2;
                            else next_port = 1;

                            send_monitor_msg(wm_msg.WM_btnResetAll, 0);
                            send_monitor_msg(wm_msg.WM_btnLoad, port);
                            DshWpInfo.set_port(port);

                            // The port is written to SV 8200, and DshWpInfo.v_portid is set,
                            // before the event report is sent.
                            CYVADOR.EngAPI.M_SV.set_value(8200, port);
                            DshWpInfo.v_portid = port;

                            error_code = send_s6f11_wait(15600);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_ReadyToLoad");
                                break;
                            }
                            set_state(1);
                            disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち");

                            force_cycle = 1;
                            break;
                        }
                    // This case has no qmsg check, so it runs on the forced cycle from state 100
                    // right away.
                    case 1:
                        {
                            CYVADOR.EngAPI.M_SV.set_value(8200, port);
                            error_code = send_s6f11_wait(CEID.CE_LoadTransferBlocked);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                                break;
                            }
                            set_state(2);
                            disp_state(" Load 終了, CarID照合待ち");
                            force_cycle = 1;
                            break;
                        }
                    // On the monitor, the port's dock text shows "???" until a carrier ID is
                    // assigned in state 3.
                    case 2:
                        {
                            send_monitor_msg(wm_msg.WM_btnLoadEnd, 0);

                            WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port);
                            send_monitor_pt_dock(port, "???", " ", " ");

                            error_code = send_s6f11_wait(15793);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_LoadMaterialArrived");
                                break;
                            }
                            set_state(3);
                            disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち");

                            Thread.Sleep(K_INTERVAL);
                            force_cycle = 1;

                            break;
                        }
                    // The next ID in the rotation becomes the carrier ID, is stored in DshWpInfo
                    // and SV 8201, and its rotation index is sent to the monitor. No forced cycle
                    // is set, so state 4 waits for the next message.
                    case 3:
                        {
                            int index = 0;
                            carid = get_next_carid(ref index);
                            DshWpInfo.set_carid(carid);

                            send_monitor_msg(wm_msg.WM_btnVerifyId, 0);

                            send_monitor_pt_dock(port, carid, "", "");

                            CYVADOR.EngAPI.M_SV.set_value(8201, carid);

                            send_monitor_msg(wm_msg.WM_carid, index);

                            error_code = send_s6f11_wait(15794);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                                break;
                            }
                            set_state(4);
                            disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                            break;
                        }
                    // Proceeds only on an S3F17 message. It registers a TCAR_INFO for the carrier
                    // ID, shows its location and usage, and marks the port as associated.
                    case 4:
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S3F17)
                                break;

                            car_class = new TCAR_INFO(carid);

                            EngAPI.M_CAR.set(carid, car_class);
                            send_monitor_msg(wm_msg.WM_location, car_class.location);
                            send_monitor_msg(wm_msg.WM_usage, car_class.usage);

                            load_port_association_status = 1;
                            // Runs while the state is still 4, which lies in set_SV_value's 3–18
                            // range, so the carrier-level statuses are written too. set_SV_value
                            // disposes car_class.
                            set_SV_value();

                            error_code = send_s6f11_wait(15795);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_LoadAssociated");
                                break;
                            }
                            set_state(5);

                            force_cycle = 1;
                            break;
                        }
                    // The three reports are sent in order and the sequence stops at the first
                    // failure; in that case the state stays 5.
                    case 5:
                        {
                            send_monitor_pt_dock(port, "", carid, "");

                            error_code = send_s6f11_wait(15796);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_IdVerifyOK");
                                break;
                            }
                            error_code = send_s6f11_wait(15799);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_SubstAtSource");
                                break;
                            }
                            error_code = send_s6f11_wait(15800);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_SubstOccupied");
                                break;
                            }
                            set_state(6);
                            force_cycle = 1;

                            break;
                        }
                    case 6:
                        {
                            send_monitor_msg(wm_msg.WM_btnOpenFoup, 0);

                            error_code = send_s6f11_wait(15797);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_OpenFoup");
                                break;
                            }
                            set_state(7);
                            disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち");
                            force_cycle = 1;

                            break;
                        }
                    // No forced cycle is set here, so state 8 runs only after a new message
                    // arrives.
                    case 7:
                        {
                            send_monitor_msg(wm_msg.WM_btnSlotMap, 0);

                            error_code = send_s6f11_wait(15794);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                                break;
                            }
                            set_state(8);
                            disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち");
                            break;
                        }
                    // A second S3F17 message completes the load. The state returns to idle 100 and
                    // the load lamp is switched off, ready for the next REQ_LOAD on the other
                    // port.
                    case 8:
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S3F17)
                                break;

                            error_code = send_s6f11_wait(15798);
                            if (error_code != 0) {
                                error_abort("S6F11 send error CEID = CE_SlotMapVerifyOK");
                                break;
                            }

                            set_state(100);

                            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);

                            disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち");

                            break;
                        }
                    default:
                        break;
                }
            }

            // Reached on any abort, whether from a stop request, a stop message or error_abort.
            active_flag = 0;
        }
        /// <summary>
        /// Host-role loop. This method sets only states 100, 4, 0 and, through DshWpInfo, 5. For
        /// states 1–3 and 6–8 it reacts when get_load_state reports them, and acts in those states
        /// only when the message is REQ_MSG_S6F11.
        /// </summary>
        void HOST_load_thread()
        {

            // Sets up the WP_MSG load table before the thread is marked active and before any
            // message is handled.
            WP_MSG.setup_load_ce_wp_tab();

            active_flag = 1;

            int res = 0;
            state = K_INTERVAL;
            int force_cycle = 0;

            sv_class = new TV_INFO();
            car_class = new TCAR_INFO();

            disp_state("IDLE状態");

            TV_INFO local_SV_class = new TV_INFO();

            while (abort_flag == 0) {
                if (force_cycle == 0) {
                    trigEvent.WaitOne();

                    res = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == DshWpInfo.REQ_STOP) abort_flag = 1;

                    if (abort_flag != 0) {
                        break;
                    }
                } else {
                    Thread.Sleep(K_INTERVAL);
                }
                force_cycle = 0;
                state = DshWpInfo.get_load_state();

                switch (state) {
                    // A load request moves the state from 0 to 100. The forced cycle then runs the
                    // idle case at once so the monitor is cleared.
                    case 0:
                        {
                            if (qmsg.code != DshWpInfo.REQ_LOAD)
                                break;

                            set_state(K_INTERVAL);
                            force_cycle = 1;
                            break;
                        }
                    // Clears the monitor only; it leaves the state unchanged.
                    case K_INTERVAL:    /* 100 */
                        {
                            init_monitor_display();
                            break;
                        }
                    case 1:    /* Load Begin 1 */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;
                            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0);

                            // The port comes from DshWpInfo. In this role the host does not
                            // alternate ports itself.
                            port = DshWpInfo.get_port();
                            send_monitor_msg(wm_msg.WM_btnLoad, port);

                            disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち");
                            break;
                        }
                    case 2: /* Load Begin 2 */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            send_monitor_msg(wm_msg.WM_btnLoadEnd, 0);
                            WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port);
                            send_monitor_pt_dock(port, "???", " ", " ");

                            disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち");

                            Thread.Sleep(K_INTERVAL);
                            break;
                        }
                    // Reads the carrier ID back from SV 8201, maps it to a job index and fills
                    // job, recipe and carrier data. Any failure sets abort_flag and stops the
                    // loop.
                    case 3: /* ReadCarid */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            // The TV_INFO value is read as an ANSI string pointer and disposed
                            // right after it is copied into carid.
                            local_SV_class = new TV_INFO(8201);
                            carid = Marshal.PtrToStringAnsi(local_SV_class.value);
                            local_SV_class.Dispose();

                            DshWpInfo.set_carid(carid);
                            OutLog(" WP SOPE_READ_CARID : carid=" + carid);

                            DshWpInfo.job_index = ElriVan.class_setting.JOB_src_job_index(carid);
                            OutLog("???? ReadCarid job_index = " + DshWpInfo.job_index.ToString());

                            if (setup_job_info(DshWpInfo.job_index) != 0) {
                                abort_flag = 1;
                                break;
                            }

                            send_monitor_msg(wm_msg.WM_btnVerifyId, 0);
                            send_monitor_pt_dock(port, carid, "", "");

                            CYVADOR.EngAPI.M_SV.set_value(8201, carid);
                            send_monitor_msg(wm_msg.WM_carid, DshWpInfo.job_index);

                            Thread.Sleep(K_INTERVAL);

                            // Sends the carrier contents request. Only a negative result aborts;
                            // any other result lets the state move on to 4.
                            res = send_S3F17_info_content(carid);
                            if (res < 0) {
                                abort_flag = 1;

                                break;
                            }

                            send_monitor_msg(wm_msg.WM_usage, DshWpInfo.get_usage());
                            send_monitor_msg(wm_msg.WM_location, DshWpInfo.get_location());

                            set_state(4);
                            disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                            break;
                        }
                    case 4: /* CarID_VERIFY_OK */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            // Writes state 5 straight into DshWpInfo without set_state. The local
                            // field catches up on the next loop pass.
                            DshWpInfo.set_load_state(5);
                            break;
                        }
                    case 5:     // load waiting foup op
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                            send_monitor_pt_dock(port, "", carid, "");
                            break;
                        }
                    case 6: /* wait foup op */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            send_monitor_msg(wm_msg.WM_btnOpenFoup, 0);

                            disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち");
                            break;
                        }
                    case 7:     /* open foup */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            send_monitor_msg(wm_msg.WM_btnSlotMap, 0);
                            disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち");

                            Thread.Sleep(K_INTERVAL);
                            // Sends the proceed request with no attributes, to follow the slot map
                            // check.
                            res = send_S3F17_info_proceed();

                            break;
                        }
                    case 8: /* Load wait for map verify */
                        {
                            if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                                break;

                            // Completes the load. The state returns to 0, the lamp and transfer
                            // direction are reset, and a REQ_PROC message is queued for the
                            // process step.
                            set_state(0);

                            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
                            WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port);

                            disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち");

                            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
                            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_PROC, 0, 0, IntPtr.Zero, IntPtr.Zero);
                            break;
                        }
                    default:
                        break;
                }
            }
            active_flag = 0;
        }
        /// <summary>
        /// Resets the monitor's fields to blank, and its carrier index to -1, before a new load. It
        /// also clears the dock texts for port 0 and sets the direction value back to 1.
        /// </summary>
        void init_monitor_display()
        {
            send_monitor_msg(wm_msg.WM_carid, -1);
            send_monitor_msg(wm_msg.WM_rcpid, "");
            send_monitor_msg(wm_msg.WM_prjid, "");
            send_monitor_msg(wm_msg.WM_cjid, "");
            send_monitor_msg(wm_msg.WM_usage, "");
            send_monitor_msg(wm_msg.WM_location, "");

            send_monitor_msg(wm_msg.WM_btnResetAll, 0);
            send_monitor_msg(wm_msg.WM_btnLoad, 0);
            send_monitor_pt_dock(0, " ", " ", " ");
            WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, 0);
        }
        /// <summary>
        /// Merges two error sources: a send failure is returned as it is, and when the send
        /// succeeds the reply's error code is returned. For example, a send result of 0 with
        /// err_rsp 3 returns 3. The event name comes from TCE_INFO for the log only.
        /// </summary>
        int send_s6f11_wait(UInt32 ceid)
        {
            int err_rsp = 0;
            class_SendS6F11 s6 = new CYVADOR.class_SendS6F11();
            int ei = s6.SendS6F11_wait(ceid, ref err_rsp);
            if (ei == 0) ei = err_rsp;

            TCE_INFO ce_info = new CYVADOR.TCE_INFO(ceid);
            if (ei == 0) {
                OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + ce_info.name);
            } else {
                OutLog("  s6f11 send error ei=" + ei.ToString() + " ceid=" + ceid.ToString() + "  " + ce_info.name);
            }
            ce_info.Dispose();

            return ei;
        }
        /// <summary>
        /// Does nothing while the monitor is SOPE_INACTIVE. The int value goes out as wParam with
        /// lParam 0.
        /// </summary>
        void send_monitor_msg(int wm, int wPar)
        {
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE) return;

            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }
        /// <summary>
        /// The string is copied to ANSI CoTaskMem for the call, and the copy is freed as soon as
        /// SendMessage returns.
        /// </summary>
        void send_monitor_msg(int wm, String wPar)
        {
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE) return;
            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(wPar);
            WinAPI.SendMessage(h_monitor, wm, lpString, 0);
            Marshal.FreeCoTaskMem(lpString);
        }
        /// <summary>
        /// Sends the port, dock and work texts as three ANSI strings, with the port number in
        /// lParam. Unlike send_monitor_msg it does not check the monitor state.
        /// </summary>
        void send_monitor_pt_dock(int port, String pt_txt, String dock_txt, String work_txt)
        {

            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, lpString, port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, lpString, port);
            Marshal.FreeCoTaskMem(lpString);

            lpString = Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, lpString, port);
            Marshal.FreeCoTaskMem(lpString);
        }
        /// <summary>
        /// Shows a status line on the monitor and is skipped while the monitor is inactive.
        /// </summary>
        void disp_state(String str)
        {
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE) return;
            IntPtr lpString = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_state, lpString, 0);
            Marshal.FreeCoTaskMem(lpString);
        }
        /// <summary>
        /// Called once from the constructor. The transfer status starts at 2 and the other four
        /// statuses at 0.
        /// </summary>
        void init_SV_value()
        {
            carid = "";
            load_transfer_status = 2;
            load_carid_status = 0;
            load_slotmap_status = 0 ;
            load_port_association_status = 0 ;
            load_car_access_status = 0  ;

        }

        /// <summary>
        /// Carrier-level statuses are written only when the state is between 3 and 18 inclusive.
        /// The six SVs are always written.
        /// </summary>
        void set_SV_value()
        {
            if ((state >= 3) && (state <= 18)) {
                int ei = CYVADOR.EngAPI.M_CAR.set_id_status(carid, load_carid_status);
                OutLog("      set_id_status() ei=" + ei.ToString());

                ei = CYVADOR.EngAPI.M_CAR.set_map_status(carid, load_slotmap_status);
                OutLog("      set_map_status() ei=" + ei.ToString());

                ei = CYVADOR.EngAPI.M_CAR.set_acc_status(carid, load_car_access_status);
                OutLog("      set_acc_status() ei=" + ei.ToString());
            }

            CYVADOR.EngAPI.M_SV.set_value(8201, carid);
            CYVADOR.EngAPI.M_SV.set_value(8199, load_transfer_status);
            CYVADOR.EngAPI.M_SV.set_value(8202, load_carid_status);
            CYVADOR.EngAPI.M_SV.set_value(8203, load_slotmap_status);
            CYVADOR.EngAPI.M_SV.set_value(8204, load_port_association_status);
            CYVADOR.EngAPI.M_SV.set_value(8205, load_car_access_status);

            // Disposes car_class, so it must be assigned again before it is used after this call.
            car_class.Dispose();
        }

        /// <summary>
        /// A single-pass loop, used so any failure can break out. Any missing field logs and sets
        /// abort_flag. The return value is
        /// abort_flag, and nonzero means stop.
        /// </summary>
        int setup_job_info(int job_index)
        {
            int res;
            string rcpid = "", prjid = "", cjid = "", usage = "", location = "";

            while (true) {
                // Port and carrier ID are pushed to DshWpInfo first, and the carrier's slot data
                // is registered before the job fields are read.
                DshWpInfo.set_port(port);
                DshWpInfo.set_carid(carid);

                setup_car_class(job_index, carid);  // car location usage

                res = ElriVan.dsh_job_list.JOB_get_rcpid(job_index, ref rcpid);
                if (res < 0) {
                    OutLog(" !!!! rcpがjob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                // Each field found is stored both in its DshWpInfo.v_ field and through its
                // setter, and the recipe is registered as soon as its ID is known.
                DshWpInfo.v_rcpid = rcpid;
                DshWpInfo.set_rcpid(DshWpInfo.v_rcpid);
                setup_rcp_class(job_index, DshWpInfo.v_rcpid);

                res = ElriVan.dsh_job_list.JOB_get_prjid(job_index, ref prjid);
                if (res < 0) {
                    OutLog(" !!!! prjがjob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_prjid = prjid;
                DshWpInfo.set_prjid(DshWpInfo.v_prjid);

                res = ElriVan.dsh_job_list.JOB_get_cjid(job_index, ref cjid);
                if (res < 0) {
                    OutLog(" !!!! cjがjob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_cjid = cjid;
                DshWpInfo.set_cjid(DshWpInfo.v_cjid);

                res = ElriVan.dsh_job_list.JOB_get_usage(job_index, ref usage);
                if (res < 0) {
                    OutLog(" !!!! usage がob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_usage = usage;
                DshWpInfo.set_usage(DshWpInfo.v_usage);

                res = ElriVan.dsh_job_list.JOB_get_location(job_index, ref location);
                if (res < 0) {
                    OutLog(" !!!! usage がob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_location = location;
                DshWpInfo.set_location(DshWpInfo.v_location);
                break;
            }

            // abort_flag stays at whatever value it had if every lookup succeeded.
            return abort_flag;
        }
        /// <summary>
        /// Builds a recipe from the job list: the body, then each parameter pair for index 0 to
        /// count-1, so a count of 0 gives an empty list. It registers the recipe under rcpid,
        /// displays it, then disposes it.
        /// </summary>
        public void setup_rcp_class(int job_index, String rcpid)
        {
            TRCP_INFO rcp_info = new CYVADOR.TRCP_INFO();

            IntPtr para = Marshal.AllocCoTaskMem(256);
            IntPtr valu = Marshal.AllocCoTaskMem(256);

            String body = "";

            ElriVan.dsh_job_list.JOB_get_rcpbody(job_index, ref body);
            rcp_info.rcpbody = body;

            int count = ElriVan.dsh_job_list.JOB_get_rcp_para_count(job_index);

            for (int index = 0; index < count; index++) {
                String name = "", value = "";

                ElriVan.dsh_job_list.JOB_get_rcp_para(job_index, index, ref name, ref value);
                rcp_info.add_para(name, value);
            }

            EngAPI.M_RCP.set(rcpid, rcp_info);
            disp_rcp_info.disp_TRCP_INFO(rcp_info);
            rcp_info.Dispose();
        }
        /// <summary>
        /// Registers a carrier under carid with exactly 25 slots taken from the job list, each
        /// added with sequence 0.
        /// </summary>
        public void setup_car_class(int job_index, String carid)
        {
            CYVADOR.TCAR_INFO car_info = new CYVADOR.TCAR_INFO();
            String location = "";
            String usage = "";

            ElriVan.dsh_job_list.JOB_get_location(job_index, ref location);
            ElriVan.dsh_job_list.JOB_get_usage(job_index, ref usage);

            int num_slot = 25;

            int my_slot = 0;
            String mid = "", substid = "", slotid = "";

            int my_sequence = 0;

            car_info.slot_count = 0;
            for (int index = 0; index < num_slot; index++) {
                int r = ElriVan.dsh_job_list.JOB_get_slot_info(job_index, index, ref my_slot, ref mid, ref substid, ref slotid);
                car_info.add_slot(my_slot, my_sequence, substid, mid, slotid);
            }
            CYVADOR.EngAPI.M_CAR.set(carid, car_info);
            car_info.Dispose();
        }
        /// <summary>
        /// Registers a carrier for each job in order. The first carrier ID lookup that fails shows
        /// a message box and stops; carriers already registered stay in place.
        /// </summary>
        public void setup_all_carid()
        {
            if (DshWpInfo.job_count <= 0)
                return;
            string carid = "";
            for (int index = 0; index < DshWpInfo.job_count; index++) {
                if (ElriVan.dsh_job_list.JOB_get_carid(index, ref carid) < 0) {
                    System.Windows.Forms.MessageBox.Show("  !! Host WP operation - ** Job List, carid setup error **");
                    return;
                }
                setup_car_class(index, carid);
            }
        }
        /// <summary>
        /// Builds a ProceedWithCarrier action for this carrier and port with four attributes:
        /// content map, usage, location and slot map. attr_part is reused and cleared after each
        /// add_attr.
        /// </summary>
        int send_S3F17_info_content(String carid)
        {
            int ei = 0;
            // Fills car_class from the stored carrier. A negative result returns -1 before any
            // request is built.
            ei = CYVADOR.EngAPI.M_CAR.get(carid, ref car_class);
            if (ei < 0) {
                OutLog("  !! S3F17 car info get error");
                return -1;
            }

            int i;
            CYVADOR.TCACT_INFO cact_info = new CYVADOR.TCACT_INFO(CYVADOR.class_CACT_TAB.CA_ProceedWithCarrier, carid, port);

            CYVADOR.TCACT_ATTR attr_part = new CYVADOR.TCACT_ATTR(CYVADOR.class_CACT_TAB.CA_ContentMap);
            attr_part.content_map = new CYVADOR.TCACT_CONTENT();
            i = 0;
            for (; i < car_class.slot_count; i++) {
                attr_part.content_map.add_content(car_class.slot_list[i].mid, car_class.slot_list[i].substid);
            }
            cact_info.add_attr(attr_part);
            attr_part.clear();

            
            attr_part.attr_index = CYVADOR.class_CACT_TAB.CA_Usage;	// usage
            attr_part.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(attr_part.attr_index);
            attr_part.usage = car_class.usage;
            cact_info.add_attr(attr_part);
            attr_part.clear();
            

            attr_part.attr_index = CYVADOR.class_CACT_TAB.CA_LocationID;	// location
            attr_part.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(attr_part.attr_index);
            attr_part.location = car_class.location;
            cact_info.add_attr(attr_part);
            attr_part.clear();

            attr_part.attr_index = CYVADOR.class_CACT_TAB.CA_SlotMap;
            attr_part.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(attr_part.attr_index);
            attr_part.slot_map = new CYVADOR.TCACT_SLOT_INFO();
            i = 0;
            // Slot IDs from every slot are joined end to end into one slot map string.
            for (; i < car_class.slot_count; i++) {
                attr_part.slot_map.slot += car_class.slot_list[i].slotid;
            }
            cact_info.add_attr(attr_part);

            attr_part.clear();
            
            
            CYVADOR.TCACT_ERR_INFO err_info = new CYVADOR.TCACT_ERR_INFO();
            CYVADOR.class_SendS3F17 host_wp = new CYVADOR.class_SendS3F17();
            // Returns 0 only if the send succeeds and the reply's CAACK is 0. A nonzero CAACK
            // becomes -1, and a send failure returns the send result as it is.
            ei = host_wp.SendS3F17_wait(cact_info, ref err_info);
            if (ei == 0) {
                if (err_info.caack != 0) {
                    OutLog("!! S3F17 response error caack=" + err_info.caack.ToString());
                    ei = -1;
                }
                err_info.Dispose();
            } else {
                OutLog("  !! S3F17-1 cmd_index = 0 send error");
            }

            car_class.Dispose();
            cact_info.Dispose();

            return ei;
        }
        /// <summary>
        /// Sends a ProceedWithCarrier action with no attributes. It needs carid to be registered,
        /// and returns -1 if no carrier record is found.
        /// </summary>
        int send_S3F17_info_proceed()
        {
            int ei = 0;
            CYVADOR.TCAR_INFO my_car = CYVADOR.EngAPI.M_CAR.get_TCAR_INFO(carid);
            if (my_car == null) {
                my_car = null;
                OutLog("  !! S3F17 car info get error");
                return -1;
            }

            CYVADOR.TCACT_INFO cact_info = new CYVADOR.TCACT_INFO(CYVADOR.class_CACT_TAB.CA_ProceedWithCarrier, carid, port);

            CYVADOR.class_SendS3F17 sendObj = new CYVADOR.class_SendS3F17();
            CYVADOR.TCACT_ERR_INFO err_info = new CYVADOR.TCACT_ERR_INFO();
            ei = sendObj.SendS3F17_wait(cact_info, ref err_info);
            // Same result rule as the content request: 0 on success, -1 for a nonzero CAACK,
            // otherwise the send result.
            if (ei == 0) {
                if (err_info.caack != 0) {
                    OutLog("!! S3F17 response error caack=" + err_info.caack.ToString());
                    ei = -1;
                }
                err_info.Dispose();
            } else {
                OutLog("  !! S3F17-2 cmd_index = 0 send error");
            }
            cact_info.Dispose();

            return ei;
        }
        /// <summary>
        /// Adds a newline and logs through the main form's OutLog.
        /// </summary>
        private void OutLog(String str)
        {
            formMain.fm.OutLog(str + "\n");
        }
    }
}
