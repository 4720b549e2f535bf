/*
 * Shows a live operator monitor for the equipment simulation and lets the operator switch the SECS
 * control and access modes. Other code drives the display by sending custom wm_msg messages to
 * this form's handle. WndProc reads each message's WParam/LParam as an integer or as a pointer to
 * an ANSI string, then updates a text box, a label or a button's enabled state. The ONLINE,
 * OFFLINE, AUTO and MANUAL handlers update the shared DshWpInfo state and write status variables
 * through EngAPI.M_SV. They then message this form to refresh the display and send S1F17, S1F15 or
 * S3F27, whose static callbacks only log the reply. Load publishes the form as
 * DshWpInfo.wp_monitor, and FormClosing withdraws it.
 */
using System;
using System.Windows.Forms;

using CYVADOR;

namespace PrinoRix
{
	public class formMonitor : System.Windows.Forms.Form
	{
		/// <summary>
		/// Assigned from formMain.fm in Load; read there to place this window beside the main form.
		/// </summary>
		public formMain		fm;
		/// <summary>
		/// Static, so it is shared by every monitor instance; send_s3f27 replaces it with a fresh
		/// TACCESS_ERR_INFO on each call.
		/// </summary>
		private static TACCESS_ERR_INFO einfoa;
		public int load_port=1;

		internal System.Windows.Forms.Label Label9;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Label Label4;
		internal System.Windows.Forms.TextBox txtNote;
		internal System.Windows.Forms.Button btnTMsg;
		internal System.Windows.Forms.Button btnAuto;
		internal System.Windows.Forms.Button btnRemote;
		internal System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.Label labFw21;
		internal System.Windows.Forms.Label labFw11;
		internal System.Windows.Forms.Label labFw22;
		internal System.Windows.Forms.Label labFw12;
		internal System.Windows.Forms.Label txtPt2;
		internal System.Windows.Forms.Label txtPt1;
		internal System.Windows.Forms.Label txtDock2;
		internal System.Windows.Forms.Label txtDock1;
		internal System.Windows.Forms.Label txtWork;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Button btnManual;
		internal System.Windows.Forms.Button btnLocal;
		internal System.Windows.Forms.Button btnOffline;
		internal System.Windows.Forms.Button btnUnload;
		internal System.Windows.Forms.Button btnOnline;
		internal System.Windows.Forms.Button btnCloseFoup;
		internal System.Windows.Forms.Button btnLoad2;
		internal System.Windows.Forms.Button btnProcEnd;
		internal System.Windows.Forms.Button btnLoad1;
		internal System.Windows.Forms.Button btnLoadEnd;
		internal System.Windows.Forms.Button btnVerifyId;
		internal System.Windows.Forms.Button btnOpenFoup;
		internal System.Windows.Forms.Button btnSlotMap;
		internal System.Windows.Forms.Button btnProcStart;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.TextBox txtAlarm;
		internal System.Windows.Forms.Label label23;
		internal System.Windows.Forms.Label label22;
		internal System.Windows.Forms.TextBox txtAcc;
		internal System.Windows.Forms.TextBox txtControl;
		internal System.Windows.Forms.TextBox txtCjId;
		internal System.Windows.Forms.TextBox txtLocation;
		internal System.Windows.Forms.TextBox txtUsage;
		internal System.Windows.Forms.TextBox txtPrjId;
		internal System.Windows.Forms.TextBox txtPPID;
		internal System.Windows.Forms.ComboBox cbCarId;
		internal System.Windows.Forms.Label label19;
		internal System.Windows.Forms.Label label18;
		internal System.Windows.Forms.Label label16;
		internal System.Windows.Forms.Label label15;
		internal System.Windows.Forms.Label label14;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Label label20;
		internal System.Windows.Forms.Label label21;
		internal System.Windows.Forms.Label label17;
		internal System.Windows.Forms.TextBox txtTMsg;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.TextBox txtCTime;
		internal System.Windows.Forms.Button btnReset;

		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Only builds the controls; registration with DshWpInfo waits for the Load event.
		/// </summary>
		public formMonitor()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		private void formEqSim_Load(object sender, System.EventArgs e)
		{
			this.Top = 0;
			fm = formMain.fm;
			// Puts the window's left edge at the main form's right edge, so the two sit side by
			// side.
			this.Left = fm.Left+fm.Width ;

			// From here on, other code can reach this form through DshWpInfo.wp_monitor;
			// FormClosing sets it back to null.
			DshWpInfo.wp_monitor=this;
			DshWpInfo.set_monitor_state(DshWpInfo.SOPE_IDLE);
			init_set();

			// dir 0 with ptn 1 blanks the two port-1 arrow labels.
			disp_car_direction(0, 1);
		}

		/// <summary>
		/// Disables the mode and step buttons and seeds the carrier list with three fixed IDs.
		/// WM_carid later selects by index, so only 0 to 2 are valid; any other index makes
		/// SelectedIndex throw ArgumentOutOfRangeException.
		/// </summary>
		private void init_set()
		{
			btn_control(false);

			cbCarId.Items.Clear();
			cbCarId.Items.Add("CARID_01");
			cbCarId.Items.Add("CARID_02");
			cbCarId.Items.Add("CARID_03");
			cbCarId.SelectedIndex=0;

			txtAlarm.Text="";
			txtTMsg.Text="";
		}
		/// <summary>
		/// Undoes the registrations made in Load and sets the monitor state to inactive. It also
		/// re-enables the main form's Monitor button so another monitor can be opened; after this,
		/// senders find wp_monitor null.
		/// </summary>
		private void formEqSim_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			DshWpInfo.set_monitor_state(DshWpInfo.SOPE_INACTIVE);
			class_wp_ope.f_monitor=null;
			formMain.fm.btnMonitor.Enabled=true;

			DshWpInfo.wp_monitor=null;
			class_wp_ope.f_monitor=null;
			class_form_info.reset_form_info(class_form_info.FX_WP);

		}
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Static so the static SECS callbacks can use it; adds a newline and hands the text to the
		/// main form's log.
		/// </summary>
		private static void OutLog(string str)
		{
			formMain.fm.OutLog(str+"\n");
		}
		private static void Sleep(int t)
		{
			System.Threading.Thread.Sleep( t );
		}
		/// <summary>
		/// Switches the mode and process-step buttons as one group; btnCloseFoup is not in the
		/// group, so it keeps its state.
		/// </summary>
		private void btn_control(bool f)
		{
			btnOnline.Enabled	=f;
			btnOffline.Enabled	=f;
			btnRemote.Enabled	=f;
			btnLocal.Enabled	=f;
			btnAuto.Enabled		=f;
			btnManual.Enabled	=f;
			
			btnProcStart.Enabled =f;
			btnLoad1.Enabled	=f;
			btnLoad2.Enabled	=f;
			btnUnload.Enabled	=f;
			btnLoadEnd.Enabled	=f;
			btnVerifyId.Enabled	=f;
			btnSlotMap.Enabled	=f;
			btnProcStart.Enabled=f;
			btnProcEnd.Enabled	=f;
			btnUnload.Enabled	=f;
			btnOpenFoup.Enabled	=f;
		}

		/// <summary>
		/// Example: "IDLE" is logged as "-- IDLE --" and shown in txtNote.
		/// </summary>
		private void disp_state(string str)
		{
			OutLog("-- "+str+" --");
			txtNote.Text=str;
		}

		/// <summary>
		/// ptn picks the port: 1 uses labFw11/labFw12 and 2 uses labFw21/labFw22. dir 0 blanks
		/// them, 1 shows ▲ and any other value shows ▼. Any ptn other than 1 or 2 blanks all four
		/// labels. Example: dir=2, ptn=2 puts ▼ in labFw21 and labFw22 and leaves port 1 untouched.
		/// </summary>
		private void disp_car_direction(int dir, int ptn)
		{
			if (ptn==1) {
				if (dir==0) { 
					labFw11.Text="";
					labFw12.Text="";
				}
				else if (dir==1) {
					labFw11.Text="▲";		// 03-30
					labFw12.Text="▲";		// 03-30
				}
				else {  // dir=2
					labFw11.Text="▼";		// 03-30
					labFw12.Text="▼";		// 03-30
				}
			}
			else if (ptn==2) {
				if (dir==0) { 
					labFw21.Text="";
					labFw22.Text="";
				}
				else if (dir==1) {
					labFw21.Text="▲";		// 03-30
					labFw22.Text="▲";		// 03-30
				}
				else {  // dir=2
					labFw21.Text="▼";		// 03-30
					labFw22.Text="▼";		// 03-30
				}
			}
			else {
				labFw11.Text="";
				labFw12.Text="";
				labFw21.Text="";
				labFw22.Text="";
			}
		}

		/// <summary>
		/// Runs on the UI thread, so other code updates controls by messaging this handle rather
		/// than touching them directly. String payloads are read at once with PtrToStringAnsi, so
		/// the sender's buffer must stay valid until the message is handled. That holds for
		/// SendMessage, which blocks until the message is processed.
		/// </summary>
		[System.Security.Permissions.PermissionSet (System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc( ref Message m )
		{
			string	ss;
			int i,k;

			switch(m.Msg)
			{
				case wm_msg.WM_init:
					btn_control(false);
					disp_car_direction(0,1);
					break;
				case wm_msg.WM_dir:
					// WParam carries the direction and LParam the port pattern, passed straight to
					// disp_car_direction.
					k=(int)m.WParam; 
					disp_car_direction(k, (int)m.LParam);
					break;
				case wm_msg.WM_proc_info:
					break;
				case wm_msg.WM_carid:
					// Index into the three items added by init_set.
					i =(int)m.WParam; 
					cbCarId.SelectedIndex=i;	
					break;
				case wm_msg.WM_rcpid:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtPPID.Text=ss;
					break;
				case wm_msg.WM_prjid:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtPrjId.Text=ss;
					break;
				case wm_msg.WM_cjid:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtCjId.Text=ss;
					break;
				case wm_msg.WM_usage:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtUsage.Text=ss;
					break;
				case wm_msg.WM_location:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtLocation.Text=ss;
					break;
				case wm_msg.WM_control:
					i =(int)m.WParam; 
					set_control_mode(i);	
					break;
				case wm_msg.WM_access:
					i =(int)m.WParam; 
					set_access_mode(i);	
					break;
				case wm_msg.WM_term_msg:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtTMsg.Text=ss;
					break;
				case wm_msg.WM_alarm:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtAlarm.Text=ss;
					break;
				case wm_msg.WM_state:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);	// 05-7-14
					txtNote.Text=ss;
					// Every state text also sounds a beep.
					Console.Beep();
					break;
				case wm_msg.WM_cycle_time:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);	// 05-7-14
					txtCTime.Text=ss;
					break;
				case wm_msg.WM_wp_count:
					i =(int)m.WParam; 
					txtCount.Text=i.ToString();
					break;
				case wm_msg.WM_btnLoad:
					i =(int)m.WParam; 
					// 1 or 2 enables only that port's load button and leaves the other as it is;
					// any other value disables both.
					if (i==1) btnLoad1.Enabled=true;
					else if (i==2) btnLoad2.Enabled=true;
					else { 
						btnLoad1.Enabled=false;
						btnLoad2.Enabled=false;
					}
					break;
				case wm_msg.WM_btnLoadEnd:
					btnLoadEnd.Enabled=true;
					break;
				case wm_msg.WM_btnVerifyId:
					btnVerifyId.Enabled=true;
					break;
				case wm_msg.WM_btnOpenFoup:
					btnOpenFoup.Enabled=true;
					break;
				case wm_msg.WM_btnSlotMap:
					btnSlotMap.Enabled=true;
					break;
				case wm_msg.WM_btnProcStart:
					btnProcStart.Enabled=true;
					break;
				case wm_msg.WM_btnProcEnd:
					btnProcEnd.Enabled=true;
					break;
				case wm_msg.WM_btnCloseFoup:
					btnCloseFoup.Enabled=true;
					break;
				case wm_msg.WM_btnUnload:
					btnUnload.Enabled=true;
					break;
				case wm_msg.WM_btnResetAll:
					// Disables the ten process-step buttons but leaves the mode buttons alone.
					disable_all_btn();
					break;
		        case wm_msg.WM_txtPt:
					i =(int)m.LParam; 
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					// Both port labels are blanked first, so at most one shows text. Example:
					// LParam 2 with "READY" blanks txtPt1 and shows "READY" in txtPt2; any LParam
					// other than 1 or 2 leaves both blank.
					txtPt1.Text="";txtPt2.Text="";
		            if      (i==1) txtPt1.Text=ss;
					else if (i==2) txtPt2.Text=ss;
					break;
		        case wm_msg.WM_txtDock:
					i =(int)m.LParam; 
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtDock1.Text="";txtDock2.Text="";
		            if      (i==1) txtDock1.Text=ss;
					else if (i==2) txtDock2.Text=ss;
					break;
		        case wm_msg.WM_txtWork:
					ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam);
					txtWork.Text=ss;
					break;
				default:
					break;
			}
			// Every message, handled or not, still goes to the base form so normal window
			// behaviour continues.
			base.WndProc(ref m);
		}

		/// <summary>
		/// Unlike btn_control(false), this includes btnCloseFoup and excludes the ONLINE, OFFLINE,
		/// REMOTE, LOCAL, AUTO and MANUAL buttons.
		/// </summary>
		private void disable_all_btn()
		{
			btnLoad1.Enabled=false;
			btnLoad2.Enabled=false;
			btnLoadEnd.Enabled=false;
			btnVerifyId.Enabled=false;
			btnOpenFoup.Enabled=false;
			btnSlotMap.Enabled=false;
			btnProcStart.Enabled=false;
			btnProcEnd.Enabled=false;
			btnCloseFoup.Enabled=false;
			btnUnload.Enabled=false;
		}
		/// <summary>
		/// 0 (offline) leaves only ONLINE enabled and blanks the access text. 1 (online, local)
		/// enables OFFLINE and REMOTE. 2 (online, remote) enables OFFLINE and LOCAL. Any other
		/// value changes nothing.
		/// </summary>
		private void set_control_mode(int mode)
		{
			switch (mode) {
				case 0:
					btnOnline.Enabled	=true;
					btnOffline.Enabled	=false;

					btnLocal.Enabled	=false;
					btnRemote.Enabled	=false;

					txtControl.Text="OFFLINE";
					txtAcc.Text=" -- ";
					break;
				case 1:
					btnOnline.Enabled	=false;
					btnOffline.Enabled	=true;

					btnLocal.Enabled	=false;
					btnRemote.Enabled	=true;

					txtControl.Text="ONLINE, LOCAL";
					break;
				case 2:
					btnOnline.Enabled	=false;
					btnOffline.Enabled	=true;

					btnLocal.Enabled	=true;
					btnRemote.Enabled	=false;

					txtControl.Text="ONLINE, REMOTE";
					break;
			}
		}
		/// <summary>
		/// 0 shows MANUAL and enables only AUTO; 1 shows AUTO and enables only MANUAL; other values
		/// are ignored.
		/// </summary>
		private void set_access_mode(int mode)
		{
			switch (mode) {
				case 0:
					btnAuto.Enabled	=true;
					btnManual.Enabled	=false;
					txtAcc.Text="MANUAL";
					break;
				case 1:
					btnAuto.Enabled	=false;
					btnManual.Enabled	=true;
					txtAcc.Text="AUTO";
					break;
			}
		}

		// SECS online
		private void btnOnline_Click(object sender, System.EventArgs e)
		{
			int	d;
			d=1;

			DshWpInfo.set_control_mode(d);

			EngAPI.M_SV.set_value(8194u, d);

			// SendMessage dispatches synchronously through WndProc. The display therefore shows
			// "ONLINE, LOCAL" before S1F17 is sent, through the same path other senders use.
			WinAPI.SendMessage(this.Handle, wm_msg.WM_control, d, 0);

			// S1F17 reqOnLine ---
			class_SendS1F17 so = new class_SendS1F17();
			int ei = so.SendS1F17(cback_s1f17,117);
			DshLog.log ("  s1f17_send() ei = "+ei.ToString()+"\n");

		}

		/// <summary>
		/// Held in a static field so the delegate object stays referenced while the send is
		/// pending.
		/// </summary>
		private static class_CALLBACK.callback_S1F18 cback_s1f17 = new class_CALLBACK.callback_S1F18(callback_s1f17);
		private static int callback_s1f17(int end_status, int onlack, uint upara)
		{
			DshLog.log ("  ! s1f17_send callback  end_status = " + end_status.ToString()+"\n");
			DshLog.log ("    onlack = "     + onlack.ToString()+"\n");
			return 0;
		}

		/// <summary>
		/// Lets other code set any control mode. It sends no S1F15 or S1F17 and only logs when
		/// set_value returns a negative code. mode is narrowed to ushort, so 2 stays 2 while -1
		/// would become 65535.
		/// </summary>
		public  void change_control(int mode)
		{
			DshWpInfo.set_control_mode(mode);

			ushort		d = (ushort)mode;

			int i = EngAPI.M_SV.set_value(8194u, d);
			if (i<0) {
				OutLog( "  !! SV_ControlState change fail. ei="+i.ToString() );
			}

			WinAPI.SendMessage(this.Handle, wm_msg.WM_control, mode, 0);
		}

		// SECS offline
		private void btnOffline_Click(object sender, System.EventArgs e)
		{
			ushort		d=0;

			DshWpInfo.set_control_mode(d);

			// Writes the same status variable as ONLINE, here with 0; a negative return is logged,
			// and the display update and S1F15 still go ahead.
			int i = EngAPI.M_SV.set_value(8194u, d);

			if (i<0) {
				OutLog( "  !! SV_ControlState change fail. ei="+i.ToString() );
			}

			WinAPI.SendMessage(this.Handle, wm_msg.WM_control, d, 0);

			// S1F15 reqOffLine ---
			class_SendS1F15 so = new class_SendS1F15();
			i = so.SendS1F15(cback_s1f15,115);
			DshLog.log ("  s1f15_send() ei = "+i.ToString()+"\n");
		}
		private static class_CALLBACK.callback_S1F16 cback_s1f15 = new class_CALLBACK.callback_S1F16(callback_s1f15);
		private static int callback_s1f15(int end_status, int oflack, uint upara)
		{
			DshLog.log ("  ! send_s1f15 callback() end_status = " + end_status.ToString()+"\n");
			DshLog.log ("    oflack = "     + oflack.ToString()+"\n");
			return 0;
		}

		// Access AUTO
		private void btnAuto_Click(object sender, System.EventArgs e)
		{
			byte	d;
			d=1;

			DshWpInfo.set_access_mode(d);

			// The same value goes to status variable 8221u and then 8222u. Each failure is logged
			// separately, and the second write is attempted even if the first fails.
			int i = EngAPI.M_SV.set_value(8221u, d);

			if (i<0) {
				OutLog( "  !! SV_Access1Mode change fail. ei="+i.ToString() );
			}
			i = EngAPI.M_SV.set_value(8222u, d);
			if (i<0) {
				OutLog( "  !! SV_Access2Mode change fail. ei="+i.ToString() );
			}

			// Dispatches WM_access synchronously, so set_access_mode(1) shows "AUTO" before S3F27
			// is sent.
			WinAPI.SendMessage(this.Handle, wm_msg.WM_access, d, 0);

			// S3F27
			send_s3f27();
		}

		// Access MANUAL
		private void btnManual_Click(object sender, System.EventArgs e)
		{
			byte	d;
			d=0;

			// Mirrors btnAuto_Click with 0, which set_access_mode shows as "MANUAL".
			DshWpInfo.set_access_mode(d);

			int i = EngAPI.M_SV.set_value(8221u, d);
			if (i<0) {
				OutLog( "  !! SV_Access1Mode change fail. ei="+i.ToString() );
			}
			i = EngAPI.M_SV.set_value(8222u, d);
			if (i<0) {
				OutLog( "  !! SV_Access2Mode change fail. ei="+i.ToString() );
			}

			WinAPI.SendMessage(this.Handle, wm_msg.WM_access, d, 0);

			// S3F27
			send_s3f27();
		}

		// S3F27 
		private void send_s3f27()
		{
			// Reads the access mode back from DshWpInfo, so the click handlers must store it there
			// before calling this method.
			TACCESS_INFO so = new TACCESS_INFO(DshWpInfo.get_access_mode());
			so.port+=1;
			so.port+=2;
			einfoa = new TACCESS_ERR_INFO();
			class_SendS3F27 sc = new class_SendS3F27();

			int ei = sc.SendS3F27(so, cback_s3f27,327);
			DshLog.log ("  s3f27_send() ei = "+ei.ToString()+"\n");
		}
		private static class_CALLBACK.callback_S3F28 cback_s3f27 = new class_CALLBACK.callback_S3F28(callback_s3f27);
		/// <summary>
		/// caack is logged only when end_status is 0; einfo.clear() runs in every case.
		/// </summary>
		private static int callback_s3f27(int end_status,TACCESS_ERR_INFO einfo, uint upara)
		{
			DshLog.log ("  ! send_s3f27 callback end_status = " + end_status.ToString()+"\r\n");

			if (end_status==0) {
				OutLog ("   caack = "	+einfo.caack.ToString()		+"\r\n");
			}
			einfo.clear();

			return 0;
		}

		/// <summary>
		/// Clears only the alarm and terminal-message boxes; the other fields keep their values.
		/// </summary>
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			txtAlarm.Text="";
			txtTMsg.Text="";
		}

		/// <summary>
		/// Reading Handle creates the window handle if it does not exist yet, so callers receive a
		/// usable target for the wm_msg messages.
		/// </summary>
		public IntPtr get_monitor_handle()
		{
			return this.Handle;
		}

		#region Windows フォーム デザイナで生成されたコード 
		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// InitializeComponent never assigns components, so it stays null and only base.Dispose
			// does any work.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			this.Label9 = new System.Windows.Forms.Label();
			this.txtCount = new System.Windows.Forms.TextBox();
			this.Label4 = new System.Windows.Forms.Label();
			this.txtNote = new System.Windows.Forms.TextBox();
			this.btnTMsg = new System.Windows.Forms.Button();
			this.btnAuto = new System.Windows.Forms.Button();
			this.btnRemote = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.labFw21 = new System.Windows.Forms.Label();
			this.labFw11 = new System.Windows.Forms.Label();
			this.labFw22 = new System.Windows.Forms.Label();
			this.labFw12 = new System.Windows.Forms.Label();
			this.txtPt2 = new System.Windows.Forms.Label();
			this.txtPt1 = new System.Windows.Forms.Label();
			this.txtDock2 = new System.Windows.Forms.Label();
			this.txtDock1 = new System.Windows.Forms.Label();
			this.txtWork = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.btnManual = new System.Windows.Forms.Button();
			this.btnLocal = new System.Windows.Forms.Button();
			this.btnOffline = new System.Windows.Forms.Button();
			this.btnUnload = new System.Windows.Forms.Button();
			this.btnOnline = new System.Windows.Forms.Button();
			this.btnCloseFoup = new System.Windows.Forms.Button();
			this.btnLoad2 = new System.Windows.Forms.Button();
			this.btnProcEnd = new System.Windows.Forms.Button();
			this.btnLoad1 = new System.Windows.Forms.Button();
			this.btnLoadEnd = new System.Windows.Forms.Button();
			this.btnVerifyId = new System.Windows.Forms.Button();
			this.btnOpenFoup = new System.Windows.Forms.Button();
			this.btnSlotMap = new System.Windows.Forms.Button();
			this.btnProcStart = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.txtAlarm = new System.Windows.Forms.TextBox();
			this.label23 = new System.Windows.Forms.Label();
			this.label22 = new System.Windows.Forms.Label();
			this.txtAcc = new System.Windows.Forms.TextBox();
			this.txtControl = new System.Windows.Forms.TextBox();
			this.txtCjId = new System.Windows.Forms.TextBox();
			this.txtLocation = new System.Windows.Forms.TextBox();
			this.txtUsage = new System.Windows.Forms.TextBox();
			this.txtPrjId = new System.Windows.Forms.TextBox();
			this.txtPPID = new System.Windows.Forms.TextBox();
			this.cbCarId = new System.Windows.Forms.ComboBox();
			this.label19 = new System.Windows.Forms.Label();
			this.label18 = new System.Windows.Forms.Label();
			this.label16 = new System.Windows.Forms.Label();
			this.label15 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.label20 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label17 = new System.Windows.Forms.Label();
			this.txtTMsg = new System.Windows.Forms.TextBox();
			this.label12 = new System.Windows.Forms.Label();
			this.txtCTime = new System.Windows.Forms.TextBox();
			this.btnReset = new System.Windows.Forms.Button();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// Label9
			// 
			this.Label9.Location = new System.Drawing.Point(240, 403);
			this.Label9.Name = "Label9";
			this.Label9.Size = new System.Drawing.Size(80, 16);
			this.Label9.TabIndex = 210;
			this.Label9.Text = "処理済み回数";
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(328, 401);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(56, 19);
			this.txtCount.TabIndex = 209;
			this.txtCount.Text = "0";
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// Label4
			// 
			this.Label4.BackColor = System.Drawing.Color.Lime;
			this.Label4.Location = new System.Drawing.Point(63, 9);
			this.Label4.Name = "Label4";
			this.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.Label4.Size = new System.Drawing.Size(273, 23);
			this.Label4.TabIndex = 204;
			this.Label4.Text = "画面左下の WP処理開始 ボタンのクリックで始めます。";
			this.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtNote
			// 
			this.txtNote.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(192)), ((System.Byte)(255)), ((System.Byte)(255)));
			this.txtNote.Font = new System.Drawing.Font("MS UI Gothic", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.txtNote.ForeColor = System.Drawing.Color.Red;
			this.txtNote.Location = new System.Drawing.Point(80, 39);
			this.txtNote.Name = "txtNote";
			this.txtNote.Size = new System.Drawing.Size(304, 20);
			this.txtNote.TabIndex = 178;
			this.txtNote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnTMsg
			// 
			this.btnTMsg.BackColor = System.Drawing.SystemColors.Control;
			this.btnTMsg.Location = new System.Drawing.Point(8, 478);
			this.btnTMsg.Name = "btnTMsg";
			this.btnTMsg.Size = new System.Drawing.Size(80, 23);
			this.btnTMsg.TabIndex = 173;
			this.btnTMsg.Text = "端末ﾒｯｾｰｼﾞ";
			this.btnTMsg.UseVisualStyleBackColor = false;
			// 
			// btnAuto
			// 
			this.btnAuto.BackColor = System.Drawing.SystemColors.Control;
			this.btnAuto.Location = new System.Drawing.Point(8, 426);
			this.btnAuto.Name = "btnAuto";
			this.btnAuto.Size = new System.Drawing.Size(80, 23);
			this.btnAuto.TabIndex = 171;
			this.btnAuto.Text = "AUTO";
			this.btnAuto.UseVisualStyleBackColor = false;
			this.btnAuto.Click += new System.EventHandler(this.btnAuto_Click);
			// 
			// btnRemote
			// 
			this.btnRemote.BackColor = System.Drawing.SystemColors.Control;
			this.btnRemote.Location = new System.Drawing.Point(192, 372);
			this.btnRemote.Name = "btnRemote";
			this.btnRemote.Size = new System.Drawing.Size(80, 23);
			this.btnRemote.TabIndex = 169;
			this.btnRemote.Text = "REMOTE";
			this.btnRemote.UseVisualStyleBackColor = false;
			// 
			// groupBox1
			// 
			this.groupBox1.BackColor = System.Drawing.Color.Navy;
			this.groupBox1.Controls.Add(this.labFw21);
			this.groupBox1.Controls.Add(this.labFw11);
			this.groupBox1.Controls.Add(this.labFw22);
			this.groupBox1.Controls.Add(this.labFw12);
			this.groupBox1.Controls.Add(this.txtPt2);
			this.groupBox1.Controls.Add(this.txtPt1);
			this.groupBox1.Controls.Add(this.txtDock2);
			this.groupBox1.Controls.Add(this.txtDock1);
			this.groupBox1.Controls.Add(this.txtWork);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Location = new System.Drawing.Point(96, 63);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(192, 160);
			this.groupBox1.TabIndex = 177;
			this.groupBox1.TabStop = false;
			// 
			// labFw21
			// 
			this.labFw21.BackColor = System.Drawing.Color.Silver;
			this.labFw21.Location = new System.Drawing.Point(128, 120);
			this.labFw21.Name = "labFw21";
			this.labFw21.Size = new System.Drawing.Size(24, 16);
			this.labFw21.TabIndex = 10;
			this.labFw21.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labFw11
			// 
			this.labFw11.BackColor = System.Drawing.Color.Silver;
			this.labFw11.Location = new System.Drawing.Point(40, 120);
			this.labFw11.Name = "labFw11";
			this.labFw11.Size = new System.Drawing.Size(24, 16);
			this.labFw11.TabIndex = 9;
			this.labFw11.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labFw22
			// 
			this.labFw22.BackColor = System.Drawing.Color.Silver;
			this.labFw22.Location = new System.Drawing.Point(128, 88);
			this.labFw22.Name = "labFw22";
			this.labFw22.Size = new System.Drawing.Size(24, 16);
			this.labFw22.TabIndex = 8;
			this.labFw22.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// labFw12
			// 
			this.labFw12.BackColor = System.Drawing.Color.Silver;
			this.labFw12.Location = new System.Drawing.Point(40, 88);
			this.labFw12.Name = "labFw12";
			this.labFw12.Size = new System.Drawing.Size(24, 16);
			this.labFw12.TabIndex = 7;
			this.labFw12.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// txtPt2
			// 
			this.txtPt2.BackColor = System.Drawing.Color.White;
			this.txtPt2.Location = new System.Drawing.Point(104, 136);
			this.txtPt2.Name = "txtPt2";
			this.txtPt2.Size = new System.Drawing.Size(72, 16);
			this.txtPt2.TabIndex = 6;
			this.txtPt2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtPt1
			// 
			this.txtPt1.BackColor = System.Drawing.Color.White;
			this.txtPt1.Location = new System.Drawing.Point(16, 136);
			this.txtPt1.Name = "txtPt1";
			this.txtPt1.Size = new System.Drawing.Size(72, 16);
			this.txtPt1.TabIndex = 5;
			this.txtPt1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtDock2
			// 
			this.txtDock2.BackColor = System.Drawing.Color.White;
			this.txtDock2.Location = new System.Drawing.Point(104, 104);
			this.txtDock2.Name = "txtDock2";
			this.txtDock2.Size = new System.Drawing.Size(72, 16);
			this.txtDock2.TabIndex = 4;
			this.txtDock2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtDock1
			// 
			this.txtDock1.BackColor = System.Drawing.Color.White;
			this.txtDock1.Location = new System.Drawing.Point(16, 104);
			this.txtDock1.Name = "txtDock1";
			this.txtDock1.Size = new System.Drawing.Size(72, 16);
			this.txtDock1.TabIndex = 3;
			this.txtDock1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtWork
			// 
			this.txtWork.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(192)), ((System.Byte)(192)));
			this.txtWork.Font = new System.Drawing.Font("MS UI Gothic", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(128)));
			this.txtWork.Location = new System.Drawing.Point(16, 56);
			this.txtWork.Name = "txtWork";
			this.txtWork.Size = new System.Drawing.Size(160, 32);
			this.txtWork.TabIndex = 2;
			this.txtWork.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label3
			// 
			this.label3.BackColor = System.Drawing.Color.Black;
			this.label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.label3.Location = new System.Drawing.Point(16, 40);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(160, 16);
			this.label3.TabIndex = 1;
			this.label3.Text = "Work";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(192)), ((System.Byte)(128)));
			this.label2.Location = new System.Drawing.Point(24, 16);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(136, 16);
			this.label2.TabIndex = 0;
			this.label2.Text = "半導体製造装置";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// btnManual
			// 
			this.btnManual.BackColor = System.Drawing.SystemColors.Control;
			this.btnManual.Location = new System.Drawing.Point(96, 426);
			this.btnManual.Name = "btnManual";
			this.btnManual.Size = new System.Drawing.Size(80, 23);
			this.btnManual.TabIndex = 172;
			this.btnManual.Text = "MANUAL";
			this.btnManual.UseVisualStyleBackColor = false;
			this.btnManual.Click += new System.EventHandler(this.btnManual_Click);
			// 
			// btnLocal
			// 
			this.btnLocal.BackColor = System.Drawing.SystemColors.Control;
			this.btnLocal.Location = new System.Drawing.Point(288, 372);
			this.btnLocal.Name = "btnLocal";
			this.btnLocal.Size = new System.Drawing.Size(80, 23);
			this.btnLocal.TabIndex = 170;
			this.btnLocal.Text = "LOCAL";
			this.btnLocal.UseVisualStyleBackColor = false;
			// 
			// btnOffline
			// 
			this.btnOffline.BackColor = System.Drawing.SystemColors.Control;
			this.btnOffline.Location = new System.Drawing.Point(96, 372);
			this.btnOffline.Name = "btnOffline";
			this.btnOffline.Size = new System.Drawing.Size(80, 23);
			this.btnOffline.TabIndex = 168;
			this.btnOffline.Text = "OFFLINE";
			this.btnOffline.UseVisualStyleBackColor = false;
			this.btnOffline.Click += new System.EventHandler(this.btnOffline_Click);
			// 
			// btnUnload
			// 
			this.btnUnload.BackColor = System.Drawing.SystemColors.Control;
			this.btnUnload.Location = new System.Drawing.Point(304, 207);
			this.btnUnload.Name = "btnUnload";
			this.btnUnload.Size = new System.Drawing.Size(80, 23);
			this.btnUnload.TabIndex = 167;
			this.btnUnload.Text = "搬出開始";
			this.btnUnload.UseVisualStyleBackColor = false;
			// 
			// btnOnline
			// 
			this.btnOnline.BackColor = System.Drawing.SystemColors.Control;
			this.btnOnline.Location = new System.Drawing.Point(8, 372);
			this.btnOnline.Name = "btnOnline";
			this.btnOnline.Size = new System.Drawing.Size(80, 23);
			this.btnOnline.TabIndex = 166;
			this.btnOnline.Text = "ONLINE";
			this.btnOnline.UseVisualStyleBackColor = false;
			this.btnOnline.Click += new System.EventHandler(this.btnOnline_Click);
			// 
			// btnCloseFoup
			// 
			this.btnCloseFoup.BackColor = System.Drawing.SystemColors.Control;
			this.btnCloseFoup.Location = new System.Drawing.Point(304, 143);
			this.btnCloseFoup.Name = "btnCloseFoup";
			this.btnCloseFoup.Size = new System.Drawing.Size(80, 23);
			this.btnCloseFoup.TabIndex = 165;
			this.btnCloseFoup.Text = "FOUP閉";
			this.btnCloseFoup.UseVisualStyleBackColor = false;
			// 
			// btnLoad2
			// 
			this.btnLoad2.BackColor = System.Drawing.SystemColors.Control;
			this.btnLoad2.Location = new System.Drawing.Point(208, 239);
			this.btnLoad2.Name = "btnLoad2";
			this.btnLoad2.Size = new System.Drawing.Size(64, 23);
			this.btnLoad2.TabIndex = 164;
			this.btnLoad2.Text = "ﾛｰﾄﾞ開始";
			this.btnLoad2.UseVisualStyleBackColor = false;
			// 
			// btnProcEnd
			// 
			this.btnProcEnd.BackColor = System.Drawing.SystemColors.Control;
			this.btnProcEnd.Location = new System.Drawing.Point(304, 79);
			this.btnProcEnd.Name = "btnProcEnd";
			this.btnProcEnd.Size = new System.Drawing.Size(80, 23);
			this.btnProcEnd.TabIndex = 163;
			this.btnProcEnd.Text = "処理終了";
			this.btnProcEnd.UseVisualStyleBackColor = false;
			// 
			// btnLoad1
			// 
			this.btnLoad1.BackColor = System.Drawing.SystemColors.Control;
			this.btnLoad1.Location = new System.Drawing.Point(112, 239);
			this.btnLoad1.Name = "btnLoad1";
			this.btnLoad1.Size = new System.Drawing.Size(64, 23);
			this.btnLoad1.TabIndex = 162;
			this.btnLoad1.Text = "ﾛｰﾄﾞ開始";
			this.btnLoad1.UseVisualStyleBackColor = false;
			// 
			// btnLoadEnd
			// 
			this.btnLoadEnd.BackColor = System.Drawing.SystemColors.Control;
			this.btnLoadEnd.Location = new System.Drawing.Point(8, 207);
			this.btnLoadEnd.Name = "btnLoadEnd";
			this.btnLoadEnd.Size = new System.Drawing.Size(80, 23);
			this.btnLoadEnd.TabIndex = 161;
			this.btnLoadEnd.Text = "ﾛｰﾄﾞ終了";
			this.btnLoadEnd.UseVisualStyleBackColor = false;
			// 
			// btnVerifyId
			// 
			this.btnVerifyId.BackColor = System.Drawing.SystemColors.Control;
			this.btnVerifyId.Location = new System.Drawing.Point(8, 175);
			this.btnVerifyId.Name = "btnVerifyId";
			this.btnVerifyId.Size = new System.Drawing.Size(80, 23);
			this.btnVerifyId.TabIndex = 160;
			this.btnVerifyId.Text = "CarID照合";
			this.btnVerifyId.UseVisualStyleBackColor = false;
			// 
			// btnOpenFoup
			// 
			this.btnOpenFoup.BackColor = System.Drawing.SystemColors.Control;
			this.btnOpenFoup.Location = new System.Drawing.Point(8, 143);
			this.btnOpenFoup.Name = "btnOpenFoup";
			this.btnOpenFoup.Size = new System.Drawing.Size(80, 23);
			this.btnOpenFoup.TabIndex = 159;
			this.btnOpenFoup.Text = "FOUP開";
			this.btnOpenFoup.UseVisualStyleBackColor = false;
			// 
			// btnSlotMap
			// 
			this.btnSlotMap.BackColor = System.Drawing.SystemColors.Control;
			this.btnSlotMap.Location = new System.Drawing.Point(8, 111);
			this.btnSlotMap.Name = "btnSlotMap";
			this.btnSlotMap.Size = new System.Drawing.Size(80, 23);
			this.btnSlotMap.TabIndex = 158;
			this.btnSlotMap.Text = "SMap照合";
			this.btnSlotMap.UseVisualStyleBackColor = false;
			// 
			// btnProcStart
			// 
			this.btnProcStart.BackColor = System.Drawing.SystemColors.Control;
			this.btnProcStart.Location = new System.Drawing.Point(8, 79);
			this.btnProcStart.Name = "btnProcStart";
			this.btnProcStart.Size = new System.Drawing.Size(80, 23);
			this.btnProcStart.TabIndex = 157;
			this.btnProcStart.Text = "処理開始";
			this.btnProcStart.UseVisualStyleBackColor = false;
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(128)));
			this.label1.Location = new System.Drawing.Point(16, 39);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(64, 16);
			this.label1.TabIndex = 179;
			this.label1.Text = "処理状態";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtAlarm
			// 
			this.txtAlarm.ForeColor = System.Drawing.Color.Red;
			this.txtAlarm.Location = new System.Drawing.Point(88, 454);
			this.txtAlarm.Name = "txtAlarm";
			this.txtAlarm.Size = new System.Drawing.Size(296, 19);
			this.txtAlarm.TabIndex = 199;
			// 
			// label23
			// 
			this.label23.BackColor = System.Drawing.Color.Red;
			this.label23.ForeColor = System.Drawing.Color.White;
			this.label23.Location = new System.Drawing.Point(8, 454);
			this.label23.Name = "label23";
			this.label23.Size = new System.Drawing.Size(80, 16);
			this.label23.TabIndex = 198;
			this.label23.Text = "ｱﾗｰﾑ";
			this.label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label22
			// 
			this.label22.BackColor = System.Drawing.Color.Black;
			this.label22.ForeColor = System.Drawing.Color.White;
			this.label22.Location = new System.Drawing.Point(8, 402);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(80, 16);
			this.label22.TabIndex = 197;
			this.label22.Text = "ｱｸｾｽﾓｰﾄﾞ";
			this.label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtAcc
			// 
			this.txtAcc.Location = new System.Drawing.Point(87, 402);
			this.txtAcc.Name = "txtAcc";
			this.txtAcc.Size = new System.Drawing.Size(118, 19);
			this.txtAcc.TabIndex = 196;
			this.txtAcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtControl
			// 
			this.txtControl.Location = new System.Drawing.Point(83, 348);
			this.txtControl.Name = "txtControl";
			this.txtControl.Size = new System.Drawing.Size(120, 19);
			this.txtControl.TabIndex = 195;
			this.txtControl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtCjId
			// 
			this.txtCjId.Location = new System.Drawing.Point(280, 323);
			this.txtCjId.Name = "txtCjId";
			this.txtCjId.Size = new System.Drawing.Size(100, 19);
			this.txtCjId.TabIndex = 194;
			this.txtCjId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtLocation
			// 
			this.txtLocation.Location = new System.Drawing.Point(280, 297);
			this.txtLocation.Name = "txtLocation";
			this.txtLocation.Size = new System.Drawing.Size(100, 19);
			this.txtLocation.TabIndex = 193;
			this.txtLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtUsage
			// 
			this.txtUsage.Location = new System.Drawing.Point(280, 269);
			this.txtUsage.Name = "txtUsage";
			this.txtUsage.Size = new System.Drawing.Size(100, 19);
			this.txtUsage.TabIndex = 192;
			this.txtUsage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtPrjId
			// 
			this.txtPrjId.Location = new System.Drawing.Point(83, 323);
			this.txtPrjId.Name = "txtPrjId";
			this.txtPrjId.Size = new System.Drawing.Size(100, 19);
			this.txtPrjId.TabIndex = 191;
			this.txtPrjId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtPPID
			// 
			this.txtPPID.Location = new System.Drawing.Point(83, 297);
			this.txtPPID.Name = "txtPPID";
			this.txtPPID.Size = new System.Drawing.Size(100, 19);
			this.txtPPID.TabIndex = 190;
			this.txtPPID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// cbCarId
			// 
			this.cbCarId.Location = new System.Drawing.Point(83, 269);
			this.cbCarId.Name = "cbCarId";
			this.cbCarId.Size = new System.Drawing.Size(112, 20);
			this.cbCarId.TabIndex = 189;
			// 
			// label19
			// 
			this.label19.BackColor = System.Drawing.Color.Black;
			this.label19.ForeColor = System.Drawing.Color.White;
			this.label19.Location = new System.Drawing.Point(200, 323);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(80, 16);
			this.label19.TabIndex = 188;
			this.label19.Text = "CJobID";
			this.label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label18
			// 
			this.label18.BackColor = System.Drawing.Color.Black;
			this.label18.ForeColor = System.Drawing.Color.White;
			this.label18.Location = new System.Drawing.Point(8, 323);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(80, 16);
			this.label18.TabIndex = 184;
			this.label18.Text = "PrJobID";
			this.label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label16
			// 
			this.label16.BackColor = System.Drawing.Color.Black;
			this.label16.ForeColor = System.Drawing.Color.White;
			this.label16.Location = new System.Drawing.Point(8, 297);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(80, 16);
			this.label16.TabIndex = 183;
			this.label16.Text = "RCPID";
			this.label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label15
			// 
			this.label15.BackColor = System.Drawing.Color.Black;
			this.label15.ForeColor = System.Drawing.Color.White;
			this.label15.Location = new System.Drawing.Point(8, 269);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(80, 16);
			this.label15.TabIndex = 182;
			this.label15.Text = "CarrierID";
			this.label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label14
			// 
			this.label14.BackColor = System.Drawing.Color.Black;
			this.label14.ForeColor = System.Drawing.Color.White;
			this.label14.Location = new System.Drawing.Point(216, 223);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(48, 16);
			this.label14.TabIndex = 181;
			this.label14.Text = "ﾎﾟｰﾄ-2";
			this.label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label13
			// 
			this.label13.BackColor = System.Drawing.Color.Black;
			this.label13.ForeColor = System.Drawing.Color.White;
			this.label13.Location = new System.Drawing.Point(120, 223);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(48, 16);
			this.label13.TabIndex = 180;
			this.label13.Text = "ﾎﾟｰﾄ-1";
			this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label20
			// 
			this.label20.BackColor = System.Drawing.Color.Black;
			this.label20.ForeColor = System.Drawing.Color.White;
			this.label20.Location = new System.Drawing.Point(200, 297);
			this.label20.Name = "label20";
			this.label20.Size = new System.Drawing.Size(80, 16);
			this.label20.TabIndex = 187;
			this.label20.Text = "Location";
			this.label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label21
			// 
			this.label21.BackColor = System.Drawing.Color.Black;
			this.label21.ForeColor = System.Drawing.Color.White;
			this.label21.Location = new System.Drawing.Point(200, 269);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(80, 16);
			this.label21.TabIndex = 186;
			this.label21.Text = "Usage";
			this.label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label17
			// 
			this.label17.BackColor = System.Drawing.Color.Black;
			this.label17.ForeColor = System.Drawing.Color.White;
			this.label17.Location = new System.Drawing.Point(8, 348);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(80, 16);
			this.label17.TabIndex = 185;
			this.label17.Text = "ｺﾝﾄﾛｰﾙ";
			this.label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtTMsg
			// 
			this.txtTMsg.Location = new System.Drawing.Point(88, 478);
			this.txtTMsg.Name = "txtTMsg";
			this.txtTMsg.Size = new System.Drawing.Size(296, 19);
			this.txtTMsg.TabIndex = 200;
			this.txtTMsg.Text = "This is a test message.";
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(240, 430);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(64, 16);
			this.label12.TabIndex = 219;
			this.label12.Text = "ｻｲｸﾙ時間";
			// 
			// txtCTime
			// 
			this.txtCTime.Location = new System.Drawing.Point(303, 430);
			this.txtCTime.Name = "txtCTime";
			this.txtCTime.Size = new System.Drawing.Size(81, 19);
			this.txtCTime.TabIndex = 218;
			this.txtCTime.Text = "0";
			this.txtCTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(8, 507);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(131, 27);
			this.btnReset.TabIndex = 221;
			this.btnReset.Text = "Alarm, Term Msgﾘｾｯﾄ";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// formMonitor
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(392, 537);
			this.Controls.Add(this.btnReset);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.txtCTime);
			this.Controls.Add(this.Label9);
			this.Controls.Add(this.txtCount);
			this.Controls.Add(this.Label4);
			this.Controls.Add(this.txtNote);
			this.Controls.Add(this.btnTMsg);
			this.Controls.Add(this.btnAuto);
			this.Controls.Add(this.btnRemote);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnManual);
			this.Controls.Add(this.btnLocal);
			this.Controls.Add(this.btnOffline);
			this.Controls.Add(this.btnUnload);
			this.Controls.Add(this.btnOnline);
			this.Controls.Add(this.btnCloseFoup);
			this.Controls.Add(this.btnLoad2);
			this.Controls.Add(this.btnProcEnd);
			this.Controls.Add(this.btnLoad1);
			this.Controls.Add(this.btnLoadEnd);
			this.Controls.Add(this.btnVerifyId);
			this.Controls.Add(this.btnOpenFoup);
			this.Controls.Add(this.btnSlotMap);
			this.Controls.Add(this.btnProcStart);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.txtAlarm);
			this.Controls.Add(this.label23);
			this.Controls.Add(this.label22);
			this.Controls.Add(this.txtAcc);
			this.Controls.Add(this.txtControl);
			this.Controls.Add(this.txtCjId);
			this.Controls.Add(this.txtLocation);
			this.Controls.Add(this.txtUsage);
			this.Controls.Add(this.txtPrjId);
			this.Controls.Add(this.txtPPID);
			this.Controls.Add(this.cbCarId);
			this.Controls.Add(this.label19);
			this.Controls.Add(this.label18);
			this.Controls.Add(this.label16);
			this.Controls.Add(this.label15);
			this.Controls.Add(this.label14);
			this.Controls.Add(this.label13);
			this.Controls.Add(this.label20);
			this.Controls.Add(this.label21);
			this.Controls.Add(this.label17);
			this.Controls.Add(this.txtTMsg);
			this.Name = "formMonitor";
			this.Text = "WP Operation Monitoring";
			this.Load += new System.EventHandler(this.formEqSim_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formEqSim_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
