/*
 * Provides a test form for process jobs (PRJ) held in EngAPI.M_PRJ. It lists, allocates, edits and
 * deletes job IDs, sets their state, and sends the stream 16 job messages S16F5, S16F11, S16F15,
 * S16F17, S16F19 and S16F21. The combo boxes are filled from the engine's PRJ, carrier, recipe and
 * CE lists, and set_prj_info turns the selected values into the shared obj_info record that
 * btnSetInfo_Click stores back. Each send handler checks formMain.fm.get_send_mode(): 0 sends with
 * a static callback that logs the reply later, and any other value blocks in a _wait call and
 * shows the reply at once. A one-second timer can repeat S16F11, and the static go_flag keeps a
 * tick from starting a new S16F11 before the last one is answered.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
	/// <summary>
	/// Only one instance is meant to be open at a time: FormClosing clears class_formid.fPRJ and
	/// re-enables the main form's PRJ button.
	/// </summary>
	public class formPRJ : System.Windows.Forms.Form
	{
		/// <summary>
		/// Sets the capacity of every ID and name array below, and is the limit passed to each
		/// get_id_list call, so a list never holds more than 512 entries.
		/// </summary>
		private const Int32 MAX_ID = 512;
		public Int32 eqid;

		#region Private Variables
		/// <summary>
		/// Taken from formMain.fm in formPRJ_Load. The form's position and the ck_equip check both
		/// depend on it.
		/// </summary>
		private formMain fm;
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Counts returned by the last get_id_list calls. They bound the loops over the matching
		/// arrays, and id_count also gates the S16F15 and S16F17 buttons.
		/// </summary>
		private Int32 id_count;
		private Int32 carid_count;
		private Int32 rcpid_count;
		private Int32 ceid_count;

		private String[] id_list = new String[MAX_ID];
		private String[] name_list = new String[MAX_ID];
		private String[] carid_list = new String[MAX_ID];
		private String[] carname_list = new String[MAX_ID];
		private String[] rcpid_list = new String[MAX_ID];
		private String[] rcpname_list = new String[MAX_ID];
		/// <summary>
		/// Filled in parallel with cename_list by get_id_name_list. cbCeid shows the names, and its
		/// selected index picks the numeric CEID from this array.
		/// </summary>
		private UInt32[] ceid_list = new UInt32[MAX_ID];
		private String[] cename_list = new String[MAX_ID];
		/// <summary>
		/// Working record shared by btnSetInfo_Click, btnGetInfo_Click, set_prj_info and
		/// disp_obj_info. Each of these refills it with M_PRJ.get before use, and btnSetInfo_Click
		/// clears it after storing.
		/// </summary>
		TPRJ_INFO	obj_info = new TPRJ_INFO();

		/// <summary>
		/// Receives the count from SendS16F21_wait in wait mode only. In callback mode the count is
		/// just logged.
		/// </summary>
		Int32 prj_space = 0;

		#endregion


		/// <summary>
		/// These fields keep the reply objects of the latest send. They are created even in
		/// callback mode, but only the _wait calls fill them, while the callbacks receive their own
		/// objects.
		/// </summary>
		private TPRJ_CMD_INFO cmd_info;
		private TPRJ_ERR_INFO erinfo5;
		private TPRJ_ERR_INFO erinfo11;
		private TMPRJ_ERR_INFO erinfo15;
		private TMPRJ_ERR_INFO erinfo17;
		private TPRJ_STATE_LIST list19;
		#region Windows Form Designer generated code
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Button btnSetState;
		internal System.Windows.Forms.Button btnDelIno;
		internal System.Windows.Forms.Button btnGetInfo;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnSetInfo;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Button btnGetState;
		internal System.Windows.Forms.ComboBox cbState;
		internal System.Windows.Forms.Label label11;
		private System.Windows.Forms.GroupBox groupBox5;
		internal System.Windows.Forms.Label label21;
		internal System.Windows.Forms.Label label22;
		internal System.Windows.Forms.TextBox txtMidCount;
		private System.Windows.Forms.GroupBox groupBox4;
		internal System.Windows.Forms.ComboBox cbCarid;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.TextBox txtCarCount;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.ComboBox cbRcpid;
		internal System.Windows.Forms.ComboBox cbMF;
		internal System.Windows.Forms.ComboBox cbMid;
		internal System.Windows.Forms.ComboBox cbCeid;
		internal System.Windows.Forms.ComboBox cbStart;
		internal System.Windows.Forms.ComboBox cbPr;
		internal System.Windows.Forms.Label label3;
		private System.Windows.Forms.GroupBox gbS16F5;
		internal System.Windows.Forms.Button btnS16F5;
		internal System.Windows.Forms.Label label20;
		internal System.Windows.Forms.Label label19;
		internal System.Windows.Forms.Label label18;
		internal System.Windows.Forms.Label label17;
		internal System.Windows.Forms.ComboBox cbCount;
		internal System.Windows.Forms.ComboBox cbCmd;
		internal System.Windows.Forms.TextBox txtParavalue;
		internal System.Windows.Forms.TextBox txtParacmd;
		private System.Windows.Forms.GroupBox gbS16Fx;
		internal System.Windows.Forms.Label label15;
		internal System.Windows.Forms.Button btnS16F21;
		internal System.Windows.Forms.Label label16;
		internal System.Windows.Forms.Button btnS16F19;
		internal System.Windows.Forms.Label label14;
		internal System.Windows.Forms.Button btnS16F17;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Button btnS16F15;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Button btnS16F11;
		private System.Windows.Forms.Timer timer1;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Button btnEnable;
		internal System.Windows.Forms.Button btnDisable;

		/// <summary>
		/// One static delegate per reply type, created once for the class. Every callback-mode send
		/// passes the same instance, and none of the callbacks read their upara argument.
		/// </summary>
		private static class_CALLBACK.callback_S16F6 cback_s16f5 = new class_CALLBACK.callback_S16F6(callback_S16F5);
		private static class_CALLBACK.callback_S16F12 cback_s16f11 = new class_CALLBACK.callback_S16F12(callback_S16F11);
		private static class_CALLBACK.callback_S16F16 cback_s16f15 = new class_CALLBACK.callback_S16F16(callback_S16F15);
		private static class_CALLBACK.callback_S16F18 cback_s16f17 = new class_CALLBACK.callback_S16F18(callback_S16F17);
		private static class_CALLBACK.callback_S16F20 cback_s16f19 = new class_CALLBACK.callback_S16F20(callback_S16F19);
		private static class_CALLBACK.callback_S16F22 cback_s16f21 = new class_CALLBACK.callback_S16F22(callback_S16F21);

		/// <summary>
		/// 0 lets the next timer tick send S16F11, and 1 means a tick-started send is still
		/// waiting. The field is static because the static callback_S16F11 must clear it.
		/// </summary>
		static Int32 go_flag = 0;
		/// <summary>
		/// Number of ticks that started an S16F11, shown in txtCount. btnEnable_Click resets it to
		/// 0.
		/// </summary>
		static Int32 t_count = 0;

		public formPRJ()
		{
			InitializeComponent();
		}
		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Designer layout. The item order of cbMF (carrier, material, others) is what get_MF and
		/// cbMF_SelectedIndexChanged rely on, and only cbCount's second item makes btnS16F5_Click
		/// add a parameter.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.label7 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cbPr = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.cbStart = new System.Windows.Forms.ComboBox();
			this.cbCeid = new System.Windows.Forms.ComboBox();
			this.cbMF = new System.Windows.Forms.ComboBox();
			this.cbRcpid = new System.Windows.Forms.ComboBox();
			this.cbState = new System.Windows.Forms.ComboBox();
			this.label11 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.btnSetState = new System.Windows.Forms.Button();
			this.btnDelIno = new System.Windows.Forms.Button();
			this.btnGetInfo = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnSetInfo = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.btnGetState = new System.Windows.Forms.Button();
			this.groupBox5 = new System.Windows.Forms.GroupBox();
			this.cbMid = new System.Windows.Forms.ComboBox();
			this.label21 = new System.Windows.Forms.Label();
			this.label22 = new System.Windows.Forms.Label();
			this.txtMidCount = new System.Windows.Forms.TextBox();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.cbCarid = new System.Windows.Forms.ComboBox();
			this.label5 = new System.Windows.Forms.Label();
			this.txtCarCount = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.gbS16F5 = new System.Windows.Forms.GroupBox();
			this.btnS16F5 = new System.Windows.Forms.Button();
			this.label20 = new System.Windows.Forms.Label();
			this.label19 = new System.Windows.Forms.Label();
			this.label18 = new System.Windows.Forms.Label();
			this.label17 = new System.Windows.Forms.Label();
			this.cbCount = new System.Windows.Forms.ComboBox();
			this.cbCmd = new System.Windows.Forms.ComboBox();
			this.txtParavalue = new System.Windows.Forms.TextBox();
			this.txtParacmd = new System.Windows.Forms.TextBox();
			this.gbS16Fx = new System.Windows.Forms.GroupBox();
			this.label15 = new System.Windows.Forms.Label();
			this.btnS16F21 = new System.Windows.Forms.Button();
			this.label16 = new System.Windows.Forms.Label();
			this.btnS16F19 = new System.Windows.Forms.Button();
			this.label14 = new System.Windows.Forms.Label();
			this.btnS16F17 = new System.Windows.Forms.Button();
			this.label13 = new System.Windows.Forms.Label();
			this.btnS16F15 = new System.Windows.Forms.Button();
			this.label12 = new System.Windows.Forms.Label();
			this.btnS16F11 = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.txtCount = new System.Windows.Forms.TextBox();
			this.btnEnable = new System.Windows.Forms.Button();
			this.btnDisable = new System.Windows.Forms.Button();
			this.groupBox1.SuspendLayout();
			this.groupBox5.SuspendLayout();
			this.groupBox4.SuspendLayout();
			this.gbS16F5.SuspendLayout();
			this.gbS16Fx.SuspendLayout();
			this.SuspendLayout();
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 107);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(108, 20);
			this.label7.TabIndex = 97;
			this.label7.Text = "prprocessstart";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.cbPr);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.cbStart);
			this.groupBox1.Controls.Add(this.cbCeid);
			this.groupBox1.Controls.Add(this.cbMF);
			this.groupBox1.Controls.Add(this.cbRcpid);
			this.groupBox1.Controls.Add(this.cbState);
			this.groupBox1.Controls.Add(this.label11);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Location = new System.Drawing.Point(174, 42);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(179, 202);
			this.groupBox1.TabIndex = 162;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "設定情報";
			// 
			// cbPr
			// 
			this.cbPr.Items.AddRange(new object[] {
			"0",
			"1"});
			this.cbPr.Location = new System.Drawing.Point(115, 55);
			this.cbPr.Name = "cbPr";
			this.cbPr.Size = new System.Drawing.Size(47, 20);
			this.cbPr.TabIndex = 174;
			this.cbPr.Text = "comboBox1";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(8, 55);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(88, 20);
			this.label3.TabIndex = 173;
			this.label3.Text = "prrecipemethod";
			// 
			// cbStart
			// 
			this.cbStart.Items.AddRange(new object[] {
			"0",
			"1"});
			this.cbStart.Location = new System.Drawing.Point(115, 107);
			this.cbStart.Name = "cbStart";
			this.cbStart.Size = new System.Drawing.Size(47, 20);
			this.cbStart.TabIndex = 172;
			this.cbStart.Text = "comboBox1";
			// 
			// cbCeid
			// 
			this.cbCeid.Location = new System.Drawing.Point(43, 145);
			this.cbCeid.Name = "cbCeid";
			this.cbCeid.Size = new System.Drawing.Size(119, 20);
			this.cbCeid.TabIndex = 171;
			this.cbCeid.Text = "comboBox1";
			// 
			// cbMF
			// 
			this.cbMF.Items.AddRange(new object[] {
			"CARRIER (13)",
			"MATERIAL (14)",
			"OTHERS (0)"});
			this.cbMF.Location = new System.Drawing.Point(49, 23);
			this.cbMF.Name = "cbMF";
			this.cbMF.Size = new System.Drawing.Size(113, 20);
			this.cbMF.TabIndex = 170;
			this.cbMF.SelectedIndexChanged += new System.EventHandler(this.cbMF_SelectedIndexChanged);
			// 
			// cbRcpid
			// 
			this.cbRcpid.Location = new System.Drawing.Point(49, 81);
			this.cbRcpid.Name = "cbRcpid";
			this.cbRcpid.Size = new System.Drawing.Size(113, 20);
			this.cbRcpid.TabIndex = 169;
			// 
			// cbState
			// 
			this.cbState.Location = new System.Drawing.Point(64, 171);
			this.cbState.Name = "cbState";
			this.cbState.Size = new System.Drawing.Size(98, 20);
			this.cbState.TabIndex = 168;
			this.cbState.Text = "comboBox1";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(8, 172);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(34, 16);
			this.label11.TabIndex = 167;
			this.label11.Text = "State";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(8, 146);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(64, 16);
			this.label8.TabIndex = 95;
			this.label8.Text = "ceid";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 82);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(64, 16);
			this.label6.TabIndex = 89;
			this.label6.Text = "ﾚｼﾋﾟID";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 24);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 81;
			this.label2.Text = "mf";
			// 
			// btnSetState
			// 
			this.btnSetState.Location = new System.Drawing.Point(52, 192);
			this.btnSetState.Name = "btnSetState";
			this.btnSetState.Size = new System.Drawing.Size(104, 23);
			this.btnSetState.TabIndex = 158;
			this.btnSetState.Text = "PRJ State設定";
			this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
			// 
			// btnDelIno
			// 
			this.btnDelIno.Location = new System.Drawing.Point(52, 163);
			this.btnDelIno.Name = "btnDelIno";
			this.btnDelIno.Size = new System.Drawing.Size(104, 23);
			this.btnDelIno.TabIndex = 156;
			this.btnDelIno.Text = "PRJID削除";
			this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
			// 
			// btnGetInfo
			// 
			this.btnGetInfo.Location = new System.Drawing.Point(50, 134);
			this.btnGetInfo.Name = "btnGetInfo";
			this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnGetInfo.TabIndex = 154;
			this.btnGetInfo.Text = "PRJ情報取得";
			this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(50, 9);
			this.label1.Name = "label1";
			this.label1.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
			this.label1.Size = new System.Drawing.Size(55, 16);
			this.label1.TabIndex = 146;
			this.label1.Text = "PrjID選択";
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(342, 514);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(53, 20);
			this.btnQuit.TabIndex = 167;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnSetInfo
			// 
			this.btnSetInfo.Location = new System.Drawing.Point(50, 106);
			this.btnSetInfo.Name = "btnSetInfo";
			this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnSetInfo.TabIndex = 152;
			this.btnSetInfo.Text = "PRJ情報設定";
			this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(49, 45);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 150;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(50, 74);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(104, 24);
			this.btnAlloc.TabIndex = 151;
			this.btnAlloc.Text = "新規ID割り当て";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(106, 9);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(152, 20);
			this.cbId.TabIndex = 147;
			this.cbId.Text = "comboBox1";
			// 
			// btnGetState
			// 
			this.btnGetState.Location = new System.Drawing.Point(52, 221);
			this.btnGetState.Name = "btnGetState";
			this.btnGetState.Size = new System.Drawing.Size(104, 23);
			this.btnGetState.TabIndex = 160;
			this.btnGetState.Text = "PRJ State取得";
			this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
			// 
			// groupBox5
			// 
			this.groupBox5.Controls.Add(this.cbMid);
			this.groupBox5.Controls.Add(this.label21);
			this.groupBox5.Controls.Add(this.label22);
			this.groupBox5.Controls.Add(this.txtMidCount);
			this.groupBox5.Location = new System.Drawing.Point(221, 250);
			this.groupBox5.Name = "groupBox5";
			this.groupBox5.Size = new System.Drawing.Size(178, 72);
			this.groupBox5.TabIndex = 173;
			this.groupBox5.TabStop = false;
			this.groupBox5.Text = "MF=14 Material";
			// 
			// cbMid
			// 
			this.cbMid.Location = new System.Drawing.Point(54, 43);
			this.cbMid.Name = "cbMid";
			this.cbMid.Size = new System.Drawing.Size(113, 20);
			this.cbMid.TabIndex = 150;
			// 
			// label21
			// 
			this.label21.Location = new System.Drawing.Point(13, 44);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(35, 19);
			this.label21.TabIndex = 96;
			this.label21.Text = "MID";
			// 
			// label22
			// 
			this.label22.Location = new System.Drawing.Point(11, 20);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(55, 15);
			this.label22.TabIndex = 95;
			this.label22.Text = "MID数";
			// 
			// txtMidCount
			// 
			this.txtMidCount.Location = new System.Drawing.Point(75, 19);
			this.txtMidCount.Name = "txtMidCount";
			this.txtMidCount.Size = new System.Drawing.Size(48, 19);
			this.txtMidCount.TabIndex = 93;
			this.txtMidCount.Text = "25";
			this.txtMidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.cbCarid);
			this.groupBox4.Controls.Add(this.label5);
			this.groupBox4.Controls.Add(this.txtCarCount);
			this.groupBox4.Controls.Add(this.label4);
			this.groupBox4.Location = new System.Drawing.Point(10, 250);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(178, 72);
			this.groupBox4.TabIndex = 172;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "MF=13 Carrier";
			// 
			// cbCarid
			// 
			this.cbCarid.Location = new System.Drawing.Point(63, 43);
			this.cbCarid.Name = "cbCarid";
			this.cbCarid.Size = new System.Drawing.Size(113, 20);
			this.cbCarid.TabIndex = 149;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(13, 43);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(46, 17);
			this.label5.TabIndex = 91;
			this.label5.Text = "ｷｬﾘｱID";
			// 
			// txtCarCount
			// 
			this.txtCarCount.Location = new System.Drawing.Point(69, 19);
			this.txtCarCount.Name = "txtCarCount";
			this.txtCarCount.Size = new System.Drawing.Size(48, 19);
			this.txtCarCount.TabIndex = 90;
			this.txtCarCount.Text = "1";
			this.txtCarCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(13, 19);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 89;
			this.label4.Text = "ｷｬﾘｱ数";
			// 
			// gbS16F5
			// 
			this.gbS16F5.Controls.Add(this.btnS16F5);
			this.gbS16F5.Controls.Add(this.label20);
			this.gbS16F5.Controls.Add(this.label19);
			this.gbS16F5.Controls.Add(this.label18);
			this.gbS16F5.Controls.Add(this.label17);
			this.gbS16F5.Controls.Add(this.cbCount);
			this.gbS16F5.Controls.Add(this.cbCmd);
			this.gbS16F5.Controls.Add(this.txtParavalue);
			this.gbS16F5.Controls.Add(this.txtParacmd);
			this.gbS16F5.Location = new System.Drawing.Point(221, 328);
			this.gbS16F5.Name = "gbS16F5";
			this.gbS16F5.Size = new System.Drawing.Size(182, 182);
			this.gbS16F5.TabIndex = 175;
			this.gbS16F5.TabStop = false;
			this.gbS16F5.Text = "PRJｺﾏﾝﾄﾞ S16F5";
			// 
			// btnS16F5
			// 
			this.btnS16F5.Location = new System.Drawing.Point(63, 145);
			this.btnS16F5.Name = "btnS16F5";
			this.btnS16F5.Size = new System.Drawing.Size(104, 23);
			this.btnS16F5.TabIndex = 174;
			this.btnS16F5.Text = "S16F5送信";
			this.btnS16F5.Click += new System.EventHandler(this.btnS16F5_Click);
			// 
			// label20
			// 
			this.label20.Location = new System.Drawing.Point(8, 113);
			this.label20.Name = "label20";
			this.label20.Size = new System.Drawing.Size(64, 18);
			this.label20.TabIndex = 170;
			this.label20.Text = "ParaVal";
			// 
			// label19
			// 
			this.label19.Location = new System.Drawing.Point(8, 85);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(64, 18);
			this.label19.TabIndex = 169;
			this.label19.Text = "ParaCmd";
			// 
			// label18
			// 
			this.label18.Location = new System.Drawing.Point(6, 54);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(64, 18);
			this.label18.TabIndex = 168;
			this.label18.Text = "ﾊﾟﾗﾒｰﾀ数";
			// 
			// label17
			// 
			this.label17.Location = new System.Drawing.Point(6, 23);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(38, 18);
			this.label17.TabIndex = 167;
			this.label17.Text = "ｺﾏﾝﾄﾞ";
			// 
			// cbCount
			// 
			this.cbCount.Items.AddRange(new object[] {
			" 0 個",
			" 1 個"});
			this.cbCount.Location = new System.Drawing.Point(78, 52);
			this.cbCount.Name = "cbCount";
			this.cbCount.Size = new System.Drawing.Size(54, 20);
			this.cbCount.TabIndex = 149;
			this.cbCount.Text = "comboBox1";
			// 
			// cbCmd
			// 
			this.cbCmd.Location = new System.Drawing.Point(63, 21);
			this.cbCmd.Name = "cbCmd";
			this.cbCmd.Size = new System.Drawing.Size(113, 20);
			this.cbCmd.TabIndex = 148;
			this.cbCmd.Text = "comboBox1";
			// 
			// txtParavalue
			// 
			this.txtParavalue.Location = new System.Drawing.Point(78, 113);
			this.txtParavalue.Name = "txtParavalue";
			this.txtParavalue.Size = new System.Drawing.Size(96, 19);
			this.txtParavalue.TabIndex = 92;
			this.txtParavalue.Text = "pc1122";
			// 
			// txtParacmd
			// 
			this.txtParacmd.Location = new System.Drawing.Point(78, 82);
			this.txtParacmd.Name = "txtParacmd";
			this.txtParacmd.Size = new System.Drawing.Size(96, 19);
			this.txtParacmd.TabIndex = 91;
			this.txtParacmd.Text = "para-c";
			// 
			// gbS16Fx
			// 
			this.gbS16Fx.Controls.Add(this.label15);
			this.gbS16Fx.Controls.Add(this.btnS16F21);
			this.gbS16Fx.Controls.Add(this.label16);
			this.gbS16Fx.Controls.Add(this.btnS16F19);
			this.gbS16Fx.Controls.Add(this.label14);
			this.gbS16Fx.Controls.Add(this.btnS16F17);
			this.gbS16Fx.Controls.Add(this.label13);
			this.gbS16Fx.Controls.Add(this.btnS16F15);
			this.gbS16Fx.Controls.Add(this.label12);
			this.gbS16Fx.Controls.Add(this.btnS16F11);
			this.gbS16Fx.Location = new System.Drawing.Point(7, 328);
			this.gbS16Fx.Name = "gbS16Fx";
			this.gbS16Fx.Size = new System.Drawing.Size(205, 182);
			this.gbS16Fx.TabIndex = 174;
			this.gbS16Fx.TabStop = false;
			this.gbS16Fx.Text = "関連メッセージ送信";
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(9, 150);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(71, 18);
			this.label15.TabIndex = 174;
			this.label15.Text = "Get Space";
			// 
			// btnS16F21
			// 
			this.btnS16F21.Location = new System.Drawing.Point(92, 145);
			this.btnS16F21.Name = "btnS16F21";
			this.btnS16F21.Size = new System.Drawing.Size(104, 23);
			this.btnS16F21.TabIndex = 173;
			this.btnS16F21.Text = "S16F21送信";
			this.btnS16F21.Click += new System.EventHandler(this.btnS16F21_Click);
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(8, 118);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(78, 18);
			this.label16.TabIndex = 172;
			this.label16.Text = "GetAllJob";
			// 
			// btnS16F19
			// 
			this.btnS16F19.Location = new System.Drawing.Point(92, 113);
			this.btnS16F19.Name = "btnS16F19";
			this.btnS16F19.Size = new System.Drawing.Size(104, 23);
			this.btnS16F19.TabIndex = 171;
			this.btnS16F19.Text = "S16F19送信";
			this.btnS16F19.Click += new System.EventHandler(this.btnS16F19_Click);
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(8, 86);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(71, 18);
			this.label14.TabIndex = 170;
			this.label14.Text = "PRJ\u3000Deque";
			// 
			// btnS16F17
			// 
			this.btnS16F17.Location = new System.Drawing.Point(91, 81);
			this.btnS16F17.Name = "btnS16F17";
			this.btnS16F17.Size = new System.Drawing.Size(104, 23);
			this.btnS16F17.TabIndex = 169;
			this.btnS16F17.Text = "S16F17送信";
			this.btnS16F17.Click += new System.EventHandler(this.btnS16F17_Click);
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(6, 54);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(85, 18);
			this.label13.TabIndex = 168;
			this.label13.Text = "PRJ生成(Multi)";
			// 
			// btnS16F15
			// 
			this.btnS16F15.Location = new System.Drawing.Point(91, 49);
			this.btnS16F15.Name = "btnS16F15";
			this.btnS16F15.Size = new System.Drawing.Size(104, 23);
			this.btnS16F15.TabIndex = 167;
			this.btnS16F15.Text = "S16F15送信";
			this.btnS16F15.Click += new System.EventHandler(this.btnS16F15_Click);
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(8, 23);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(71, 18);
			this.label12.TabIndex = 166;
			this.label12.Text = "PRJ生成";
			// 
			// btnS16F11
			// 
			this.btnS16F11.Location = new System.Drawing.Point(91, 18);
			this.btnS16F11.Name = "btnS16F11";
			this.btnS16F11.Size = new System.Drawing.Size(104, 23);
			this.btnS16F11.TabIndex = 162;
			this.btnS16F11.Text = "S16F11送信";
			this.btnS16F11.Click += new System.EventHandler(this.btnS16F11_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(197, 522);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(61, 19);
			this.txtCount.TabIndex = 178;
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnEnable
			// 
			this.btnEnable.Location = new System.Drawing.Point(106, 518);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(85, 23);
			this.btnEnable.TabIndex = 177;
			this.btnEnable.Text = "連続送信開始";
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// btnDisable
			// 
			this.btnDisable.Location = new System.Drawing.Point(7, 518);
			this.btnDisable.Name = "btnDisable";
			this.btnDisable.Size = new System.Drawing.Size(91, 23);
			this.btnDisable.TabIndex = 176;
			this.btnDisable.Text = "連続送信停止";
			this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
			// 
			// formPRJ
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(407, 553);
			this.Controls.Add(this.txtCount);
			this.Controls.Add(this.btnEnable);
			this.Controls.Add(this.btnDisable);
			this.Controls.Add(this.gbS16F5);
			this.Controls.Add(this.gbS16Fx);
			this.Controls.Add(this.groupBox5);
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnSetState);
			this.Controls.Add(this.btnDelIno);
			this.Controls.Add(this.btnGetInfo);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnSetInfo);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.btnAlloc);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.btnGetState);
			this.Name = "formPRJ";
			this.Text = "formPRJ";
			this.Load += new System.EventHandler(this.formPRJ_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPRJ_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.groupBox5.ResumeLayout(false);
			this.groupBox5.PerformLayout();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			this.gbS16F5.ResumeLayout(false);
			this.gbS16F5.PerformLayout();
			this.gbS16Fx.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		/// <summary>
		/// Places the form at the top of the screen, right of the main form, and fills all combo
		/// boxes. When fm.ck_equip() returns true, the message send groups and the repeat buttons
		/// are disabled.
		/// </summary>
		private void formPRJ_Load(object sender, System.EventArgs e)
		{
			fm = formMain.fm;

			Top = 0;
			Left = formMain.fm.Left + formMain.fm.Width;

			if(fm.ck_equip())
			{
				gbS16Fx.Enabled = false;
				gbS16F5.Enabled = false;
				btnEnable.Enabled = false;
				btnDisable.Enabled = false;
			}
			obj_info = new TPRJ_INFO();
			setup_list();
			setup_state_list();
			// cbMF starts at -1, so setting it to 0 raises cbMF_SelectedIndexChanged, which
			// enables the carrier controls and disables the MID controls.
			cbMF.SelectedIndex = 0;
			cbCount.SelectedIndex = 0;
		}

		/// <summary>
		/// Clears the global form reference and re-enables the main form's button so a new instance
		/// can be opened, then resets the stored form info for FX_PRJ.
		/// </summary>
		private void formPRJ_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			class_formid.fPRJ = null;
			formMain.fm.btnPrj.Enabled = true;
			class_form_info.reset_form_info(class_form_info.FX_PRJ);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Reloads the PRJ, carrier, recipe and CE combo boxes from the engine. Each list shows the
		/// placeholder text "----" until a first item exists, and the first item is selected when
		/// the list is not empty. cbCeid gets no placeholder, so with no CEs its SelectedIndex
		/// stays -1.
		/// </summary>
		private void setup_list()
		{
			// The returned count sets how many array entries are valid. Entries beyond it may hold
			// values from an earlier call.
			id_count = EngAPI.M_PRJ.get_id_list(id_list, MAX_ID);
			cbId.Items.Clear();
			cbId.Text = "----";
			if (id_count > 0)
			{
				for (Int32 i = 0; i < id_count; i++)
				{
					cbId.Items.Add(id_list[i]);
				}
				cbId.SelectedIndex = 0;
			}

			TCAR_INFO obj_info1 = new TCAR_INFO();
			carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID);
			cbCarid.Items.Clear();
			cbCarid.Text = "----";
			if (carid_count > 0)
			{
				for (Int32 i = 0; i < carid_count; i++)
				{
					cbCarid.Items.Add(carid_list[i]);
				}
				cbCarid.SelectedIndex = 0;
			}

			TRCP_INFO obj_info2 = new TRCP_INFO();
			rcpid_count = EngAPI.M_RCP.get_id_list(rcpid_list, MAX_ID);
			cbRcpid.Items.Clear();
			cbRcpid.Text = "----";
			if (rcpid_count > 0)
			{
				for (Int32 i = 0; i < rcpid_count; i++)
				{
					cbRcpid.Items.Add(rcpid_list[i]);
				}
				cbRcpid.SelectedIndex = 0;
			}

			TCE_INFO obj_info3 = new TCE_INFO();
			ceid_count = EngAPI.M_CE.get_id_name_list(ceid_list, cename_list, MAX_ID);
			cbCeid.Items.Clear();
			if (ceid_count > 0)
			{
				for (Int32 i = 0; i < ceid_count; i++)
				{
					cbCeid.Items.Add(cename_list[i]);
				}
				cbCeid.SelectedIndex = 0;
			}
		}

		/// <summary>
		/// Appends a newline, so callers that already end with "\n" produce a blank line in the
		/// log.
		/// </summary>
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}
		private void disp_obj_info()
		{
			disp_prj_info.disp_class_PRJ(obj_info);
			OutLog("");
		}
		/// <summary>
		/// Returns cbId.Text whether the ID was picked from the list or typed. The empty string
		/// comes back only when nothing is selected and the text is empty, and every caller treats
		/// that as "do nothing".
		/// </summary>
		private String get_id()
		{
			if (cbId.SelectedIndex == -1)
			{
				String str = cbId.Text;
				if (str == "")
				{
					OutLog(" no id available");
					return "";
				}
			}
			return cbId.Text;
		}

		/// <summary>
		/// The ID is allocated only when DlgBox returns 0. After the lists are reloaded, the new ID
		/// is selected if the engine now lists it; otherwise the first ID stays selected.
		/// </summary>
		private void btnAlloc_Click(object sender, System.EventArgs e)
		{

            String str = "";

			Int32 ret = dlg_id.DlgBox("Allocate PRJID ", "AllocateするPRJIDを入力してください。", "PRJID001", ref str);
			if (ret == 0)
			{
				ret = EngAPI.M_PRJ.allocate_id(str);
				OutLog("  obj_info.alloc_id() ei = " + ret.ToString());
				setup_list();
				for (Int32 i = 0; i < id_count; i++)
				{
					if (id_list[i] == str)
					{
						cbId.SelectedIndex = i;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Logs every ID with a right-aligned index (for example "     0. = PRJID001"), then
		/// reloads all combo boxes so they match the logged list.
		/// </summary>
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			id_count = EngAPI.M_PRJ.get_id_list(id_list, MAX_ID);
			OutLog("  GetList() id_count = " + id_count.ToString());
			for (Int32 i = 0; i < id_count; i++)
			{
				OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i] + "\n");
			}
			setup_list();
		}

		/// <summary>
		/// The result of the first get is not checked, because set_prj_info fetches the record
		/// again and rebuilds it from the form. M_PRJ.set runs only when set_prj_info returns 0.
		/// </summary>
		private void btnSetInfo_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;

			obj_info.clear();
			Int32 ret = EngAPI.M_PRJ.get(id, ref obj_info);

			ret = set_prj_info();
			if (ret != 0) return;

			ret = EngAPI.M_PRJ.set(id, obj_info);
			OutLog("  obj_info.set()  ei="+ret.ToString());
			disp_obj_info();
			obj_info.clear();
		}

		/// <summary>
		/// Shows the record only when get returns 0 or more, so a missing ID just logs its result
		/// code.
		/// </summary>
		private void btnGetInfo_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;
			Int32 ret = EngAPI.M_PRJ.get(id, ref obj_info);
			OutLog("  obj_info.get() ei="+ret.ToString());

			if (ret >= 0) disp_obj_info();
		}

		/// <summary>
		/// The result of delete is not read. Reloading the lists afterwards drops the deleted ID
		/// from cbId.
		/// </summary>
		private void btnDelIno_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;
			EngAPI.M_PRJ.delete(id);
			OutLog("  obj_info.delete()");

			setup_list();
		}

		private void btnSetState_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;
			// The state sent is the cbState index, in the order set in setup_state_list. For
			// example, picking PROCESSING sends 3, and with nothing selected -1 is sent.
			Int32 state = Convert.ToInt32(cbState.SelectedIndex );
			EngAPI.M_PRJ.set_state(id, state );
		}

		private void btnGetState_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;
			Int32 state;
			state = EngAPI.M_PRJ.get_state(id);
			OutLog("    prjid = " + id + "  state = " + state.ToString());
		}
		/// <summary>
		/// Maps the cbMF index to the material format value shown in the item text: 0 gives 13, 1
		/// gives 14, and 2 or -1 give 0.
		/// </summary>
		private Int32 get_MF()
		{
			Int32 index = cbMF.SelectedIndex;

			if (index == 0)
				return 13;
			else if (index == 1)
				return 14;
			else
				return 0;
		}
		/// <summary>
		/// Fills obj_info from the form and returns 0, or returns -1 after a failed check or
		/// lookup. Convert.ToInt32 throws FormatException if cbPr, cbStart, txtCarCount or
		/// txtMidCount holds non-numeric text.
		/// </summary>
		private Int32 set_prj_info()
		{
			// 事前にcbId.Textでidの指定が必須
			String id = get_id();
			if (id == "") return -1;

			Int32 ret = EngAPI.M_PRJ.get(id, ref obj_info);
			if (ret < 0) return -1;

			Int32 i;
			Int32 pr = Convert.ToInt32(cbPr.Text);
			Int32 start_flag = Convert.ToInt32(cbStart.Text);

			// This local shadows the field of the same name. It fixes the number of CEIDs added at
			// the end to one.
			Int32 ceid_count = 1;
			// cbCeid items were added in the same order as ceid_list, so the selected index
			// selects the matching numeric CEID. Nothing selected (no CEs) is refused.
			if (cbCeid.SelectedIndex == -1)
			{
				OutLog(" !! ceid not set");
				return -1;
			}
			UInt32 ceid = ceid_list[cbCeid.SelectedIndex];

			Int32 mf;
			mf = get_MF();

			Int32 car_count = 0;
			Int32 mid_count = 0;
			// car_list holds as many entries as cbCarid can list; mid_list holds 25, as many as
			// cbMid's items.
			String[] car_list = new String[MAX_ID];
			String[] mid_list = new String[25];
			String recipe_id= "";
			// The carrier path is taken for every mf other than 14, including 0 (OTHERS), even
			// though cbMF_SelectedIndexChanged disables the carrier controls for OTHERS.
			if (mf != 14)
			{
				// Takes the first car_count carrier IDs in list order, not the selected one. With
				// txtCarCount "1", item 0 is used whatever cbCarid shows. A count of 0 or less
				// adds no carrier and passes the check.
				car_count = Convert.ToInt32(txtCarCount.Text);
				if ((cbCarid.SelectedIndex == -1) || (car_count > cbCarid.Items.Count))
				{
					OutLog(" !! carrier not set");
					return -1;
				}
				for (i = 0; i < car_count; i++)
				{
					car_list[i] = cbCarid.Items[i].ToString();
				}
			}
			else
			{
				// With the default "25", all of MID-0 to MID-24 are used. A count above 25 is
				// refused by the item count check.
				mid_count = Convert.ToInt32(txtMidCount.Text);
				if (mid_count > cbMid.Items.Count)
				{
					OutLog(" !! mid not set");
					return -1;
				}
				for (i = 0; i < mid_count; i++)
					mid_list[i] = cbMid.Items[i].ToString();
			}

			if (cbRcpid.SelectedIndex == -1)
			{
				OutLog(" !! recipe not found");
				return -1;
			}
			// cbRcpid.Text is the selected recipe, since SelectedIndex was checked just above.
			recipe_id = cbRcpid.Text;

			obj_info.init_set(cbId.Text, mf, pr, recipe_id, start_flag);

			// ﾚｼﾋﾟ情報設定
			TRCP_INFO obj_info2 = new TRCP_INFO();
			// If the recipe lookup fails, -1 is returned without clearing obj_info, which keeps
			// the values set by init_set.
			ret = EngAPI.M_RCP.get(recipe_id, ref obj_info2);
			if (ret < 0)
			{
				return -1;
			}
			obj_info.set_rcp_info(obj_info2);
			obj_info2.Dispose();
			// MIDs are added after the recipe info, and only in the material path, because
			// mid_count stays 0 otherwise.
			for (i = 0; i < mid_count; i++)
				obj_info.add_mid_list(mid_list[i]);

			// ｷｬﾘｱ情報設定
			for (i = 0; i < car_count; i++)
			{
				TCAR_INFO obj_info1 = new TCAR_INFO();
				// If any carrier lookup fails, obj_info is cleared and -1 is returned, so
				// btnSetInfo_Click stores nothing.
				ret = EngAPI.M_CAR.get(car_list[i],ref obj_info1);
				if (ret < 0)
				{
					obj_info.clear();
					return -1;
				}
				// The list type's + operator appends the carrier record. The local copy is then
				// disposed.
				obj_info.car_list += obj_info1;
				obj_info1.Dispose();
			}

			// ｺｰﾄﾞ情報設定
			for (i = 0; i < ceid_count; i++)
			{
				obj_info.ceid_list += ceid_list[cbCeid.SelectedIndex];
			}
			return 0;
		}

		/// <summary>
		/// Fills the fixed option lists. The cbState order is the numeric state sent by
		/// btnSetState_Click, and cbCmd's text is passed unchanged as the S16F5 command. The
		/// defaults are start flag "0" and recipe method "1".
		/// </summary>
		private void setup_state_list()
		{
			cbState.Items.Clear();
			cbState.Items.Add("QUEUED");
			cbState.Items.Add("SETTING_UP");
			cbState.Items.Add("WAITING_FOR_START");
			cbState.Items.Add("PROCESSING");
			cbState.Items.Add("PROCESS_COMPLETE");
			cbState.Items.Add("(RESERVED)");
			cbState.Items.Add("PAUSING");
			cbState.SelectedIndex = 0;

			cbMid.Items.Clear();
			// Exactly 25 MIDs are added, matching the 25-entry mid_list in set_prj_info.
			for (Int32 i = 0; i < 25; i++)
			{
				cbMid.Items.Add("MID-" + i.ToString());
			}
			cbMid.SelectedIndex = 0;

			cbStart.SelectedIndex = 0;
			cbPr.SelectedIndex = 1;

			cbCmd.Items.Clear();
			cbCmd.Items.Add("ABORT");
			cbCmd.Items.Add("STOP");
			cbCmd.Items.Add("CANCEL");
			cbCmd.Items.Add("PAUSE");
			cbCmd.Items.Add("RESUME");
			cbCmd.Items.Add("START");
			cbCmd.SelectedIndex = 0;

		}

		/// <summary>
		/// Index 0 (CARRIER) enables the carrier count and ID controls. Any other index, OTHERS
		/// included, enables the MID controls instead.
		/// </summary>
		private void cbMF_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			Int32 index = cbMF.SelectedIndex;
			if (index == 0)
			{
				label4.Enabled = true;
				txtCarCount.Enabled = true;
				label5.Enabled = true;
				cbCarid.Enabled = true;
				
				label22.Enabled = false;
				txtMidCount.Enabled = false;
				label21.Enabled = false;
				cbMid.Enabled = false;
			}
			else
			{
				label4.Enabled = false;
				txtCarCount.Enabled = false;
				label5.Enabled = false;
				cbCarid.Enabled = false;

				label22.Enabled = true;
				txtMidCount.Enabled = true;
				label21.Enabled = true;
				cbMid.Enabled = true;
			}
		}

		/// <summary>
		/// Sends the command in cbCmd for the selected job. One parameter pair from the two text
		/// boxes is added only when cbCount's second item is chosen. The reply is shown as function
		/// 6.
		/// </summary>
		private void btnS16F5_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "") return;

			cmd_info = new TPRJ_CMD_INFO(id, cbCmd.Text);
			Int32 para_index = cbCount.SelectedIndex;
			if (para_index > 0)
			{
				cmd_info.add_para(txtParacmd.Text, txtParavalue.Text);
			}

			class_SendS16F5 cSendS16F5 = new class_SendS16F5();
			erinfo5 = new TPRJ_ERR_INFO();

			Int32 ret;

			if (formMain.fm.get_send_mode() == 0)
			{
				ret = cSendS16F5.SendS16F5(cmd_info, cback_s16f5, 1605);
				OutLog("  send_class.send_S16F5() ei = " + ret.ToString());
			}
			else
			{
				ret = cSendS16F5.SendS16F5_wait(cmd_info, ref erinfo5);
				OutLog("  S16F5 send_wait() ei = " + ret.ToString());
				if (ret == 0)
				{
					disp_prj_info.disp_TPRJ_ERR_INFO(6, erinfo5);
				}
			}
		}

		/// <summary>
		/// The reply is shown only when end_status is 0, but errinfo is disposed in every case.
		/// </summary>
		private static Int32 callback_S16F5(Int32 end_status, TPRJ_ERR_INFO errinfo, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F5 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_prj_info.disp_TPRJ_ERR_INFO(6, errinfo);
			}
			errinfo.Dispose();
			return 0;
		}


		/// <summary>
		/// Sends the stored record for the selected ID as is, so edits made in the form reach it
		/// only after btnSetInfo_Click has saved them. The timer calls this handler too.
		/// </summary>
		private void btnS16F11_Click(object sender, System.EventArgs e)
		{
			String id = get_id();
			if (id == "")
			{
				go_flag = 0;	// nothing sent: the repeat goes on
				return;
			}

			TPRJ_INFO prj_info = new TPRJ_INFO();
			Int32 ret = EngAPI.M_PRJ.get(id, ref prj_info);
			if (ret < 0)
			{
				OutLog("prj_info.get error");
				go_flag = 0;	// nothing sent: the repeat goes on
			}
			else
			{
				erinfo11 = new TPRJ_ERR_INFO();
				class_SendS16F11 cSendS16F11 = new class_SendS16F11();

				if (formMain.fm.get_send_mode() == 0)
				{
					ret = cSendS16F11.SendS16F11(prj_info, cback_s16f11,1611);
					if (ret < 0) go_flag = 0;	// no callback will come: the repeat goes on
					OutLog("  send_class.send_S16F11() ei = " + ret.ToString());
				}
				else
				{
					ret = cSendS16F11.SendS16F11_wait(prj_info, ref erinfo11);
					OutLog("  S16F11 send_wait() ei = " + ret.ToString());
					go_flag = 0;	// the reply is in: the repeat goes on
					if (ret == 0)
					{
						disp_prj_info.disp_TPRJ_ERR_INFO(12, erinfo11);
					}
				}
			}
		}
		/// <summary>
		/// The reply is logged and shown as function 12 when end_status is 0, and errinfo is
		/// disposed in every case.
		/// </summary>
		private static Int32 callback_S16F11(Int32 end_status, TPRJ_ERR_INFO errinfo, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F11 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_prj_info.disp_TPRJ_ERR_INFO(12, errinfo);
			}
			errinfo.Dispose();
			// go_flag goes back to 0 here (or in btnS16F11_Click when no callback comes). Repeated
			// sending therefore moves on by one S16F11 per reply, not per tick.
			go_flag = 0;
			return 0;
		}


		/// <summary>
		/// Wraps the selected job in a one-element list. A failed lookup only logs and sends
		/// nothing. The id_count check uses the count from the last list refresh.
		/// </summary>
		private void btnS16F15_Click(object sender, System.EventArgs e)
		{
			if (id_count == 0) return;

			class_SendS16F15 cSendS16F15 = new class_SendS16F15();
			TPRJ_LIST prj_list = new TPRJ_LIST();

			String id = get_id();
			if (id == "") return;

			TPRJ_INFO prj_info = new TPRJ_INFO();
			Int32 ret = EngAPI.M_PRJ.get(id, ref prj_info);
			if (ret < 0)
			{
				OutLog(" prjid = " + id + " not found");
			}
			else
			{
				TPRJ_INFO[] para = { prj_info };
				prj_list.set(para, 1);

				erinfo15 = new TMPRJ_ERR_INFO();

				if (formMain.fm.get_send_mode() == 0)
				{
					ret = cSendS16F15.SendS16F15(prj_list, cback_s16f15,1615);
					OutLog("  send_class.send_S16F15() ei = " + ret.ToString());
				}
				else
				{
					ret = cSendS16F15.SendS16F15_wait(prj_list, ref erinfo15);
					OutLog("  S16F15 send_wait() ei = " + ret.ToString());
					if (ret == 0)
					{
						disp_prj_info.disp_TMPRJ_ERR_INFO(16, erinfo15);
					}
				}
			}
		}
		/// <summary>
		/// Shows the multi-job reply as function 16 when end_status is 0, and disposes errinfo in
		/// every case.
		/// </summary>
		private static Int32 callback_S16F15(Int32 end_status, TMPRJ_ERR_INFO errinfo, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F15 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_prj_info.disp_TMPRJ_ERR_INFO(16, errinfo);
			}
			errinfo.Dispose();
			return 0;
		}


		/// <summary>
		/// Dequeues the job named by cbId.Text without calling get_id. The id_count guard is the
		/// only check that a job list was loaded.
		/// </summary>
		private void btnS16F17_Click(object sender, System.EventArgs e)
		{
			if (id_count == 0) return;
			class_SendS16F17 cSendS16F17 = new class_SendS16F17();

			erinfo17 = new TMPRJ_ERR_INFO();
			TPRJ_DEQ_INFO deq_list = new TPRJ_DEQ_INFO();
			deq_list.add(cbId.Text);

			Int32 ret;

			if (formMain.fm.get_send_mode() == 0)
			{
				ret = cSendS16F17.SendS16F17(deq_list, cback_s16f17, 1617);
				OutLog("  send_class.send_S16F17() ei = " + ret.ToString());
			}
			else
			{
				ret = cSendS16F17.SendS16F17_wait(deq_list, ref erinfo17);
				OutLog("  S16F17 send_wait() ei = " + ret.ToString());
				if (ret == 0)
				{
					disp_prj_info.disp_TMPRJ_ERR_INFO(18, erinfo17);
				}
			}
		}

		/// <summary>
		/// Shows the dequeue reply as function 18 when end_status is 0, and disposes errinfo in
		/// every case.
		/// </summary>
		private static Int32 callback_S16F17(Int32 end_status, TMPRJ_ERR_INFO errinfo, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F17 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_prj_info.disp_TMPRJ_ERR_INFO(18, errinfo);
			}
			errinfo.Dispose();
			return 0;
		}

		/// <summary>
		/// Needs no job ID. The wait call fills list19, and callback mode hands the list to
		/// callback_S16F19.
		/// </summary>
		private void btnS16F19_Click(object sender, System.EventArgs e)
		{
			class_SendS16F19 cSendS16F19 = new class_SendS16F19();
			list19 = new TPRJ_STATE_LIST();

			Int32 ret;

			if (formMain.fm.get_send_mode() == 0)
			{
				ret = cSendS16F19.SendS16F19(cback_s16f19, 1619);
				OutLog("  send_class.send_S16F19() ei = " + ret.ToString());
			}
			else
			{
				ret = cSendS16F19.SendS16F19_wait(ref list19);
				OutLog("  S16F19 send_wait() ei = " + ret.ToString());
				if (ret == 0)
				{
					disp_prj_info.disp_TPRJ_STATE_LIST(list19);
				}
			}
		}
		/// <summary>
		/// Needs no job ID. In wait mode the returned count is stored in prj_space and logged.
		/// </summary>
		private void btnS16F21_Click(object sender, System.EventArgs e)
		{
			class_SendS16F21 cSendS16F21 = new class_SendS16F21();

			Int32 ret;

			if (formMain.fm.get_send_mode() == 0)
			{
				ret = cSendS16F21.SendS16F21(cback_s16f21, 1621);
				OutLog("  send_class.send_S16F21() ei = " + ret.ToString());
			}
			else
			{
				ret = cSendS16F21.SendS16F21_wait(ref prj_space);
				OutLog("  S16F21 send_wait() ei = " + ret.ToString());
				if (ret == 0)
				{
					OutLog("    prj space = " + prj_space.ToString());
				}
			}
		}

		/// <summary>
		/// Shows the job state list only when end_status is 0, and disposes it in every case.
		/// </summary>
		private static Int32 callback_S16F19(Int32 end_status, TPRJ_STATE_LIST list, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F19 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				disp_prj_info.disp_TPRJ_STATE_LIST(list);
			}
			list.Dispose();
			return 0;
		}
		/// <summary>
		/// Receives only a count, so there is no reply object to dispose. The count is logged when
		/// end_status is 0.
		/// </summary>
		private static Int32 callback_S16F21(Int32 end_status, Int32 count, UInt32 upara)
		{
			DshLog.log("  ! send_class send_S16F21 Callback() end_status = " + end_status.ToString() + "\n");
			if (end_status == 0)
			{
				DshLog.log("       prj space = " + count.ToString());
			}
			return 0;
		}


		/// <summary>
		/// Resets the counter and starts a 1000 ms timer. go_flag is not reset, so if an earlier
		/// send is still unanswered, ticks skip until it is cleared.
		/// </summary>
		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			t_count = 0;

			timer1.Interval = 1000;
			timer1.Enabled = true;
			btnEnable.Enabled = false;
			btnDisable.Enabled = true;
		}

		/// <summary>
		/// Stops the ticks without touching go_flag, so a pending callback_S16F11 still clears it.
		/// </summary>
		private void btnDisable_Click(object sender, System.EventArgs e)
		{
			timer1.Enabled = false;
			btnEnable.Enabled = true;
			btnDisable.Enabled = false;
		}

		/// <summary>
		/// The timer is stopped while the handler runs and restarted at the end, so the next
		/// interval counts from when the handler finishes. In wait mode that includes the whole
		/// blocking send.
		/// </summary>
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			timer1.Enabled = false;
			if (go_flag == 0)
			{
				// The flag is set before the send, so a tick that arrives during or after the send
				// skips sending until callback_S16F11 (or btnS16F11_Click, when no callback comes)
				// clears it.
				go_flag = 1;

				// Counts sends started, not replies. For example, if three ticks start sends and
				// the third reply is still pending, txtCount shows 3.
				t_count = t_count + 1;
				txtCount.Text = t_count.ToString();
				btnS16F11_Click(sender, e);
			}
			timer1.Enabled = true;
		}
	}
}
