/*
 * Shows and edits the EC entries of the engine, and sends S2F13, S2F15 and S2F29 requests for a
 * chosen list of IDs. On load, the ID and name list fills cbId. Most buttons call get_id or
 * get_idx to reload the shared ec_class record for the selected entry, then log or write one of
 * its fields. Sends run asynchronously with static callbacks or block until the reply, depending
 * on formMain's send mode. Callbacks clear go_flag and send WM_btn to h_this so that WndProc
 * updates the buttons. The timer starts a new send only while go_flag is 0, so at most one
 * timer-driven send is pending.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using CYVADOR;

namespace PrinoRix
{
	/// <summary>
	/// Windowクラスから派生します
	/// </summary>
	public class formEC : System.Windows.Forms.Form
	{

		// 定数
		private const int	MAX_ID		= 512;		//ID個数は512
		/// <summary>
		/// Sentinel returned by get_id and get_idx when no entry is selected or the engine marks it
		/// invalid.
		/// </summary>
		public  const uint	UNDEFID		= 0xffffffff;
		private const int	MAX_ARRAY_SIZE	= 256;
		
		/// <summary>
		/// Private window message that the callbacks send to this form. WParam is one of the BTN_
		/// values below, and a nonzero LParam re-enables that button.
		/// </summary>
		private const int	WM_btn = 3000;
		private const int	BTN_S2F13 = 0;
		private const int	BTN_S2F15 = 1;
		private const int	BTN_S2F29 = 2;

		// メンバ変数
		public	int				eqid;		//親フォームで生成した値を代入
		private formMain		fm;
		/// <summary>
		/// Static because the static callbacks have no instance; formEC_Load sets it to this form's
		/// handle.
		/// </summary>
		private static IntPtr	h_this;

		/// <summary>
		/// Number of valid entries in id_list and name_list, as returned by get_id_name_list.
		/// </summary>
		private int				id_count;
		/// <summary>
		/// Static, so the send list is shared by every formEC instance. btnAdd increments it,
		/// btnReset zeroes it, and the three send handlers read it.
		/// </summary>
		private static int		vid_count = 0;
		/// <summary>
		/// Parallel to name_list: index i here matches item i of cbId, which is how a combo
		/// selection becomes an ID.
		/// </summary>
		private uint[]			id_list		= new  uint[MAX_ID];
		private static uint[]	vid_list	= new  uint[MAX_ID];
		private string[]		name_list	= new  string[MAX_ID];
		/// <summary>
		/// Scratch record reused by nearly every handler; its contents belong to whichever call
		/// last loaded it.
		/// </summary>
		private TV_INFO			ec_class	= new  TV_INFO();

		/// <summary>
		/// Reply buffer for the waiting S2F13 path; it is replaced with a fresh object before each
		/// wait.
		/// </summary>
		private static TV_VALUE_LIST rsp_info213 = new TV_VALUE_LIST();
		private static class_SendS2F13 send_class = new class_SendS2F13();
		/// <summary>
		/// The callback delegates are kept in static fields, so the same delegate objects stay
		/// referenced for the life of the class while a send is pending.
		/// </summary>
		private static class_CALLBACK.callback_S2F14	cback_s2f13	= new class_CALLBACK.callback_S2F14(callback_S2F13);
		private static class_CALLBACK.callback_S2F16	cback_s2f15	= new class_CALLBACK.callback_S2F16(callback_S2F15);
		private static class_CALLBACK.callback_S2F30	cback_s2f29	= new class_CALLBACK.callback_S2F30(callback_S2F29);
		/// <summary>
		/// Filled by SendS2F29_wait and disposed after display.
		/// </summary>
		private TEC_NAME_LIST				v_list;

		/// <summary>
		/// 0 means no timer-driven send is in progress, 1 means one is. timer1_Tick sets it to 1,
		/// and each send path or callback puts it back to 0.
		/// </summary>
		private static int						go_flag		= 0;
		/// <summary>
		/// Element count passed to IntsToFormatData by btnSetArrayVal; btnChangeSize sets it to
		/// 100.
		/// </summary>
		private int								new_asize	= MAX_ARRAY_SIZE;

		private formDgv							f_dgv = null;
		/// <summary>
		/// Count of sends started by the timer, shown in txtCount.
		/// </summary>
		private static int						t_count		= 0;

		/// <summary>
		/// Test data for btnSetArrayVal, filled by setup_int4_list.
		/// </summary>
		private int[]							int4_list	= new int[MAX_ARRAY_SIZE];

		private int								max_list_size	= 8;
		/// <summary>
		/// Eight fixed IDs loaded by setup_vid_list for the link-list test buttons.
		/// </summary>
		private uint[]							list_vid		= new uint[8];		//ECvidリスト



		#region Windows フォーム デザイナで生成されたコード 
		internal System.Windows.Forms.Button btnGetAll;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetUnits;
		internal System.Windows.Forms.Button btnCheckVal;
		internal System.Windows.Forms.Button btnGetArraySize;
		internal System.Windows.Forms.Button btnGetMax;
		internal System.Windows.Forms.Button btnGetFormat;
		internal System.Windows.Forms.Button btnGetMin;
		internal System.Windows.Forms.Button btnGetName;
		internal System.Windows.Forms.Button btnGetNominal;
		internal System.Windows.Forms.Button btnGetVal;
		internal System.Windows.Forms.Button btnSetVal;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.TextBox txtVal;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox gbS2Fx;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Button btnS2F29;
		internal System.Windows.Forms.Label label3;
		private System.Windows.Forms.ListBox lstId;
		internal System.Windows.Forms.Button btnS2F15;
		internal System.Windows.Forms.Button btnS2F13;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Button btnAdd;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Button btnReset;
		private System.Windows.Forms.Timer timer1;
		internal System.Windows.Forms.ComboBox cbSelMsg;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Button btnEnable;
		internal System.Windows.Forms.Button btnDisable;
		internal System.Windows.Forms.Button btnShowDgv;
		internal System.Windows.Forms.Button btnChangeSizeZero;
		internal System.Windows.Forms.Button btnChangeSize;
		internal System.Windows.Forms.Button btnSetArrayVal;
		internal System.Windows.Forms.Button btnGetArrayVal;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox txtListSize;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.TextBox txtVidCount;
		internal System.Windows.Forms.Button btnVidListSizeZero;
		internal System.Windows.Forms.Button btnSetListOne;
		internal System.Windows.Forms.Button btnSetListAll;
		internal System.Windows.Forms.Button btnVidListSize;
		/// <summary> 
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		#endregion

		/// <summary>
		/// フォームクラスのコンストラクタ
		/// </summary>
		public formEC()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		~formEC()
		{
		}

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナで生成されたコード
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.btnGetAll = new System.Windows.Forms.Button();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnGetUnits = new System.Windows.Forms.Button();
			this.btnCheckVal = new System.Windows.Forms.Button();
			this.btnGetArraySize = new System.Windows.Forms.Button();
			this.btnGetMax = new System.Windows.Forms.Button();
			this.btnGetFormat = new System.Windows.Forms.Button();
			this.btnGetMin = new System.Windows.Forms.Button();
			this.btnGetName = new System.Windows.Forms.Button();
			this.btnGetNominal = new System.Windows.Forms.Button();
			this.btnGetVal = new System.Windows.Forms.Button();
			this.btnSetVal = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.txtVal = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.gbS2Fx = new System.Windows.Forms.GroupBox();
			this.cbSelMsg = new System.Windows.Forms.ComboBox();
			this.txtCount = new System.Windows.Forms.TextBox();
			this.btnEnable = new System.Windows.Forms.Button();
			this.btnDisable = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.btnS2F29 = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.lstId = new System.Windows.Forms.ListBox();
			this.btnS2F15 = new System.Windows.Forms.Button();
			this.btnS2F13 = new System.Windows.Forms.Button();
			this.label10 = new System.Windows.Forms.Label();
			this.btnAdd = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.btnReset = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.btnShowDgv = new System.Windows.Forms.Button();
			this.btnChangeSizeZero = new System.Windows.Forms.Button();
			this.btnChangeSize = new System.Windows.Forms.Button();
			this.btnSetArrayVal = new System.Windows.Forms.Button();
			this.btnGetArrayVal = new System.Windows.Forms.Button();
			this.label5 = new System.Windows.Forms.Label();
			this.txtListSize = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.txtVidCount = new System.Windows.Forms.TextBox();
			this.btnVidListSizeZero = new System.Windows.Forms.Button();
			this.btnSetListOne = new System.Windows.Forms.Button();
			this.btnSetListAll = new System.Windows.Forms.Button();
			this.btnVidListSize = new System.Windows.Forms.Button();
			this.gbS2Fx.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnGetAll
			// 
			this.btnGetAll.Location = new System.Drawing.Point(128, 71);
			this.btnGetAll.Name = "btnGetAll";
			this.btnGetAll.Size = new System.Drawing.Size(104, 24);
			this.btnGetAll.TabIndex = 67;
			this.btnGetAll.Text = "ID全情報取得";
			this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(219, 756);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(52, 23);
			this.btnQuit.TabIndex = 66;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnGetUnits
			// 
			this.btnGetUnits.Location = new System.Drawing.Point(128, 241);
			this.btnGetUnits.Name = "btnGetUnits";
			this.btnGetUnits.Size = new System.Drawing.Size(104, 23);
			this.btnGetUnits.TabIndex = 65;
			this.btnGetUnits.Text = "物理単位名取得";
			this.btnGetUnits.Click += new System.EventHandler(this.btnGetUnits_Click);
			// 
			// btnCheckVal
			// 
			this.btnCheckVal.Location = new System.Drawing.Point(8, 239);
			this.btnCheckVal.Name = "btnCheckVal";
			this.btnCheckVal.Size = new System.Drawing.Size(104, 23);
			this.btnCheckVal.TabIndex = 64;
			this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
			this.btnCheckVal.Click += new System.EventHandler(this.btnCheckVal_Click);
			// 
			// btnGetArraySize
			// 
			this.btnGetArraySize.Location = new System.Drawing.Point(128, 207);
			this.btnGetArraySize.Name = "btnGetArraySize";
			this.btnGetArraySize.Size = new System.Drawing.Size(104, 23);
			this.btnGetArraySize.TabIndex = 63;
			this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
			this.btnGetArraySize.Click += new System.EventHandler(this.btnGetArraySize_Click);
			// 
			// btnGetMax
			// 
			this.btnGetMax.Location = new System.Drawing.Point(8, 207);
			this.btnGetMax.Name = "btnGetMax";
			this.btnGetMax.Size = new System.Drawing.Size(104, 23);
			this.btnGetMax.TabIndex = 62;
			this.btnGetMax.Text = "最大値取得";
			this.btnGetMax.Click += new System.EventHandler(this.btnGetMax_Click);
			// 
			// btnGetFormat
			// 
			this.btnGetFormat.Location = new System.Drawing.Point(128, 175);
			this.btnGetFormat.Name = "btnGetFormat";
			this.btnGetFormat.Size = new System.Drawing.Size(104, 23);
			this.btnGetFormat.TabIndex = 61;
			this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
			this.btnGetFormat.Click += new System.EventHandler(this.btnGetFormat_Click);
			// 
			// btnGetMin
			// 
			this.btnGetMin.Location = new System.Drawing.Point(8, 175);
			this.btnGetMin.Name = "btnGetMin";
			this.btnGetMin.Size = new System.Drawing.Size(104, 23);
			this.btnGetMin.TabIndex = 60;
			this.btnGetMin.Text = "最小値取得";
			this.btnGetMin.Click += new System.EventHandler(this.btnGetMin_Click);
			// 
			// btnGetName
			// 
			this.btnGetName.Location = new System.Drawing.Point(128, 143);
			this.btnGetName.Name = "btnGetName";
			this.btnGetName.Size = new System.Drawing.Size(104, 23);
			this.btnGetName.TabIndex = 59;
			this.btnGetName.Text = "変数名取得";
			this.btnGetName.Click += new System.EventHandler(this.btnGetName_Click);
			// 
			// btnGetNominal
			// 
			this.btnGetNominal.Location = new System.Drawing.Point(8, 143);
			this.btnGetNominal.Name = "btnGetNominal";
			this.btnGetNominal.Size = new System.Drawing.Size(104, 23);
			this.btnGetNominal.TabIndex = 58;
			this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
			this.btnGetNominal.Click += new System.EventHandler(this.btnGetNominal_Click);
			// 
			// btnGetVal
			// 
			this.btnGetVal.Location = new System.Drawing.Point(128, 111);
			this.btnGetVal.Name = "btnGetVal";
			this.btnGetVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetVal.TabIndex = 57;
			this.btnGetVal.Text = "変数値取得";
			this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
			// 
			// btnSetVal
			// 
			this.btnSetVal.Location = new System.Drawing.Point(8, 111);
			this.btnSetVal.Name = "btnSetVal";
			this.btnSetVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetVal.TabIndex = 56;
			this.btnSetVal.Text = "変数値設定";
			this.btnSetVal.Click += new System.EventHandler(this.btnSetVal_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(8, 71);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 55;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// txtVal
			// 
			this.txtVal.Location = new System.Drawing.Point(64, 39);
			this.txtVal.Name = "txtVal";
			this.txtVal.Size = new System.Drawing.Size(168, 19);
			this.txtVal.TabIndex = 54;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 39);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(48, 16);
			this.label2.TabIndex = 53;
			this.label2.Text = "値入力";
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 7);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(168, 20);
			this.cbId.TabIndex = 52;
			this.cbId.Text = "comboBox1";
			this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 7);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 16);
			this.label1.TabIndex = 51;
			this.label1.Text = "ECID選択";
			// 
			// gbS2Fx
			// 
			this.gbS2Fx.Controls.Add(this.cbSelMsg);
			this.gbS2Fx.Controls.Add(this.txtCount);
			this.gbS2Fx.Controls.Add(this.btnEnable);
			this.gbS2Fx.Controls.Add(this.btnDisable);
			this.gbS2Fx.Controls.Add(this.label4);
			this.gbS2Fx.Controls.Add(this.btnS2F29);
			this.gbS2Fx.Controls.Add(this.label3);
			this.gbS2Fx.Controls.Add(this.lstId);
			this.gbS2Fx.Controls.Add(this.btnS2F15);
			this.gbS2Fx.Controls.Add(this.btnS2F13);
			this.gbS2Fx.Controls.Add(this.label10);
			this.gbS2Fx.Controls.Add(this.btnAdd);
			this.gbS2Fx.Controls.Add(this.label7);
			this.gbS2Fx.Controls.Add(this.btnReset);
			this.gbS2Fx.Location = new System.Drawing.Point(8, 462);
			this.gbS2Fx.Name = "gbS2Fx";
			this.gbS2Fx.Size = new System.Drawing.Size(263, 288);
			this.gbS2Fx.TabIndex = 82;
			this.gbS2Fx.TabStop = false;
			this.gbS2Fx.Text = "EC S2F13, S2F15, S2F29送信";
			// 
			// cbSelMsg
			// 
			this.cbSelMsg.Items.AddRange(new object[] {
            "S2F13",
            "S2F15",
            "S2F29"});
			this.cbSelMsg.Location = new System.Drawing.Point(105, 262);
			this.cbSelMsg.Name = "cbSelMsg";
			this.cbSelMsg.Size = new System.Drawing.Size(95, 20);
			this.cbSelMsg.TabIndex = 107;
			this.cbSelMsg.Text = "comboBox1";
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(208, 234);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(44, 19);
			this.txtCount.TabIndex = 106;
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnEnable
			// 
			this.btnEnable.Location = new System.Drawing.Point(105, 233);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(95, 23);
			this.btnEnable.TabIndex = 105;
			this.btnEnable.Text = "連続送信開始";
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// btnDisable
			// 
			this.btnDisable.Location = new System.Drawing.Point(9, 233);
			this.btnDisable.Name = "btnDisable";
			this.btnDisable.Size = new System.Drawing.Size(90, 23);
			this.btnDisable.TabIndex = 104;
			this.btnDisable.Text = "連続送信停止";
			this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(177, 21);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(59, 14);
			this.label4.TabIndex = 99;
			this.label4.Text = "IDﾘｽﾄ";
			// 
			// btnS2F29
			// 
			this.btnS2F29.Location = new System.Drawing.Point(8, 196);
			this.btnS2F29.Name = "btnS2F29";
			this.btnS2F29.Size = new System.Drawing.Size(104, 23);
			this.btnS2F29.TabIndex = 98;
			this.btnS2F29.Text = "S2F29送信";
			this.btnS2F29.Click += new System.EventHandler(this.btnS2F29_Click);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(21, 181);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(68, 19);
			this.label3.TabIndex = 97;
			this.label3.Text = "一覧要求";
			// 
			// lstId
			// 
			this.lstId.FormattingEnabled = true;
			this.lstId.ItemHeight = 12;
			this.lstId.Location = new System.Drawing.Point(132, 38);
			this.lstId.Name = "lstId";
			this.lstId.Size = new System.Drawing.Size(120, 184);
			this.lstId.TabIndex = 96;
			// 
			// btnS2F15
			// 
			this.btnS2F15.Location = new System.Drawing.Point(8, 145);
			this.btnS2F15.Name = "btnS2F15";
			this.btnS2F15.Size = new System.Drawing.Size(104, 23);
			this.btnS2F15.TabIndex = 94;
			this.btnS2F15.Text = "S2F15送信";
			this.btnS2F15.Click += new System.EventHandler(this.btnS2F15_Click);
			// 
			// btnS2F13
			// 
			this.btnS2F13.Location = new System.Drawing.Point(8, 96);
			this.btnS2F13.Name = "btnS2F13";
			this.btnS2F13.Size = new System.Drawing.Size(104, 23);
			this.btnS2F13.TabIndex = 93;
			this.btnS2F13.Text = "S2F13送信";
			this.btnS2F13.Click += new System.EventHandler(this.btnS2F13_Click);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(21, 130);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(68, 19);
			this.label10.TabIndex = 88;
			this.label10.Text = "EC送信";
			// 
			// btnAdd
			// 
			this.btnAdd.Location = new System.Drawing.Point(8, 48);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(104, 23);
			this.btnAdd.TabIndex = 85;
			this.btnAdd.Text = "ECIDﾘｽﾄAdd";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(21, 81);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(59, 18);
			this.label7.TabIndex = 83;
			this.label7.Text = "EC要求";
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(8, 19);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(104, 23);
			this.btnReset.TabIndex = 80;
			this.btnReset.Text = "ECIDﾘｽﾄReset";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.btnShowDgv.Location = new System.Drawing.Point(8, 429);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 103;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// btnChangeSizeZero
			// 
			this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 302);
			this.btnChangeSizeZero.Name = "btnChangeSizeZero";
			this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSizeZero.TabIndex = 107;
			this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
			this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
			// 
			// btnChangeSize
			// 
			this.btnChangeSize.Location = new System.Drawing.Point(8, 302);
			this.btnChangeSize.Name = "btnChangeSize";
			this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSize.TabIndex = 106;
			this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
			this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
			// 
			// btnSetArrayVal
			// 
			this.btnSetArrayVal.Location = new System.Drawing.Point(128, 273);
			this.btnSetArrayVal.Name = "btnSetArrayVal";
			this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetArrayVal.TabIndex = 105;
			this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
			this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
			// 
			// btnGetArrayVal
			// 
			this.btnGetArrayVal.Location = new System.Drawing.Point(8, 273);
			this.btnGetArrayVal.Name = "btnGetArrayVal";
			this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetArrayVal.TabIndex = 104;
			this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
			this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label5.Location = new System.Drawing.Point(74, 328);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(46, 11);
			this.label5.TabIndex = 115;
			this.label5.Text = "ﾘｽﾄｻｲｽﾞ";
			// 
			// txtListSize
			// 
			this.txtListSize.Location = new System.Drawing.Point(77, 342);
			this.txtListSize.Name = "txtListSize";
			this.txtListSize.Size = new System.Drawing.Size(28, 19);
			this.txtListSize.TabIndex = 114;
			this.txtListSize.Text = "8";
			this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label6.Location = new System.Drawing.Point(133, 328);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(33, 11);
			this.label6.TabIndex = 113;
			this.label6.Text = "VID数";
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(136, 342);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(28, 19);
			this.txtVidCount.TabIndex = 112;
			this.txtVidCount.Text = "8";
			this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// btnVidListSizeZero
			// 
			this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 367);
			this.btnVidListSizeZero.Name = "btnVidListSizeZero";
			this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSizeZero.TabIndex = 111;
			this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
			this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
			// 
			// btnSetListOne
			// 
			this.btnSetListOne.Location = new System.Drawing.Point(8, 396);
			this.btnSetListOne.Name = "btnSetListOne";
			this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
			this.btnSetListOne.TabIndex = 110;
			this.btnSetListOne.Text = "List vid1個設定";
			this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
			// 
			// btnSetListAll
			// 
			this.btnSetListAll.Location = new System.Drawing.Point(128, 396);
			this.btnSetListAll.Name = "btnSetListAll";
			this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
			this.btnSetListAll.TabIndex = 109;
			this.btnSetListAll.Text = "List 全vid設定";
			this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
			// 
			// btnVidListSize
			// 
			this.btnVidListSize.Location = new System.Drawing.Point(8, 367);
			this.btnVidListSize.Name = "btnVidListSize";
			this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSize.TabIndex = 108;
			this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
			this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
			// 
			// formEC
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(274, 782);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.txtListSize);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.txtVidCount);
			this.Controls.Add(this.btnVidListSizeZero);
			this.Controls.Add(this.btnSetListOne);
			this.Controls.Add(this.btnSetListAll);
			this.Controls.Add(this.btnVidListSize);
			this.Controls.Add(this.btnChangeSizeZero);
			this.Controls.Add(this.btnChangeSize);
			this.Controls.Add(this.btnSetArrayVal);
			this.Controls.Add(this.btnGetArrayVal);
			this.Controls.Add(this.btnShowDgv);
			this.Controls.Add(this.gbS2Fx);
			this.Controls.Add(this.btnGetAll);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetUnits);
			this.Controls.Add(this.btnCheckVal);
			this.Controls.Add(this.btnGetArraySize);
			this.Controls.Add(this.btnGetMax);
			this.Controls.Add(this.btnGetFormat);
			this.Controls.Add(this.btnGetMin);
			this.Controls.Add(this.btnGetName);
			this.Controls.Add(this.btnGetNominal);
			this.Controls.Add(this.btnGetVal);
			this.Controls.Add(this.btnSetVal);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.txtVal);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formEC";
			this.Text = "formEC";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formEC_FormClosing);
			this.Load += new System.EventHandler(this.formEC_Load);
			this.gbS2Fx.ResumeLayout(false);
			this.gbS2Fx.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private void formEC_Load(object sender, System.EventArgs e)
		{
			// Takes the main form from its static field and places this window at the top,
			// directly to the right of it.
			this.fm	= formMain.fm;
			h_this	= this.Handle;
			this.Top  = 0;
			this.Left = fm.Left + fm.Width;
			
			//有効、無効設定
			if (fm.ck_equip()){
				// When ck_equip returns true, the whole S2F13/S2F15/S2F29 group is disabled.
				gbS2Fx.Enabled = false;
			}

			// ECid一覧をcombobox1に設定
			this.id_count = EngAPI.M_EC.get_id_name_list(this.id_list, name_list, MAX_ID);
			cbId.Items.Clear();
			if (this.id_count > 0)
			{
				// Setting SelectedIndex to 0 raises cbId_SelectedIndexChanged, which already calls
				// refresh_val.
				for (int	i=0;i<this.id_count;i++){ cbId.Items.Add(name_list[i]);}
				cbId.SelectedIndex = 0;
			}

			cbSelMsg.SelectedIndex = 0;
			timer1.Enabled = false;

			// With no entries nothing is selected, so refresh_val is skipped.
			if (this.id_count > 0) refresh_val();
		}

		private void formEC_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			ec_class.Dispose();	//念のため

			// Notifies the child grid form, clears the registered form reference, re-enables the
			// main form's button, then resets this form's info slot.
			post_closing();
			class_formid.fEC = null;
			fm.btnEc.Enabled = true;
			post_closing();
			PrinoRix.class_form_info.reset_form_info(class_form_info.FX_EC);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void OutLog(String str)
		{
			DshLog.log(str+"\n");
		}

		//-------- excor区分と要素idから形式idへ変換
		private uint get_idx()
		{
			// Same as get_id, but also logs the name and vid of the loaded entry when one is
			// found.
			uint	i,idx;

			idx = get_id();
			if (idx != UNDEFID)  OutLog(  "  vid : "+ec_class.name+" (" + ec_class.vid.ToString() + ")" );
			return idx;
		}

		/// <summary>
		/// Clears ec_class before reading so fields from the previous ID cannot survive a failed
		/// read. Returns UNDEFID when no ID is selected (no EC defined) or the engine marks the
		/// entry invalid; otherwise returns the selected ID.
		/// </summary>
		private uint get_id()
		{
			ec_class.clear();
			if (cbId.SelectedIndex < 0) return UNDEFID;
			uint	id			= id_list[cbId.SelectedIndex];
			int		ret_code	= EngAPI.M_EC.get(id, ref ec_class);
			if (!ec_class.valid){
				OutLog("!! ecid invalid");
				return UNDEFID;
			}
			return id;
		}

		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			OutLog("----- ECID List -----");

			/// 一応、確保する内容が変わっているか、をみる為に呼ぶ
			uint	idx,i,cou;
			idx = get_idx();

			// Reloads the list into the same arrays and logs each entry as index, ID padded to 5,
			// and name.
			cou = (uint)EngAPI.M_EC.get_id_name_list(this.id_list,this.name_list,MAX_ID);
			for (i = 0; i < cou; i++){
				OutLog("   " + i.ToString().PadLeft(3) +". = " + id_list[i].ToString().PadLeft(5) + " " + name_list[i]+"\n");
			}
		}

		
		//--- 全情報取得
		private void btnGetAll_Click(object sender, System.EventArgs e)
		{
			uint	idx,i;
			idx = get_idx();

			disp_v_info.disp_class_EC(ec_class);
		}


		//---- 変数名取得
		private void btnGetName_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			// get_idx leaves ec_class cleared or invalid on failure, so this check stops the
			// handler.
			if (!ec_class.valid) return;

			OutLog("    vname = "+ec_class.name);
		}

		//-------- 変数値設定
		private void btnSetVal_Click(object sender, System.EventArgs e)
		{
			uint		idx;
			idx = get_idx();
			
			if (!ec_class.valid) return;

			String	str_val = txtVal.Text;
			// Converts the text into a buffer in the variable's format. The buffer is freed by
			// FreeCoTaskMem below on both branches.
			IntPtr	v_val = class_dsh_lib.StringToFormatData(str_val, ec_class.format);
			// The local record accepts or rejects the value first; the engine is written only when
			// this returns 0 or more.
			int ret_code = ec_class.set_value(v_val);
			if (ret_code < 0) {OutLog("  !! set error");}
			else
			{
				EngAPI.M_EC.set_value(idx, v_val);
				OutLog("  set OK");
			}
			Marshal.FreeCoTaskMem(v_val);
		}


		//------- 変数値取得
		private void btnGetVal_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			String	value_str = "";
			// Formats ec_class.value by its format; on a failed lookup ec_class is already
			// cleared.
			int		ret_code = class_V_LIB.get_value_by_format(ec_class, ref value_str);
			OutLog(value_str);

			
			//LISTの場合はリンクリストを順に表示、のつもりだが・・・
			if (ec_class.link_v_count > 0)
			{
				// For a list variable, also logs each linked variable.
				OutLog("      - LIST items - v count = "+ec_class.link_v_count.ToString());
				disp_v_info.disp_linked_var(ec_class.link_v_count, ec_class.link_vid_list, 0);
			}
		}

		//------- nominal値取得
		private void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			// nominal, min and max are raw pointers decoded with the variable's format and array
			// size.
			String	val_str = class_dsh_lib.ptr_to_string_by_format(ec_class.nominal, ec_class.format, ec_class.asize);
			OutLog("    nominal = " + val_str);
		}

		//------ min値取得
		private void btnGetMin_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			String	val_str = class_dsh_lib.ptr_to_string_by_format(ec_class.min, ec_class.format, ec_class.asize);
			OutLog("    min     = " + val_str);
		}

		//------ max値取得
		private void btnGetMax_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			String	val_str = class_dsh_lib.ptr_to_string_by_format(ec_class.max, ec_class.format, ec_class.asize);
			OutLog("    max     = " + val_str);
		}

		//------- フォーマット取得
		private void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			if (!ec_class.valid) return;

			uint	idx;
			idx = get_idx();

			OutLog("    vname = "+ec_class.name);
			OutLog("    fmt   = " + 	HSMS.get_ic_name( ec_class.format));
		}

		//------ 配列ｻｲｽﾞ取得
		private void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			OutLog("    size    = " + ec_class.asize);
		}


		//---- 妥当値チェック
		private void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			if (!ec_class.valid) return;

			String	str_val = txtVal.Text;
			IntPtr	v_val = class_dsh_lib.StringToFormatData(str_val, ec_class.format);
			int ret_code = ec_class.check_value(v_val);
			
			// Codes 0, -2 and -3 mean in range, below min and above max; any other code is logged
			// as an ID error.
			if (ret_code == 0){	OutLog("        min >= val <= max");}
			else if (ret_code == -2){OutLog("        min < val");}
			else if (ret_code == -3){OutLog("        val > max");}
			else {OutLog("  !! id error");}

			Marshal.FreeCoTaskMem(v_val);
		}


		//----- 物理単位名取得
		private void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			OutLog("    units = " + ec_class.units);
		}


		//--- IDﾘｽﾄReset
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			lstId.Items.Clear();
			// Only the count is reset; old vid_list slots stay but are ignored until overwritten.
			vid_count = 0;
		}

		//--- IDﾘｽﾄ add
		private void btnAdd_Click(object sender, System.EventArgs e)
		{
			if (cbId.SelectedIndex < 0) return;
			uint	id			= id_list[cbId.SelectedIndex];
			lstId.Items.Add(cbId.Text);
			// Appends at the current count, so IDs are sent in the order they were added, and
			// duplicates are kept.
			vid_list[vid_count] = id;				//	使用しないかも
			vid_count++;
		}


		//-- S2F13 送信(複数)
		private void btnS2F13_Click(object sender, System.EventArgs e)
		{
			// Copies the first vid_count shared IDs into a fresh array of exactly that length.
			TVID_LIST	req_info = new TVID_LIST();
			req_info.count = vid_count;
			req_info.id_list = new uint[vid_count];
			for (int i = 0; i < vid_count; i++)
			{
				req_info.id_list[i] = vid_list[i];
			}

			// This local instance hides the static send_class field.
			class_SendS2F13 send_class = new class_SendS2F13();

			int ei;
			// Mode 0 sends asynchronously with 213 as the user parameter, which callback_S2F13
			// receives back as upara.
			if (formMain.fm.get_send_mode() == 0){
				//--非同期
				ei = send_class.SendS2F13(req_info, cback_s2f13, 213);
				// A negative result means no callback will come, so go_flag is cleared here.
				if (ei < 0)
				{
					go_flag = 0;
				}
				OutLog("  send_class.send_S2F13() ei = "+ei.ToString());
			}else{
				//--- 待合わせ
				rsp_info213 = new TV_VALUE_LIST();
				// Blocks until the reply arrives, then clears go_flag itself, because no callback
				// follows in this mode.
				ei = send_class.SendS2F13_wait(req_info, ref rsp_info213);
				OutLog("  S2F13 send_wait() ei = " + ei.ToString());
				if (ei == 0){
					disp_v_info.disp_TV_VALUE_LIST("----- EC value list -----", ref rsp_info213);
					rsp_info213.Dispose();
				}
				go_flag = 0;
			}
		}

		//------- S2F14 Callback
		private static int callback_S2F13(
			int end_status,
			TV_VALUE_LIST rsp_info,
			uint upara)
		{
			// Static: it reaches the form only through h_this and the static fields.
			DshLog.log("  ! send_class send_S2F13 Callback() end_status = " + end_status.ToString()+"\n");
			DshLog.log("    upara = " + upara.ToString()+"\n");
			if (end_status == 0){
				disp_v_info.disp_TV_VALUE_LIST("----- EC value list -----", ref rsp_info);
			}
			// The reply is disposed whether or not the send succeeded.
			rsp_info.Dispose();

			go_flag = 0;
			// SendMessage with LParam 1 makes WndProc enable btnS2F13 again.
			WinAPI.SendMessage(h_this, WM_btn, BTN_S2F13, 1);
			return 0;
		}

		//-- S2F15 送信(複数)
		private void btnS2F15_Click(object sender, System.EventArgs e)
		{
			TVID_VAL_LIST	req_info	= new TVID_VAL_LIST();
			class_SendS2F15 send_class	= new class_SendS2F15();

			// With an empty ID list nothing is sent, and go_flag is cleared so the timer goes on.
			if (vid_count == 0)
			{
				OutLog("  !! no ID setting");
				go_flag = 0;
			}
			else
			{
				for (int i = 0; i < vid_count; i++)
				{
					// ec_class is used as scratch for each listed ID, so after the loop it no
					// longer holds the combo selection until get_id runs again.
					EngAPI.M_EC.get(vid_list[i], ref ec_class);
					req_info.add(ec_class);
					ec_class.Dispose();
				}

				int ei = 0;
				if (fm.get_send_mode() == 0){
					//--非同期
					ei = send_class.Send2F15(req_info, cback_s2f15, 215);
					if (ei < 0)
					{
						go_flag = 0;
						// The send failed, so the button is enabled here rather than by the
						// callback.
						btnS2F15.Enabled = true;
					}
					OutLog("  send_class.send_S2F15() ei = " + ei.ToString());
				}else{
					//--- 待合わせ
					int		eac = 0;
					// On success, eac receives the acknowledge code from the reply.
					ei = send_class.SendS2F15_wait(req_info, ref eac);
					OutLog("  S2F15 send_wait() ei = " + ei.ToString());
					if (ei == 0){
						OutLog("    eac = "+eac.ToString());
					}
					go_flag = 0;
				}
				// The request is disposed after either send mode.
				req_info.Dispose();
			}
		}

		//-- S2F16 Callback
		private static int callback_S2F15(
			int end_status,
			int eac,
			uint upara)
		{
			DshLog.log("  ! send_class send_S2F15 Callback() end_status = " + end_status.ToString()+"\n");
			DshLog.log("    upara = " + upara.ToString()+"\n");
			if (end_status == 0){
				// eac is logged only for a successful exchange.
				DshLog.log("    eac   = "+eac.ToString());
			}

			go_flag = 0;
			WinAPI.SendMessage(h_this, WM_btn, BTN_S2F15, 1);
			return 0;
		}

		//-- S2F29 送信(複数)
		private void btnS2F29_Click(object sender, System.EventArgs e)
		{
			TVID_LIST	req_info	= new TVID_LIST();
			req_info.count = vid_count;
			req_info.id_list = new uint[vid_count];
			for (int i = 0; i < vid_count; i++)
			{
				req_info.id_list[i] = vid_list[i];
			}

			class_SendS2F29 send_class = new class_SendS2F29();
			
			int ei;
			if (fm.get_send_mode() == 0){
				//--非同期
				ei = send_class.SendS2F29(req_info, cback_s2f29, 229);
				if (ei < 0)
				{
					go_flag = 0;
					btnS2F29.Enabled = true;
				}
				OutLog("  send_class.send_S2F29() ei = "+ei.ToString());
			}else{
				//--- 待ち合わせ
				ei = send_class.SendS2F29_wait(req_info, ref v_list);
				OutLog("  S2F29 send_wait() ei = "+ei.ToString());
				if (ei == 0)
				{
					disp_v_info.disp_TEC_NAME_LIST(v_list);
					v_list.Dispose();
				}
				go_flag = 0;
			}
		}

		//--- S2F30 Callback
		private static int callback_S2F29(
			int	end_status,
			TEC_NAME_LIST v_list,
			uint upara)
		{
			DshLog.log("  ! send_class send_S2F29 Callback() end_status = "+end_status.ToString()+"\n");
			DshLog.log("    upara = " + upara.ToString()+"\n");
			if (end_status == 0){
				disp_v_info.disp_TEC_NAME_LIST(v_list);
			}
			v_list.Dispose();
			// This clears only the parameter, not the form's v_list field.
			v_list = null;
			go_flag = 0;

			
			WinAPI.SendMessage(h_this, WM_btn, BTN_S2F29, 1);
			return 0;
		}

		//--- 連続送信停止
		private void btnDisable_Click(object sender, System.EventArgs e)
		{
			timer1.Enabled		= false;
			btnEnable.Enabled	= true;
			btnDisable.Enabled	= false;
		}
		//--- 連続送信開始
		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			t_count = 0;
			// Ticks every 10 ms; txtCount shows the running count from 0.
			timer1.Interval		= 10;
			timer1.Enabled		= true;
			btnEnable.Enabled	= false;
			btnDisable.Enabled	= true;
		}
		//--
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			// The timer is stopped while the tick runs and restarted at the end, so the next
			// interval starts only after this handler returns.
			timer1.Enabled = false;
			if (go_flag == 0)
			{
				// An asynchronous send keeps go_flag at 1 until its callback or a failed send
				// resets it, and ticks before then do nothing.
				go_flag = 1;
				t_count ++;
				txtCount.Text = t_count.ToString();

				int		msg_id = cbSelMsg.SelectedIndex;
				// Index 0 sends S2F13 and 1 sends S2F15; any other index, including -1, sends
				// S2F29.
				if		(msg_id == 0) btnS2F13_Click(sender, e);	//S2F13送信
				else if (msg_id == 1) btnS2F15_Click(sender, e);	//S2F15送信
				else				  btnS2F29_Click(sender, e);	//S2F29送信
			}
			timer1.Enabled = true;
		}

		
		//------ Dialog終了時の送信元への情報通知処理
		[PermissionSet(SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc(ref Message m)
		{
			bool	flag;
			int		msg_id;

			switch (m.Msg)
			{
				case WM_btn:
					// Every WM_btn re-enables btnShowDgv and drops the f_dgv reference, whichever
					// button it names.
					btnShowDgv.Enabled = true;
					f_dgv = null;

					flag = true;
					// An LParam of 0 disables the named button; any other value enables it.
					if (m.LParam.ToInt32() == 0) flag = false;
					msg_id = m.WParam.ToInt32();
					switch (msg_id)
					{
						case BTN_S2F13:
							{btnS2F13.Enabled = flag; break;}
						case BTN_S2F15:
							{btnS2F15.Enabled = flag; break;}
						case BTN_S2F29:
							{btnS2F29.Enabled = flag; break;}
					}
					txtCount.Text = t_count.ToString();
					break;
			}
			// Every message, WM_btn included, still reaches the base handler.
			base.WndProc(ref m);
		}

		//-------------------------------------------- 情報一覧デバッグ用
		private void button1_Click(object sender, System.EventArgs e)
		{
			float			v2 = 1.234567F;
			double			v3 = 9.543;
			// Writes a float and then a double through the typed set_value overloads and logs each
			// return code.
			int				ei = EngAPI.M_EC.set_value(1028, v2);
			OutLog("  !! EC_Singletest. ei=" + ei.ToString());

			ei = EngAPI.M_EC.set_value(1029, v3);
			OutLog("  !! EC_Doubletest. ei=" + ei.ToString());
		}



		//------- 選択されたｺﾝﾎﾞﾎﾞｯｸｽ項目の値を、Textboxに表示
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			refresh_val();
		}

		/// <summary>
		/// Shows the selected entry's current value in txtVal, formatted by its format; it is
		/// called on load and on each combo change.
		/// </summary>
		private void refresh_val()
		{
			uint	idx;
			idx = get_id();
			if (idx == UNDEFID) return;		//ExitFunction

			txtVal.Text = class_dsh_lib.ptr_to_string_by_format(ec_class.value, ec_class.format);
		}


		//------- 情報一覧表
		private void btnShowDgv_Click(object sender, System.EventArgs e)
		{
			// A new grid form is created on every click; the button stays disabled until a WM_btn
			// message arrives.
			f_dgv = new formDgv();
			f_dgv.f_caller = this;
			//--- DataGrdiViewの表示・非表示, なければ作る
			f_dgv.set_XDGV(formDgv.XDGV_EC);	//DVID型
			btnShowDgv.Enabled = false;
			f_dgv.Show();
		}

		private void post_closing()
		{
			// Only a flag is set; the child form is not closed from here.
			if (f_dgv != null) f_dgv.close_flag = 1;			//子ﾀﾞｲｱﾛｸﾞへ通知する。
		}


		//---- 配列ﾃﾞｰﾀ取得
		private void btnGetArrayVal_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();
			if (!ec_class.valid) return;

			get_array_value_by_format();
		}

		//-------- int4_list配列に数値設定

		private void setup_int4_list()
		{
			for (int i = 0; i < MAX_ARRAY_SIZE; i++)
			{
				// Fills the array with i + 5, so index 0 holds 5 and index 255 holds 260.
				int4_list[i] = (i + 5);
			}
		}
		//---- 配列ﾃﾞｰﾀ設定
		private void btnSetArrayVal_Click(object sender, System.EventArgs e)
		{
			setup_int4_list();

			uint	idx;
			idx = get_idx();
			if (!ec_class.valid) return;

			// Each element is written in the variable's own format, a 0 byte after the last one.
			IntPtr	v_val = class_dsh_lib.IntsToFormatData(int4_list, new_asize, ec_class.format);
			int ret_code = ec_class.set_value(v_val);
			if (ret_code < 0) {OutLog("  !! set error");}
			else
			{
				EngAPI.M_EC.set_value(idx, v_val);
				OutLog("  set OK");
			}

			Marshal.FreeCoTaskMem(v_val);
		}


		// 表示用
		private void get_array_value_by_format()
		{
			// The array length comes from the record loaded by get_idx, not from new_asize.
			int asize = ec_class.asize;

			// Formats 0 and 16 are treated as L and A and are skipped. Other formats log every
			// element, or report an empty value pointer.
			if (ec_class.format == HSMS.ICODE_L || ec_class.format == HSMS.ICODE_A)		// L, A
			{
				OutLog("!! this variable : L or A , no operation");
			}
			else
			{
				if (ec_class.value == IntPtr.Zero)
				{OutLog(" !! no data");}
				else
				{
					OutLog("    value = " + class_dsh_lib.FormatDataToString(ec_class.value, asize, ec_class.format));
				}
			}
		}

		//------ 配列ｻｲｽﾞ変更（variableClass側のresize機能のテスト弱・まだやや怪しい）
		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			// Also changes what btnSetArrayVal writes, through new_asize.
			new_asize = 100;

			uint	idx;
			idx = get_idx();

			int	i = EngAPI.M_EC.resize_V_array(idx, new_asize);
			if (i < 0)
			{
				OutLog("!! ec_class.resize_array() error");
			}
		}
		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			uint	idx;
			idx = get_idx();

			// Resizes the selected entry's array to zero elements.
			int	i = EngAPI.M_EC.resize_V_array(idx, 0);
			if (i < 0)
			{
				OutLog("!! ec_class.resize_array_ZERO() error");
			}
		}


		//********** VidList

		private void setup_vid_list()
		{
			// IDs are stored in descending order, and each is then given a fixed value in the
			// engine.
			list_vid[0] = 1608;
			list_vid[1] = 1607;
			list_vid[2] = 1606;
			list_vid[3] = 1605;
			list_vid[4] = 1604;
			list_vid[5] = 1603;
			list_vid[6] = 1602;
			list_vid[7] = 1601;

			EngAPI.M_EC.set_value(1601, (uint)201);
			EngAPI.M_EC.set_value(1602, (uint)200);
			EngAPI.M_EC.set_value(1603, (uint)3111);
			EngAPI.M_EC.set_value(1604, (uint)15829);
			EngAPI.M_EC.set_value(1605, (uint)15859);
			EngAPI.M_EC.set_value(1606, (uint)15812);
			EngAPI.M_EC.set_value(1607, (uint)15826);
			EngAPI.M_EC.set_value(1608, (uint)15808);
		}

		//---- vidリスト　リンクリスト　ｻｲｽﾞ変更
		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			int		i;

			// int.Parse throws on empty or non-numeric text.
			max_list_size = int.Parse(txtListSize.Text.Trim());
			setup_vid_list();

			// Acts on ec_class.vid from whichever call last loaded ec_class, then reloads that
			// record on success.
			i = EngAPI.M_EC.resize_V_Linklist(ec_class.vid, max_list_size);
			if (i < 0)
			{
				OutLog("resize_L_VidList() error");
			}
			else
			{
				EngAPI.M_EC.get(ec_class.vid, ref ec_class);
				OutLog("resize_L_VidList() OK");
			}
		}

		//---- vidリスト　リンクリスト　ｻｲｽﾞ変更
		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			int		i;

			max_list_size = 0;

			i = EngAPI.M_EC.resize_V_Linklist(ec_class.vid, max_list_size);
			if (i < 0)
			{
				OutLog("resize_L_VidListZero() error");
			}
			else
			{
				EngAPI.M_EC.get(ec_class.vid, ref ec_class);
				txtListSize.Text = "0";
				OutLog("resize_V_Linklist() OK");
			}
		}

		//---- vidリスト　ﾍﾟｰｼﾞ単位で設定
		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			int		i;
			int		ei = 1;

			// This local hides the static vid_count. Values above 8 run past the eight slots of
			// list_vid.
			int		vid_count = int.Parse(txtVidCount.Text.Trim());

			setup_vid_list();
			for (i = 0; i < vid_count; i++)
			{
				// Each ID is written to its own slot i; the loop stops at the first negative
				// return.
				ei = EngAPI.M_EC.set_V_Linklist(ec_class.vid, list_vid[i], i);
				if (ei < 0)
				{
					OutLog("set_L_VidList() error  i=" + i.ToString());
					break;
				}
			}

			// ei starts at 1, so a count of 0 skips the reload. The reload happens only when the
			// last call returned exactly 0.
			if (ei == 0)
			{
				EngAPI.M_EC.get(ec_class.vid, ref ec_class);
				OutLog("set_L_VidList() OK");
			}
		}
		//---- vidリスト　一括で設定
		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int	vid_count = int.Parse(txtVidCount.Text.Trim());
			setup_vid_list();

			// Writes the first vid_count IDs of list_vid in one call.
			int ei = EngAPI.M_EC.set_V_Linklist_all(ec_class.vid, list_vid, vid_count);
			if (ei < 0)
			{
				OutLog("set_L_VidList() error");
			}
			else
			{
				EngAPI.M_EC.get(ec_class.vid, ref ec_class);
				OutLog("set_V_Linklist_all() OK");
			}
		}



	}
}
