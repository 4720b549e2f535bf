/*
 * Runs the main window of a demo front end for a GEM communication engine. It starts and stops the
 * engine as host or equipment side, enables and disables communication, opens one child form per
 * information area, and runs a WP scenario. Engine start checks the config files, registers
 * reserved variables and message IDs, sets the VID data format, starts polling and requests
 * Enable; engine stop undoes these steps in reverse order and saves the restore flags before
 * stopping the engine. The static enable and disable callbacks never touch controls; they send
 * window messages to h_main, and WndProc updates the lamps and buttons, the same path used for
 * engine log lines and WP lamp messages. The side, backup and restore selections are kept between
 * runs in small text files in the current directory.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Threading;
using System.Windows.Forms;
using CYVADOR;
using ElriVan;

namespace PrinoRix
{
	/// <summary>
	/// メインフォームクラス
	/// </summary>
	public partial class formMain : Form
	{
		/// <summary>
		/// These values match the cbSide item order (index 0 host, 1 equipment), so a combo index
		/// can be assigned straight to SIDE.
		/// </summary>
		public const int SIDE_HOST = 0;
		public const int SIDE_EQ = 1;

		/// <summary>
		/// A relative name, so it resolves against the current directory; save_side writes it on
		/// engine stop and on close, and read_side reads it at load.
		/// </summary>
		private const String side_file = "side.txt";
		/// <summary>
		/// Holds the cbBackup index; it is written only on close and read at load.
		/// </summary>
		private const string backup_file = "backup.txt";
		/// <summary>
		/// Holds twelve lines of restore flags; it is written on engine stop and read on engine
		/// start.
		/// </summary>
		private const string restore_file = "restore.txt";

		//   メインから子フォームへのﾒｯｾｰｼﾞ
		private const int WM_btn = 3500;
		/// <summary>
		/// Private message numbers from 3500 upward lie in the WM_USER range (0x0400 to 0x7FFF),
		/// which Windows leaves to the window class for its own messages.
		/// </summary>
		private const int WM_comm_state = 3501;   // 通信ｽﾃｰﾄの表示
		private const int WM_s6f11_count = 3502;
		private const int WM_s5f1_count = 3503;
		// WP ｽﾚｯﾄﾞから main (lamps, wm_msg test-app set) と monitor (sim-app set) へのﾒｯｾｰｼﾞ
		public const int WM_SET_PROC_NG = wm_msg.WM_proc_lamp, WM_SET_UNLOAD_NG = wm_msg.WM_unload_lamp, WM_DISP_STB_FLAG_STATE = wm_msg.WM_wp_end;
		/// <summary>
		/// These names and the WM_SET_* names above are aliases of wm_msg numbers, so a message
		/// sent under either name reaches the same WndProc case; WM_SET_PROC_NG, for example, is
		/// wm_msg.WM_proc_lamp and drives lampProc.
		/// </summary>
		public const int WM_DISP_CAR_IN = wm_msg.WM_dir, WM_DGV_STATE = wm_msg.WM_state, WM_DISP_PROC_COUNT = wm_msg.WM_wp_count, WM_DISP_CYCLE_TIME = wm_msg.WM_cycle_time;
		public const int WM_SET_PT_TXT = wm_msg.WM_txtPt, WM_SET_DOCK_TXT = wm_msg.WM_txtDock, WM_SET_WORK_TXT = wm_msg.WM_txtWork;
		//   実行ﾎﾞﾀﾝ
		private const int BTN_ENABLE = 0;
		/// <summary>
		/// These button codes travel as the WParam of WM_btn and pick the communication button that
		/// WndProc changes; an LParam of zero disables that button.
		/// </summary>
		private const int BTN_CANCEL = 1;
		private const int BTN_DISABLE = 2;

		/// <summary>
		/// The path is relative to the current directory, and the running check uses this file name
		/// without its extension as the process name.
		/// </summary>
		private const string LogMonEXE = @"..\logmon2\logmon2.exe";

		/// <summary>
		/// Captured once at load, so later changes of the current directory do not affect it.
		/// </summary>
		public string BASE_DIR;

		/// <summary>
		/// Set in formMain_Load, so other classes can reach the main form without being passed a
		/// reference.
		/// </summary>
		public static formMain fm;
		/// <summary>
		/// The window handle that the static callbacks send their messages to; it is valid only
		/// after formMain_Load has read Handle.
		/// </summary>
		public static IntPtr h_main;
		/// <summary>
		/// Copied from cbCeDisp once at load and returned by get_s6f11_disp_mode; later selections
		/// update ce_disp_mode instead.
		/// </summary>
		public static int disp_ce_mode;

		/// <summary>
		/// Overwritten from cbSide at load, at engine start and during setup; ck_host and ck_equip
		/// test this copy, not the combo.
		/// </summary>
		public int SIDE = SIDE_EQ;                 // 装置 or ﾎｽﾄ
        /// <summary>
        /// The cbBackup index, 0 or 1, passed to eng_class.start as its restore argument.
        /// </summary>
        public int restore_SW = 0;

        /// <summary>
        /// The initial cbCeDisp index; that combo lists the simple form at index 0 and the detailed
        /// form at index 1.
        /// </summary>
        public int OPT_S6F11_Log = 1;   // 1=詳細 0=簡易
        /// <summary>
        /// Copied into EngAPI.mleak_check_flag only at load, so a change after load has no effect.
        /// </summary>
        private int memory_leak_check_flag = 0;  // UIスレッドからリーク確認する(1 or 0)

		/// <summary>
		/// A single engine object kept for the form's lifetime; start and stop are called on it
		/// again for every engine run.
		/// </summary>
		public CYVADOR.EngAPI eng_class = new CYVADOR.EngAPI();

		/// <summary>
		/// Config and communication definition paths for each side, relative to the current
		/// directory; before starting the engine, btnStart_Click checks that both files of the
		/// chosen side exist.
		/// </summary>
		private String eq_cnf_file = @"..\cnf\equip.cnf";
		private String host_cnf_file = @"..\cnf\host.cnf";
		private String eq_comm_file = @"..\cnf\comm_EQ.def";
		private String host_comm_file = @"..\cnf\comm_h.def";

		public formHsmsState fhsms = null;

		/// <summary>
		/// start_poll runs after a successful start, and stop_poll runs on engine stop.
		/// </summary>
		public poll poll_class = new poll();

		/// <summary>
		/// Shared by the save and read helpers; each helper opens and closes its own stream, so no
		/// stream stays open between calls.
		/// </summary>
		private StreamWriter strmW = null;
		private StreamReader strmR = null;

		/// <summary>
		/// Holds the named mutex from check_multiple_app_start until close_app_mutex disposes it on
		/// close; while it is held, a second instance's check finds it taken.
		/// </summary>
		private Mutex app_mutex = null;   // mutex for app double start

		/// <summary>
		/// Set to 1 when another instance holds the mutex; btnStart_Click then returns at once, and
		/// closing skips the mutex and log form cleanup.
		/// </summary>
		private static int sys_err = 0;

		/// <summary>
		/// The next value btnS_Click hands to EngAPI.S1F13_send, cycling through 0, 1 and 2.
		/// </summary>
		private int s1f13_send = 0;             // s1f13_sendの有無
		/// <summary>
		/// Kept in step with cbBlock by its change handler; load selects index 0, so this 1 is
		/// replaced before get_send_mode is read.
		/// </summary>
		public int block_mode = 1;
		/// <summary>
		/// Tracks cbCeDisp through its change handler and is returned by get_ce_disp_mode.
		/// </summary>
		private int ce_disp_mode = 1;

        /// <summary>
        /// Static delegate instances passed to every Enable and Disable call, so the same objects
        /// stay referenced while the class is loaded.
        /// </summary>
        private static class_CALLBACK.CallbackDefault cback_enable = new class_CALLBACK.CallbackDefault(callback_enable);
		private static class_CALLBACK.CallbackDefault cback_disable = new class_CALLBACK.CallbackDefault(callback_disable);

		public formMain()
		{
			InitializeComponent();
		}

		#region フォームルーチン

		/// <summary>
		/// フォームロードイベント
		/// </summary>
		private void formMain_Load(object sender, EventArgs e)
		{
			fm = this;
			fm = this;
			// Publishes the form to class_formid and captures the window handle before any
			// callback can need h_main.
			PrinoRix.class_formid.fm = this;
			h_main = this.Handle;
			BASE_DIR = Environment.CurrentDirectory;

			this.Left = 0;
			this.Top = 0;
			btnStart.Focus();

			// Leaves only btnStart usable until the engine runs.
			btn_control(false);

			// read_side falls back to equipment when side.txt is missing, and its result goes to
			// both the combo and SIDE.
			SIDE = cbSide.SelectedIndex = read_side();

			EngAPI.mleak_check_flag = memory_leak_check_flag;
			cbBlock.SelectedIndex = 0;

			// Checked before the log form is created, so a second instance never opens a log
			// window; it only shows the message and waits to be closed.
			if (check_multiple_app_start())
			{
				MessageBox.Show("EngAPI APP二重起動です。\nｴﾝｼﾞﾝを起動できません。終了させてください。");
				sys_err = 1;
			}
			else
			{
				// The log form is created first because DshLog.init_log takes that form's window
				// handle as its output target.
				class_formid.fLog = new formLog();
				class_formid.fLog.fm = this;
				set_form_prop(class_formid.fLog);
				class_formid.fLog.tag = 0;
				class_formid.fLog.Show();
				//ログを作る
				DshLog.init_log(class_formid.fLog.Handle);

				// The designer gives the lamps Lime or Yellow; setting them to black here shows
				// every state as off until the engine reports otherwise.
				lampGEMconnection.BackColor = Color.Black;
				lampHSMS.BackColor = Color.Black; ;
				lampLoad.BackColor = Color.Black;
				lampProc.BackColor = Color.Black;
				lampUnload.BackColor = Color.Black;

				// Offsets the main form horizontally by the log form's width.
				this.Left = class_formid.fLog.Width;

				cbSide.SelectedIndex = SIDE;
				// read_backup returns 0 or 1, matching the two cbBackup items.
				cbBackup.SelectedIndex = read_backup();
				CYVADOR.HSMS.init_icode_name();
				// Selecting index 1 also fires cbCeDisp_SelectedIndexChanged, so both ce_disp_mode
				// and disp_ce_mode start at 1.
				cbCeDisp.SelectedIndex = OPT_S6F11_Log;
				disp_ce_mode = cbCeDisp.SelectedIndex;
				cbInfo.SelectedIndex = 0;
				formAckSet.restore_ack_list();

				this.Left = class_formid.fLog.Width;
				DshWpInfo.init_WP_state();

				OutLog("***** CyvaDor5 GEM Communication Engine  Demo Program Start *****");

				// Reuses the button handler to log product information and file time stamps.
				btnSN_Click(sender, e);
			}
		}

		/// <summary>
		/// フォーム終了イベント
		/// </summary>
		private void formMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			// btnStart is disabled while the engine runs, so closing is refused until
			// btnStop_Click has stopped the engine.
			if (btnStart.Enabled == false)
			{
				e.Cancel = true;
				MessageBox.Show("ｴﾝｼﾞﾝを停止してから終了してください。");
			}
			else
			{
				// With sys_err set, no mutex was acquired and no log form exists, so that cleanup
				// is skipped; the selections are still saved.
				if (sys_err == 0)
				{
					close_app_mutex();
					class_formid.fLog.tag = 2;
					class_formid.fLog.Close();
				}
                save_side();
                save_backup();
            }
		}

		/// <summary>
		/// フォームプロパティの設定
		/// </summary>
		public void set_form_prop(Form f)
		{
			f.Icon = this.Icon;
			f.MaximizeBox = false;
			f.FormBorderStyle = FormBorderStyle.FixedSingle;
		}

		/// <summary>
		/// ｴﾝｼﾞﾝ開始
		/// </summary>
		private void btnStart_Click(object sender, EventArgs e)
		{
			int rcnf = 0;
			String estr = "";

			// A second instance has no engine access, so the button does nothing.
			if (sys_err != 0)
				return;

			// The GC timer first runs every minute; control_enable_by_H_E later shortens it to one
			// second once the engine is up.
			timerGC.Interval = 60000;
			timerGC.Enabled = true;

			// Engine log lines arrive as wm_msg.WM_log messages carrying an ANSI string pointer in
			// WParam, and WndProc prints them.
			CYVADOR.EngAPI.set_log_handle(this.Handle, wm_msg.WM_log);

			SIDE = cbSide.SelectedIndex;

			CYVADOR.EngAPI.control_side = SIDE;

			// restore_SW becomes 0 or 1 from cbBackup and reaches the engine as its start
			// argument.
			restore_SW = cbBackup.SelectedIndex;
			// The return value is not used; a complete restore.txt replaces
			// class_backup.restore_flag, while a missing or short file leaves it unchanged.
			read_restore_flag();
			
			// Both files of the chosen side must exist; if one is missing, its path is shown,
			// start_abort runs and the engine is never started.
			if (SIDE == SIDE_HOST)
			{
				if (!File.Exists(host_cnf_file))
				{
					MessageBox.Show(" !! " + host_cnf_file + " not found");
					start_abort();
					return;
				}
				if (!File.Exists(host_comm_file))
				{
                    MessageBox.Show(" !! " + host_comm_file + " not found");
					start_abort();
					return;
				}

				rcnf = eng_class.start(host_cnf_file, host_comm_file, restore_SW, ref estr);
			}
			else
			{
                if ( !File.Exists(eq_cnf_file) )
                {
                    MessageBox.Show(" !! " + eq_cnf_file + " not found");
					start_abort();
					return;
                }
                
				if (!File.Exists(eq_comm_file))
				{
					MessageBox.Show(" !! " + eq_comm_file + " not found");
					start_abort();
					return;
				}

				rcnf = eng_class.start(eq_cnf_file, eq_comm_file, restore_SW, ref estr);
			}

			if (rcnf == 0)
			{
				// Registration runs after a successful start and before polling begins; on a
				// negative result the helper has already stopped the engine, so only the buttons
				// and timers are reset here.
				rcnf = setup_rsvd_var_and_rcv_messageID();
				if (rcnf < 0)
				{
					start_abort();
					OutLog("---- Engine Start Failed --------------------");
					return;
				}
				
				// Enables every control button, then disables the host-only ones when running as
				// equipment.
				control_enable_by_H_E();

				// Read a second time after registration, under the same rules as the first read.
				read_restore_flag();
				
				EngAPI.mdln_len_free = 1;

				// Worked example: index 0 (U4) gives a VID size of 4, while index 1 (U2), or -1
				// when nothing is selected, gives 2.
				int vid_size = cbFormat.SelectedIndex;
		                  // VID format
		                if( vid_size == 0 )
		                  vid_size = 4;
		                else
		                  vid_size = 2;

                class_DataFormat.setup_data_format(this, eng_class, vid_size);


				// Sets the engine's wait for a sent response to 5000 ms and logs that value.
				EngAPI.rsp_sent_wait_time = 5000;
				OutLog("  ** rsp_sent_wait_time = " + EngAPI.rsp_sent_wait_time.ToString() + " ms");

				poll_class.start_poll();

				// The buttons now show a pending Enable; the outcome arrives later through
				// callback_enable as WM_btn and WM_comm_state messages.
				btnEnable.Enabled = false;
				btnDisable.Enabled = true;
				btnCancel.Enabled = true;

				// Communication enabling starts automatically after a good start; its return value
				// is not checked here, unlike in btnEnable_Click.
				class_EnableComm.Enable(cback_enable, 111);
			}
			else
			{
				// Reached only when start itself failed; a registration failure returns earlier,
				// after the engine has already been stopped.
				eng_class.stop();
				btnStart.Enabled = true;
				btnStop.Enabled = false;
			}

			OutLog("");
			if (rcnf == 0)
				OutLog("---- Engine Started successfully ------------");
			else
				OutLog("---- Engine Start Failed --------------------");
		}

		/// <summary>
		/// Used when a config file is missing or registration fails: it stops both timers and
		/// returns the buttons to the stopped layout, with only btnStart enabled.
		/// </summary>
		private void start_abort()
		{
			timerGC.Enabled = false;
			timer_hsms.Enabled = false;
			btn_control(false);
		}

		/// <summary>
		/// 送信/受信ﾒｯｾｰｼﾞIDの登録
		/// </summary>
		private int setup_rsvd_var_and_rcv_messageID()
		{
			// Runs the steps in order, each only if the previous one returned 0: the job list
			// (host side only, and its failures are only logged), the reserved variables, then
			// message registration for the side. A negative result stops the engine before it is
			// returned; a positive one is passed back unchanged.
			int rtc;

			SIDE = cbSide.SelectedIndex;

			if (SIDE == SIDE_HOST)  //ﾎｽﾄ
			{
				setup_host_job_list();
			}

			rtc = class_SetRsvdVar.set_reserved_variable(this);

			if (rtc == 0)
			{
				rtc = SECS2_MsgReg.set_SECS2_msg(SIDE);
			}
			if (rtc < 0)
			{
				eng_class.stop();

				OutLog("---- Equipment Start Failed -----------------");
				OutLog("");
			}

            return rtc;
		}

		/// <summary>
		/// ｴﾝｼﾞﾝ制御用ﾎﾞﾀﾝの制御
		/// </summary>
		private void control_enable_by_H_E()
		{
			btn_control(true);

			SIDE = cbSide.SelectedIndex;

			// S3F17, port control, S2F41 and S2F49 stay available only on the host side.
			if (SIDE == SIDE_EQ)    // EQ
			{
				btnS3F17.Enabled = false;
				btnPort.Enabled = false;
				btnS2F41.Enabled = false;
				btnS2F49.Enabled = false;
			}
			else                //    ﾎｽﾄ
			{
				btnS3F17.Enabled = true;
				btnPort.Enabled = true;
				btnS2F41.Enabled = true;
				btnS2F49.Enabled = true;
			}

			// Final settings: timer_hsms polls HSMS_state every 50 ms, and timerGC collects every
			// second while the engine runs.
			timer_hsms.Interval = 1000;
			timer_hsms.Enabled = true;
			timer_hsms.Interval = 50;
			timer_hsms.Enabled = true;
			timerGC.Interval = 1000;
			timerGC.Enabled = true;

			btnEnable.Focus();
		}

		/// <summary>
		/// ｴﾝｼﾞﾝ停止
		/// </summary>
		private void btnStop_Click(object sender, EventArgs e)
		{
			// The timers stop first, so no HSMS poll or collection runs while the engine is being
			// torn down.
			timerGC.Enabled = false;
			timer_hsms.Enabled = false;

			// control_disable stops the WP, disables communication if it was enabled, and closes
			// child forms before polling stops.
			control_disable();

			poll_class.stop_poll();

			timer_hsms.Enabled = false;

			btnStop.Enabled = false;

            class_form_info.close_all_form();					// 開いている子フォームを閉じる

            // Saves the twelve restore flags to restore.txt ahead of eng_class.stop;
            // btnStart_Click reads them back on the next start.
            save_restore_flag();
            
            eng_class.stop();

			save_side();

			// Returns to the stopped layout, with only btnStart usable.
			btn_control(false);
			btnStart.Enabled = true;

			btnStart.Focus();

			OutLog("");
			OutLog("---- Engine Stopped -- ----------------------");
		}
       		
		/// <summary>
		/// 通信切断時の各ﾎﾞﾀﾝの制御
		/// </summary>
		private void control_disable()
		{
			// HSMSのﾗﾝﾌﾟを消灯
			lampHSMS.BackColor = Color.Black;

			// WPを停止 (ﾕｰｻﾞｰがWP停止を押せばもっと安全)
            btnWpStop_Click(null, null);

			// ﾕｰｻﾞｰがEnable 取消しを押していない場合
			if (btnEnable.Enabled == false)
			{
				// disableをｺｰﾙ
				class_EnableComm.Disable(cback_disable, 0);
				// This line runs only when the Disable call above ran; after btnDisable_Click or
				// btnCancel_Click, btnEnable is enabled again, so no second Disable is issued.
				OutLog(" disable communication");
			}

			// ﾎﾞﾀﾝの制御
			btn_control(false);
			// Start stays disabled and Stop enabled here; btnStop_Click, the caller, swaps them
			// after the engine has stopped.
			btnStart.Enabled = false;
			btnStop.Enabled = true;

			// ﾀｲﾏｰ制御
			timer_hsms.Enabled = false;
			timer2.Enabled = false;
			// 子ﾌｫｰﾑを閉じる
            class_form_info.close_all_form();		// 開いている子フォームを閉じる

			// GEM通信確立状態を表示
			lampGEMconnection.BackColor = Color.Black;
		}
		
		/// <summary>
		/// ALｱﾗｰﾑ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnAl_Click(object sender, EventArgs e)
		{
			// Every information button follows this pattern: a new form replaces the class_formid
			// reference, gets the shared icon and fixed border, and is shown, and its button is
			// disabled, so the button cannot open a second copy while it stays disabled.
			class_formid.fAL = new formAL();
			set_form_prop(class_formid.fAL);
			class_formid.fAL.Show();
			btnAl.Enabled = false;
            // Registering with class_form_info lets close_all_form close this form when
            // communication is disabled or the engine stops.
            class_form_info.set_form_info(class_form_info.FX_AL, class_formid.fAL);

		}

		/// <summary>
		/// CARｷｬﾘｱ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnCar_Click(object sender, EventArgs e)
		{
			class_formid.fCAR = new formCAR();
			set_form_prop(class_formid.fCAR);
			class_formid.fCAR.Show();
			btnCar.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_CAR, class_formid.fCAR);
		}

		/// <summary>
		/// CEｲﾍﾞﾝﾄ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnCe_Click(object sender, EventArgs e)
		{
			// set_form_prop is not called here, so this form keeps its own icon and border
			// settings.
			class_formid.fCE = new formCE();
			class_formid.fCE.Show();
			btnCe.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_CE, class_formid.fCE);
		}

		/// <summary>
		/// CJ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnCj_Click(object sender, EventArgs e)
		{
			class_formid.fCJ = new formCJ();
			set_form_prop(class_formid.fCJ);
			class_formid.fCJ.Show();
			btnCj.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_CJ, class_formid.fCJ);

		}

		/// <summary>
		/// DVデータ変数ボタン押下時
		/// </summary>
		private void btnDv_Click(object sender, EventArgs e)
		{
			class_formid.fDV = new formDV();
			set_form_prop(class_formid.fDV);
			class_formid.fDV.Show();
			btnDv.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_DV, class_formid.fDV);
		}

		/// <summary>
		/// EC装置定数ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnEc_Click(object sender, EventArgs e)
		{
			class_formid.fEC = new formEC();
			set_form_prop(class_formid.fEC);
			class_formid.fEC.Show();
			btnEc.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_EC, class_formid.fEC);
		}

		/// <summary>
		/// 変数ﾘﾐｯﾄ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnLimit_Click(object sender, EventArgs e)
		{
			class_formid.fLIMIT = new formLIMIT();
			set_form_prop(class_formid.fLIMIT);
			class_formid.fLIMIT.Show();
			btnLimit.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_LIMIT, class_formid.fLIMIT);
		}

		/// <summary>
		/// PP情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnPp_Click(object sender, EventArgs e)
		{
			class_formid.fPP = new formPP();
			set_form_prop(class_formid.fPP);
			class_formid.fPP.Show();
			btnPp.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_PP, class_formid.fPP);
		}

		/// <summary>
		/// FPP情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnFpp_Click(object sender, EventArgs e)
		{
			class_formid.fFPP = new formFPP();
			set_form_prop(class_formid.fFPP);
			class_formid.fFPP.Show();
			btnFpp.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_FPP, class_formid.fFPP);
		}

		/// <summary>
		/// PRJ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnPrj_Click(object sender, EventArgs e)
		{
			class_formid.fPRJ = new formPRJ();
			set_form_prop(class_formid.fPRJ);
			class_formid.fPRJ.Show();
			btnPrj.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_PRJ, class_formid.fPRJ);
		}

		/// <summary>
		/// RCPﾚｼﾋﾟ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnRcp_Click(object sender, EventArgs e)
		{
			class_formid.fRCP = new formRCP();
			set_form_prop(class_formid.fRCP);
			class_formid.fRCP.Show();
			btnRcp.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_RCP, class_formid.fRCP);
		}

		/// <summary>
		/// RPﾚﾎﾟｰﾄ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnRp_Click(object sender, EventArgs e)
		{
			class_formid.fRP = new formRP();
			set_form_prop(class_formid.fRP);
			class_formid.fRP.Show();
			btnRp.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_RP, class_formid.fRP);
		}

		/// <summary>
		/// ｽﾌﾟｰﾙ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnSpool_Click(object sender, EventArgs e)
		{
			class_formid.fSPOOL = new formSPOOL();
			set_form_prop(class_formid.fSPOOL);
			class_formid.fSPOOL.Show();
			btnSpool.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_SPOOL, class_formid.fSPOOL);
		}

		/// <summary>
		/// Substrate情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnSubst_Click(object sender, EventArgs e)
		{
			class_formid.fSUBST = new formSUBST();
			set_form_prop(class_formid.fSUBST);
			class_formid.fSUBST.Show();
			btnSubst.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_SUBST, class_formid.fSUBST);
		}

		/// <summary>
		/// SV情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnSv_Click(object sender, EventArgs e)
		{
			class_formid.fSV = new formSV();
			set_form_prop(class_formid.fSV);
			class_formid.fSV.Show();
			btnSv.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_SV, class_formid.fSV);

		}

		/// <summary>
		/// V変数ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnV_Click(object sender, EventArgs e)
		{
			// As with the CE form, set_form_prop is skipped, so this form keeps its own icon and
			// border.
			class_formid.fV = new formV();
			class_formid.fV.Show();
			btnV.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_V, class_formid.fV);
		}

		/// <summary>
		/// ﾄﾚｰｽ情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnTrace_Click(object sender, EventArgs e)
		{
			class_formid.fTRACE = new formTRACE();
			set_form_prop(class_formid.fTRACE);
			class_formid.fTRACE.Show();
			btnTrace.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_TRACE, class_formid.fTRACE);
		}

		/// <summary>
		/// 終了管理情報ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnTermMsg_Click(object sender, EventArgs e)
		{
			class_formid.fS10F1 = new formS10F1();
			set_form_prop(class_formid.fS10F1);
			btnTermMsg.Enabled = false;
			class_formid.fS10F1.Show();
            class_form_info.set_form_info(class_form_info.FX_TERM_MSG, class_formid.fS10F1);
		}

		/// <summary>
		/// ﾒｯｾｰｼﾞ送信ﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnMsgSend_Click(object sender, EventArgs e)
		{
			class_formid.fSendReq = new formSendReq();
			btnMsgSend.Enabled = false;

			set_form_prop(class_formid.fSendReq);
			class_formid.fSendReq.Show();
            class_form_info.set_form_info(class_form_info.FX_SEND_REQ, class_formid.fSendReq);
		}

		#endregion

		#region 通信制御

		/// <summary>
		/// Enableﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnEnable_Click(object sender, EventArgs e)
		{
			// A negative return means the request was refused and the buttons stay as they were;
			// otherwise the lamp turns yellow for pending, and callback_enable later turns it
			// green or black.
			int rtc = class_EnableComm.Enable(cback_enable, 111);
			OutLog("  enable() ei = " + rtc.ToString() + "\n");

			if (rtc >= 0)
			{
				btnEnable.Enabled = false;
				btnDisable.Enabled = true;
				btnCancel.Enabled = true;
				lampGEMconnection.BackColor = Color.Yellow;
			}
		}

		/// <summary>
		/// EnableComm::Enable発行時にｺｰﾙされるｺｰﾙﾊﾞｯｸﾌｧﾝｸｼｮﾝ
		/// </summary>
		private static int callback_enable(int end_status, uint upara)
		{
			// Being static, this method reaches the form only through messages to h_main, and
			// WndProc applies the lamp and button changes.
			DshLog.log("  ! enable callback() end_status = " + end_status.ToString() + "\n");

			if (end_status == 0)  // 正常終了時
			{
				// On success the lamp turns green and Cancel is disabled, while Disable stays
				// enabled from when Enable was requested.
				WinAPI.SendMessage(formMain.h_main, WM_comm_state, (IntPtr)1, 0);    // ｴﾝｼﾞﾝと通信が確立した場合
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_CANCEL, (IntPtr)0);
			}
			else
			{
				// On failure all three buttons return to their state before Enable, and the lamp
				// goes black.
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_ENABLE, (IntPtr)1);
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_DISABLE, (IntPtr)0);
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_CANCEL, (IntPtr)0);
				WinAPI.SendMessage(formMain.h_main, WM_comm_state, (IntPtr)0, 0);   // ｴﾝｼﾞﾝと通信が確立しなかった場合
			}

			return 0; //戻り値は無視される
		}

		/// <summary>
		/// Enable取消しﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnCancel_Click(object sender, EventArgs e)
		{
			// Cancels a pending Enable without waiting for a callback, and resets the buttons and
			// lamp directly.
			class_EnableComm.CancelEnable();
			btnEnable.Enabled = true;
			btnDisable.Enabled = false;
			btnCancel.Enabled = false;
			lampGEMconnection.BackColor = Color.Black;
		}

		/// <summary>
		/// 通信Disableﾎﾞﾀﾝ押下時
		/// </summary>
		private void btnDisable_Click(object sender, EventArgs e)
		{
			// Enable comes back here, not in callback_disable, which the engine stop also runs.
			class_EnableComm.Disable(cback_disable, 0);
			btnEnable.Enabled = true;
			btnCancel.Enabled = false;
			btnDisable.Enabled = false;
		}

		/// <summary>
		/// EnableComm::Disable発行時にｺｰﾙされるｺｰﾙﾊﾞｯｸﾌｧﾝｸｼｮﾝ
		/// </summary>
		private static int callback_disable(int end_status, uint upara)
		{
			// Success turns the lamp black; failure sets the lamp back to green and shows Enable
			// on and Disable off.
			DshLog.log("  ! disable callback() end_status = " + end_status.ToString() + "\n");

			//正常終了時
			if (end_status == 0)
			{
				WinAPI.SendMessage(formMain.h_main, WM_comm_state, (IntPtr)0, 0);

			}
			else
			{
				WinAPI.SendMessage(formMain.h_main, WM_comm_state, (IntPtr)1, 0);
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_ENABLE, (IntPtr)1);
				WinAPI.SendMessage(formMain.h_main, WM_btn, (IntPtr)BTN_DISABLE, (IntPtr)0);
			}

			return 0; //戻り値は無視される
		}

		#endregion

		#region 送受信制御

		public void reset_fhsms()
		{
			this.fhsms = null;
		}

		public int get_s6f11_disp_mode()
		{
			return disp_ce_mode;
		}

		private void btnAck_Click(object sender, EventArgs e)
		{
            class_formid.fAckSet = new formAckSet();
			set_form_prop(class_formid.fAckSet);
			btnAck.Enabled = false;
			class_formid.fAckSet.Show();
            class_form_info.set_form_info(class_form_info.FX_ACKSET, class_formid.fAckSet);
		}
		
        private void txtCommState_Click(object sender, EventArgs e)     // クリックしたらEQの通信状態表示ON
		{
			int rt;

			if (eng_class == null)
				return;

			// Reads the engine's GEM communication state and reports whether it equals
			// sim_const.ST_COMMUNICATING.
			rt = EngAPI.GEM_comm_state;
			OutLog("  EQ comm state = " + rt.ToString() + "\r\n");

			if (rt == sim_const.ST_COMMUNICATING)
				OutLog("--- 通信確立済み");
			else
				OutLog("--- 通信未確立");
		}

		private void btnS2F41_Click(object sender, EventArgs e)
		{
			class_formid.fS2F41 = new formS2F41();
			set_form_prop(class_formid.fS2F41);
			class_formid.fS2F41.Show();
			btnS2F41.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_S2F41, class_formid.fS2F41);
		}

		private void btnS2F49_Click(object sender, EventArgs e)
		{
			class_formid.fS2F49 = new formS2F49();
			set_form_prop(class_formid.fS2F49);
			class_formid.fS2F49.Show();
			btnS2F49.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_S2F49, class_formid.fS2F49);
		}
		
		private void btnS3F17_Click(object sender, EventArgs e)
		{
			class_formid.fS3F17 = new formS3F17();
			set_form_prop(class_formid.fS3F17);
			class_formid.fS3F17.Show();
			btnS3F17.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_S3F17, class_formid.fS3F17);
		}

		private void btnPort_Click(object sender, EventArgs e)
		{
			class_formid.fPORT = new formPort();
			set_form_prop(class_formid.fPORT);
			class_formid.fPORT.Show();
			btnPort.Enabled = false;
            class_form_info.set_form_info(class_form_info.FX_PORT, class_formid.fPORT);
		}

		/// <summary>
		/// Job_setup_job_list()のｺｰﾙ
		/// </summary>
		private void setup_host_job_list()
		{
			String fname;
			String estr = "";

			// A fixed path rooted at the current drive, not at the working directory; if the file
			// is missing, that is logged and the engine start continues without a job list.
			fname = @"\CyvaDor5\cnf\JobSche.txt";

			if (!File.Exists(fname))
			{
				OutLog("!!!! " + fname + " が見つかりません。準備してください");
				return;
			}

			OutLog("  * JobList setup\n");

			// A negative return logs the error text from estr, and setup still continues to the
			// reserved variables.
			if (dsh_job_list.JOB_setup_job_list(fname, ref estr) < 0)
			{
				OutLog("Job_setup_job_list() error " + estr + "\n");
				CrLf();
			}

			OutLog("  * JobList setup end\n");
		}

		/// <summary>
		/// 装置/ﾎｽﾄの選択結果を保存
		/// </summary>
		private void save_side()
		{
			String cuur_dir = Environment.CurrentDirectory;
			// Writes the combo index as bare text with no newline, for example 0 for host; -1 is
			// written when nothing is selected.
			strmW = new StreamWriter(side_file);
			String str = cbSide.SelectedIndex.ToString();
			strmW.Write(str);
			strmW.Close();
				
		}

		/// <summary>
		/// 前回の装置/ﾎｽﾄを読込む
		/// </summary>
		private int read_side()
		{
			String cuur_dir = Environment.CurrentDirectory;
			// Defaults to equipment when the file is missing or empty.
			SIDE = SIDE_EQ;

			if (File.Exists(side_file))
			{
				strmR = new StreamReader(side_file);

				String lin;

				if ((lin = strmR.ReadLine()) != null)
				{
					// A line holding only a NUL character is skipped; any other text must parse as
					// an integer, or Convert.ToInt32 throws.
					if (lin != "\0")
					{
						// Any non-zero value, including -1, maps to equipment; only 0 maps to
						// host.
						if (Convert.ToInt32(lin) != 0)
							SIDE = SIDE_EQ;
						else
							SIDE = SIDE_HOST;

						cbSide.SelectedIndex = SIDE;
					}
				}
				strmR.Close();
			}

			return SIDE;
		}

		/// <summary>
		/// 装置/ﾎｽﾄ情報
		/// </summary>
		public int get_side()
		{
			return SIDE;
		}

		/// <summary>
		/// ﾎｽﾄ
		/// </summary>
		public bool ck_host()
		{
			if (SIDE == SIDE_HOST)
				return true;

			return false;
		}
		/// <summary>
		/// 装置
		/// </summary>
		public bool ck_equip()
		{
			if (SIDE == SIDE_EQ)
				return true;

			return false;
		}

		private void save_backup()
		{
			strmW = new StreamWriter(backup_file);
			String str = cbBackup.SelectedIndex.ToString();
			strmW.Write(str);
			strmW.Close();
		}
		private int read_backup()
		{
			int val = 0;

			if (File.Exists(backup_file))
			{
				strmR = new StreamReader(backup_file);

				if (strmR == null)
					return val;

				// An empty file gives a null line, which passes the NUL test; Convert.ToInt32
				// returns 0 for null, so val stays 0.
				String lin = strmR.ReadLine();
				if (lin != "\0")
				{
					// Any non-zero value becomes 1, matching the two cbBackup items.
					if (Convert.ToInt32(lin) != 0)
                        val = 1;
				}
				strmR.Close();
			}
			return val;
		}
		private void save_restore_flag()
		{
			// Takes the current flags from class_backup and writes one integer per line;
			// read_restore_flag expects exactly this order of twelve lines: EC, SV, DV, RP, CE,
			// PP, FPP, RCP, PRJ, CJ, CAR, SUBST.
			class_backup.T_RESTORE_OPTION x = new class_backup.T_RESTORE_OPTION();
			class_backup.get_restore_flag(ref x);

			strmW = new StreamWriter(restore_file);

			strmW.WriteLine(x.EC_flag.ToString());
			strmW.WriteLine(x.SV_flag.ToString());
			strmW.WriteLine(x.DV_flag.ToString());
			strmW.WriteLine(x.RP_flag.ToString());
			strmW.WriteLine(x.CE_flag.ToString());
			strmW.WriteLine(x.PP_flag.ToString());
			strmW.WriteLine(x.FPP_flag.ToString());
			strmW.WriteLine(x.RCP_flag.ToString());
			strmW.WriteLine(x.PRJ_flag.ToString());
			strmW.WriteLine(x.CJ_flag.ToString());
			strmW.WriteLine(x.CAR_flag.ToString());
			strmW.WriteLine(x.SUBST_flag.ToString());

			strmW.Close();
		}

		private int read_restore_flag()
		{
			// Stays -1 unless all twelve lines are read.
			int rtc = -1;    // ファイルが見つからない

			class_backup.T_RESTORE_OPTION x= new class_backup.T_RESTORE_OPTION();
            
			if (File.Exists(restore_file))
			{
				strmR = new StreamReader(restore_file);
				String lin;

				// The loop body runs only once; each break on a missing line drops the partial
				// record, so class_backup.restore_flag changes only when the file is complete.
				// Int32.Parse throws on a line that is not a number.
				while (true)
				{
					if ((lin = strmR.ReadLine()) == null)
						break;
					x.EC_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.SV_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.DV_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.RP_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.CE_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.PP_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.FPP_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.RCP_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.PRJ_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.CJ_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.CAR_flag = Int32.Parse(lin);

					if ((lin = strmR.ReadLine()) == null)
						break;
					x.SUBST_flag = Int32.Parse(lin);
					rtc = 0;

					class_backup.restore_flag = x;
					break;
				}

				strmR.Close();
			}


			return rtc;
		}

		/// <summary>
		/// 既にﾌﾟﾛｸﾞﾗﾑが起動されているかどうかﾁｪｯｸ
		/// </summary>
		private bool check_multiple_app_start()
		{
			// Without a Global\ prefix the mutex name is scoped to the current session, so
			// instances in other sessions do not see each other.
			Mutex m = new Mutex(false, "CyvaDor5_APP_MUTEX");

			// A zero timeout turns the wait into a non-blocking test; false means another process
			// holds the mutex.
			if (m.WaitOne(TimeSpan.Zero, false) == false)
				return true;
			else
			{
				// 終了時まで保持する
				app_mutex = m;
				return false;
			}
		}

		/// <summary>
		/// 存在していれば省く
		/// </summary>
		private void close_app_mutex()
		{
			// Releases the handle held since load; setting the field to null makes a second call
			// do nothing.
			if (app_mutex != null)
			{
				app_mutex.Dispose();
				app_mutex = null;
			}
		}

		#endregion

		#region OutLog関係

		public void OutLog(String str)
		{
			// Appends a newline to every entry, so CrLf writes two.
			DshLog.log(str + "\n");
		}
		public void CrLf()
		{
			OutLog("\n");
		}

		/// <summary>
		/// 開いている子フォーム画面を強制的に全部閉じる
		/// </summary>
		private void close_child_window()
		{
			// Closes every child form whose class_formid reference is non-null; the references
			// themselves are left set.
			if (class_formid.fS10F1 != null)
				class_formid.fS10F1.Close();

			if (class_formid.fAL != null)
				class_formid.fAL.Close();

			if (class_formid.fCAR != null)
				class_formid.fCAR.Close();

			if (class_formid.fCE != null)
				class_formid.fCE.Close();

			if (class_formid.fCJ != null)
				class_formid.fCJ.Close();

			if (class_formid.fDV != null)
				class_formid.fDV.Close();

			if (class_formid.fEC != null)
				class_formid.fEC.Close();

			if (class_formid.fLIMIT != null)
				class_formid.fLIMIT.Close();

			if (class_formid.fPP != null)
				class_formid.fPP.Close();

			if (class_formid.fPRJ != null)
				class_formid.fPRJ.Close();

			if (class_formid.fRCP != null)
				class_formid.fRCP.Close();

			if (class_formid.fRP != null)
				class_formid.fRP.Close();

			if (class_formid.fSPOOL != null)
				class_formid.fSPOOL.Close();

			if (class_formid.fSUBST != null)
				class_formid.fSUBST.Close();

			if (class_formid.fSV != null)
				class_formid.fSV.Close();

			if (class_formid.fTRACE != null)
				class_formid.fTRACE.Close();

			if (class_formid.fV != null)
				class_formid.fV.Close();

            if (class_formid.fRestore != null)
                class_formid.fRestore.Close();
		}

		#endregion

		#region 共通関数

		/// <summary>
		/// ｴﾝｼﾞﾝ起動に伴なうﾎﾞﾀﾝ類のenable / disable
		/// </summary>
		private void btn_control(bool f)
		{
			// Start always takes the opposite of every other button: true gives the running layout
			// with Start off, and false gives the stopped layout with only Start on.
			btnStart.Enabled = !f;
			btnStop.Enabled = f;
			btnEnable.Enabled = f;
			btnDisable.Enabled = f;
			btnCancel.Enabled = f;
			//
			btnV.Enabled = f;
			btnEc.Enabled = f;
			btnSv.Enabled = f;
			btnDv.Enabled = f;
			btnCe.Enabled = f;
			btnRp.Enabled = f;
			btnAl.Enabled = f;
			btnPp.Enabled = f;
			btnFpp.Enabled = f;
			btnTrace.Enabled = f;
			btnSpool.Enabled = f;
			btnLimit.Enabled = f;
			btnCar.Enabled = f;
			btnPrj.Enabled = f;
			btnCj.Enabled = f;
			btnRcp.Enabled = f;
			btnTermMsg.Enabled = f;
			btnSubst.Enabled = f;
			btnS2F41.Enabled = f;
			btnS2F49.Enabled = f;
			btnS3F17.Enabled = f;
			btnPort.Enabled = f;
			btnRestore.Enabled = f;
			btnMsgSend.Enabled = f;
			btnAck.Enabled = f;

			//
			grbScienario.Enabled = f;
			// The WP buttons are set only when enabling; when disabling, the whole grbScienario
			// group is disabled, which blocks them whatever their own state.
			if (f) {
				btnWpStart.Enabled = true;
            
				btnWpStop.Enabled = false;
				btnLoadStop.Enabled = false;
	
				// Monitor stays disabled while a monitor form exists, so at most one monitor is
				// opened from here.
				if (class_wp_ope.f_monitor == null)
					btnMonitor.Enabled = true;
				else
					btnMonitor.Enabled = false;
			}
			
		}

		#endregion

		private void btnSN_Click(object sender, EventArgs e)
		{
			OutLog("");
			OutLog("----- 製品情報 --------------------------------");
			OutLog("");
			String S = EngAPI.engine_type;
			OutLog("     " + S);

			S = EngAPI.SN;
			OutLog("     S/N : " + S);
			OutLog("");
			OutLog("----- File Time Stamp -----");
			String dir = Environment.CurrentDirectory;
			String dir2 = Environment.SystemDirectory;

			OutLog("  Current Directory内");

			// Only these four files in the current directory are checked; each line shows the
			// file's last write time, or N/A if it is missing.
			disp_time_stamp(dir, "CyvaDor5-64.dll");
			disp_time_stamp(dir, "dshdr2-64.dll");
			disp_time_stamp(dir, "BelviRen-64.dll");
			disp_time_stamp(dir, "Eng5AppCsDemo64.exe");

			OutLog("");
		}

		private void disp_time_stamp(String dir, String fname)
		{
			DateTime tm;
			// Pads the name to 20 characters so the time stamps line up; a 15-character name, for
			// example, gets five spaces.
			String tmp = fname.PadRight(20, ' ');
			String path = dir + @"\" + fname;

			if (File.Exists(path))
			{
				tm = File.GetLastWriteTime(path);
				OutLog("     " + tmp + " : " + tm.ToString());
			}
			else
			{
				OutLog("     " + tmp + " : N/A");
			}
		}

		private void btnCkBackup_Click_1(object sender, EventArgs e)
		{
			// Passes both the index and the item text of cbInfo; load selects index 0, which is
			// ALL.
			int opt = cbInfo.SelectedIndex;
			class_ExamineBackupFile.ExamineBackupFile(this, opt, cbInfo.Items[cbInfo.SelectedIndex].ToString());
		}
		
		private void btnS_Click(object sender, EventArgs e)
		{
			// Hands the current value to the engine, then advances, so successive clicks set 0, 1,
			// 2, 0 and so on.
			EngAPI.S1F13_send = s1f13_send;
			OutLog(" s1f13_send set val=" + s1f13_send.ToString());

			s1f13_send++;

			if (s1f13_send > 2)
				s1f13_send = 0;
		}

		private void btnG_Click(object sender, EventArgs e)
		{
			// Resets the flag that btnTransaction_Click sets to 1, then logs the engine's current
			// S1F13_send value.
			HSMS.D_set_fpt_flag(0);
			int rt = EngAPI.S1F13_send;
			OutLog(" s1f13_send get val=" + rt.ToString());
		}

		[PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
		protected override void WndProc(ref Message m)
		{
			bool f;
			String msg;

			switch (m.Msg)
			{
				case wm_msg.WM_log:		// ｱﾌﾟﾘﾛｸﾞ出力
					// WParam points to an ANSI string from the engine, which is converted to a
					// managed string before it is logged.
					msg = Marshal.PtrToStringAnsi(m.WParam);
					OutLog(msg);
					break;

				case WM_btn:
					// An LParam of zero disables the chosen button and any other value enables it;
					// unknown WParam codes are ignored.
					f = true;
					if (m.LParam == (IntPtr)0)
						f = false;

				   switch( (int)m.WParam )
				   {
				   	  case BTN_ENABLE:
							  btnEnable.Enabled = f;
							  break;
					   case BTN_CANCEL:
							  btnCancel.Enabled = f;
							  break;
					   case BTN_DISABLE:
							  btnDisable.Enabled = f;
							  break;
				   }
				   break;

				case WM_comm_state:
			   	if (m.WParam == (IntPtr)0)	// 通信未確立
					{
						lampGEMconnection.BackColor = Color.Black;
					}
					else
					{
						// 通信確立時は緑色に表示する

						lampGEMconnection.BackColor = Color.Lime;
					}
					break;
					
				case wm_msg.WM_load_lamp:		// Load busy
					// The three WP lamps share one rule: a WParam of zero turns the lamp black,
					// and any other value turns it lime.
					if (m.WParam == IntPtr.Zero)
					{
						lampLoad.BackColor = Color.Black;
					}
					else
						lampLoad.BackColor = Color.Lime;
					break;
					
				case wm_msg.WM_proc_lamp:		// Process busy
					if (m.WParam == IntPtr.Zero)
					{
						lampProc.BackColor = Color.Black;
					}
					else
						lampProc.BackColor = Color.Lime;
					break;
					
				case wm_msg.WM_unload_lamp:		// Unload busy
					if (m.WParam == IntPtr.Zero)
					{
						lampUnload.BackColor = Color.Black;
					}
					else
						lampUnload.BackColor = Color.Lime;
					break;

				case wm_msg.WM_wp_end:		// WP終了予約完了
					// Stops the WP and offers Start again, the same steps btnWpStop_Click takes.
					class_wp_ope.stop_WP( this );
               btnWpStart.Enabled = true;
					btnWpStop.Enabled = false;
					break;
								
				default:
					break;
			}
			// Every message, handled or not, still goes on to the base handler.
			base.WndProc(ref m);
		}

		private void btnTransaction_Click(object sender, EventArgs e)
		{
			// Sets the flag that btnG_Click clears, then logs the six pending queue counts.
			HSMS.D_set_fpt_flag(1);

			OutLog("");
			OutLog("----- Incomplete Transaction on dshgemlib engine");

			int rt = MsgSendReq.any_send_req_queue();
			OutLog("    send request = " + rt.ToString());
			rt = MsgSendReq.any_recv_rsp_queue();
			OutLog("    recv response= " + rt.ToString());

			rt = MsgRecvReq.any_recv_req_queue();
			OutLog("    recv request = " + rt.ToString());
			rt = MsgRecvReq.any_send_rsp_queue();
			OutLog("    send response= " + rt.ToString());

			rt = MsgPassReq.any_pass_app_list_queue();
			OutLog("    msg for app-1= " + rt.ToString());

			rt = MsgRecvProc.any_proc_req_queue();
			OutLog("    proc req msg = " + rt.ToString());
		}

		private void btnDebug_Click(object sender, EventArgs e)
		{
		}

		private void cbBlock_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Index 0 is the non-blocking callback mode and index 1 the blocking wait mode, in
			// cbBlock's item order.
			block_mode = cbBlock.SelectedIndex;
		}

		public int get_send_mode()
		{
			return block_mode;
		}

		private void btnGC_Click(object sender, EventArgs e)
		{
			GC.Collect();
		}

		private void timer_hsms_Tick(object sender, EventArgs e)
		{
			// An HSMS_state of 0 lights the lamp, and any other value shows it as off.
			int rt = EngAPI.HSMS_state;

			if (rt == 0)
				lampHSMS.BackColor = Color.Lime;
			else
				lampHSMS.BackColor = Color.Black;
		}

		private void btnWpStart_Click(object sender, EventArgs e)
		{
			// End reservation is offered only on the equipment side.
			if (SIDE == SIDE_HOST) {
				btnLoadStop.Enabled = false;
			}
			else {
                btnLoadStop.Enabled = true;
			}
            
			btnWpStop.Enabled = true;
            btnWpStart.Enabled = false;
			
			class_wp_ope.start_WP( this );
		}

		private void btnWpStop_Click(object sender, EventArgs e)
		{
        	// control_disable also calls this handler with null arguments, so it must not use
        	// sender or e.
        	class_wp_ope.stop_WP( this );
			btnWpStart.Enabled = true;
			btnWpStop.Enabled = false;
		}

		private void btnLoadStop_Click(object sender, EventArgs e)
		{
			// Only requests the end; the WP stops when WM_wp_end arrives in WndProc.
			DshWpInfo.set_end_reservation();
			btnLoadStop.Enabled = false;
		}

		private void btnState_Click(object sender, EventArgs e)
		{
			OutLog("");
			OutLog("***** WP state *********************");
			OutLog("  load    state    : " + DshWpInfo.get_load_state().ToString());
			OutLog("  process state    : " + DshWpInfo.get_proc_state().ToString());
			OutLog("  unload state     : " + DshWpInfo.get_unload_state().ToString());
		}

		private void btnMonitor_Click(object sender, EventArgs e)
		{
			// class_wp_ope.start_WP と同じくﾓﾆﾀｰ画面を開く
			if (class_wp_ope.f_monitor == null)
			{
				class_wp_ope.f_monitor = new formMonitor();
				// The handle is kept in class_wp_ope, and Show(this) makes the main form the
				// owner, so the monitor stays above the main form and closes with it.
				class_wp_ope.h_monitor = class_wp_ope.f_monitor.Handle;
				set_form_prop(class_wp_ope.f_monitor);
				class_wp_ope.f_monitor.Show(this);
				class_form_info.set_form_info(class_form_info.FX_WP, class_wp_ope.f_monitor);
			}
			// Disabled in both branches, because a monitor form exists either way.
			btnMonitor.Enabled = false;
		}

		private void timer2_Tick(object sender, EventArgs e)
		{

		}

		private void cbCeDisp_SelectedIndexChanged(object sender, EventArgs e)
		{
			ce_disp_mode = cbCeDisp.SelectedIndex;
		}

		public int get_ce_disp_mode()
		{
			return ce_disp_mode;
		}

		private void btnFocusLog_Click(object sender, EventArgs e)
		{
			class_formid.fLog.Focus();
            this.Focus();

		}

		private void btnHSMSMon_Click(object sender, EventArgs e)
		{
			class_Network net = new class_Network();

			OutLog(" My Host Name = " + net.host_name);
			OutLog(" IP count     = " + net.ip_count);

			for (int i = 0; i < net.ip_count; i++)
			{
				OutLog("    ip = " + net.ip_list[i]);
			}

			// Needs at least one local address, and the first address becomes the monitor's
			// command-line argument.
			if (net.ip_count > 0)
			{
				// The running check compares process names only, so any process with the same file
				// name counts as running.
				if (Process.GetProcessesByName(Path.GetFileNameWithoutExtension(Path.GetFileName(LogMonEXE))).Length == 0)
				{
					Process.Start(LogMonEXE, net.ip_list[0]);
					OutLog(" ! logmon2.exeを起動しました。");
				}
				else
				{
					OutLog(" ! logmon2.exe は既に動作中です。");
				}
			}
			else
			{
				OutLog(" ! LogMon2.exeを起動できませんでした。");
			}
		}

		/// <summary>
		/// Trid情報を取得する
		/// </summary>
		private void btnFreeTrid_Click(object sender, EventArgs e)
		{
			int free = 0;

			// Logs two counters from two layers: the free trid count from D_GetDebugInfo with code
			// 1, then the engine's free MGR_TAB entries.
			HSMS.D_GetDebugInfo( 1 , ref free );
			OutLog("----- dshdr2 :  free trid    = " + free.ToString() );

			free = EngAPI.M_TMGR_S.free_count;
        	OutLog("----- cyvador5:  free MGR_TAB = " + free.ToString() );	
        }

        /// <summary>
		/// BKUP情報復元設定表示
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnRestore_Click(object sender, EventArgs e)
		{
			class_formid.fRestore = new formRestore();
            // fm is set so the restore form can reach this form; like the CE and V forms, it gets
            // no set_form_prop.
            class_formid.fRestore.fm = this;
			class_formid.fRestore.Show();
            class_form_info.set_form_info(class_form_info.FX_RESTORE, class_formid.fRestore);
			btnRestore.Enabled = false;
		}

		private void btnGetMemBusyCount_Click(object sender, EventArgs e)
		{
			int v = DSH_Malloc.malloc_busy_count;
			OutLog("** malloc mem busy count = " + v.ToString());
		}

        private void btnS9FxBtn_Click(object sender, EventArgs e)
        {
            class_formid.f_s9fx = new form_S9Fx();
            btnS9FxBtn.Enabled = false;
            set_form_prop(class_formid.f_s9fx);
            class_formid.f_s9fx.Show();
            class_form_info.set_form_info(class_form_info.FX_S9Fx, class_formid.f_s9fx);
        }

        private void btnToPtr64_Click(object sender, EventArgs e)
        {
            DSHMSG msg;

            // Builds a test message with stream 12, function 34 and a 6-byte body in unmanaged
            // memory, converts it through HSMS.dsh_to_ptr, and copies the first 32 bytes of the
            // result back for inspection.
            msg = new DSHMSG();
            msg.stream = 12;
            msg.function = 34;
            IntPtr ptr = Marshal.AllocCoTaskMem(100);
            byte[] img = new byte[] { 0,1,2,3,4,5 };
            Marshal.Copy(img, 0, ptr, 6);
            msg.length = 6;
            msg.buffer = ptr;

            IntPtr msg_ptr = HSMS.dsh_to_ptr(ref msg);

            byte[] buf = new byte[100];
            Marshal.Copy(msg_ptr, buf, 0, 32);

            byte[] x = new byte[10];
            x[0] = buf[0];
            x[1] = buf[1];
        }

        private void btnEng5Info_Click(object sender, EventArgs e)
        {
            // Logs the same queue counts as btnTransaction_Click, in a different order and without
            // touching the flag.
            int Count =  MsgPassReq.any_pass_app_list_queue();
            OutLog("  class_MsgPassReq.cs   : pass_app_list  = " + Count.ToString());

            Count = MsgRecvReq.any_recv_req_queue();
            OutLog("  class_MsgRecvReq.cs   : recv_req_queue = " + Count.ToString());

            Count = MsgRecvProc.any_proc_req_queue();
            OutLog("  class_MsgRecvProc.cs  : proc_req_queue = " + Count.ToString());
       
            Count = MsgSendReq.any_send_req_queue();
            OutLog("  class_MsgSendPri.cs   : send_req_queue = " + Count.ToString());

            Count = MsgSendReq.any_recv_rsp_queue();
            OutLog("  class_MsgSendPri.cs   : recv_rsp_queue = " + Count.ToString());

            OutLog("");
        }

        private void timerGC_Tick(object sender, EventArgs e)
        {
            // Toggling Enabled restarts the countdown, so the next collection comes a full
            // interval after this one ends.
            timerGC.Enabled = false;
            GC.Collect();
            timerGC.Enabled = true;

        }

        private void timer1_Tick(object sender, EventArgs e)
        {

        }

        private void btnDshdr2Check_Click(object sender, EventArgs e)
        {
           HSMS.D_SetDshdr2Test(1);
        }

    }
}
