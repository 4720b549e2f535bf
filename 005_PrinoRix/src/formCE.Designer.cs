namespace PrinoRix
{
    partial class formCE
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cbOnOff = new System.Windows.Forms.ComboBox();
            this.getAllRpid = new System.Windows.Forms.Button();
            this.btnGetRpid = new System.Windows.Forms.Button();
            this.btnGetEnabled = new System.Windows.Forms.Button();
            this.btnSetEnable = new System.Windows.Forms.Button();
            this.btnName = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnCount = new System.Windows.Forms.Button();
            this.cbOrder = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.cbTarget = new System.Windows.Forms.ComboBox();
            this.btnS2F37 = new System.Windows.Forms.Button();
            this.gbS2F35 = new System.Windows.Forms.GroupBox();
            this.btnS2F35AllSend = new System.Windows.Forms.Button();
            this.cbOrderP = new System.Windows.Forms.ComboBox();
            this.lstRpid = new System.Windows.Forms.ListBox();
            this.label13 = new System.Windows.Forms.Label();
            this.btnS2F35 = new System.Windows.Forms.Button();
            this.btnAddRpid = new System.Windows.Forms.Button();
            this.cbRpId = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.txtRpidCount = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.btnInitLink = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.btnInit = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.labS6F15 = new System.Windows.Forms.Label();
            this.btnS6F15 = new System.Windows.Forms.Button();
            this.btnGetContent = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.gbS6F11 = new System.Windows.Forms.GroupBox();
            this.label15 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.txtLimit = new System.Windows.Forms.TextBox();
            this.cbFixed = new System.Windows.Forms.ComboBox();
            this.txtS6F11Count = new System.Windows.Forms.TextBox();
            this.cbInterval = new System.Windows.Forms.ComboBox();
            this.label14 = new System.Windows.Forms.Label();
            this.btnContS6F11 = new System.Windows.Forms.Button();
            this.btnNEvent = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.gbS2F35.SuspendLayout();
            this.gbS6F11.SuspendLayout();
            this.SuspendLayout();
            // 
            // cbOnOff
            // 
            this.cbOnOff.Items.AddRange(new object[] {
            "OFF(0)",
            "ON(1)"});
            this.cbOnOff.Location = new System.Drawing.Point(137, 138);
            this.cbOnOff.Name = "cbOnOff";
            this.cbOnOff.Size = new System.Drawing.Size(60, 20);
            this.cbOnOff.TabIndex = 61;
            this.cbOnOff.Text = "OFF(0)";
            // 
            // getAllRpid
            // 
            this.getAllRpid.Location = new System.Drawing.Point(16, 242);
            this.getAllRpid.Name = "getAllRpid";
            this.getAllRpid.Size = new System.Drawing.Size(104, 23);
            this.getAllRpid.TabIndex = 60;
            this.getAllRpid.Text = "全ﾘﾝｸRP取得";
            this.getAllRpid.Click += new System.EventHandler(this.getAllRpid_Click);
            // 
            // btnGetRpid
            // 
            this.btnGetRpid.Location = new System.Drawing.Point(16, 214);
            this.btnGetRpid.Name = "btnGetRpid";
            this.btnGetRpid.Size = new System.Drawing.Size(104, 23);
            this.btnGetRpid.TabIndex = 59;
            this.btnGetRpid.Text = "ﾘﾝｸRP取得";
            this.btnGetRpid.Click += new System.EventHandler(this.btnGetRpid_Click);
            // 
            // btnGetEnabled
            // 
            this.btnGetEnabled.Location = new System.Drawing.Point(220, 138);
            this.btnGetEnabled.Name = "btnGetEnabled";
            this.btnGetEnabled.Size = new System.Drawing.Size(104, 23);
            this.btnGetEnabled.TabIndex = 58;
            this.btnGetEnabled.Text = "有効/無効取得";
            this.btnGetEnabled.Click += new System.EventHandler(this.btnGetEnabled_Click);
            // 
            // btnSetEnable
            // 
            this.btnSetEnable.Location = new System.Drawing.Point(16, 136);
            this.btnSetEnable.Name = "btnSetEnable";
            this.btnSetEnable.Size = new System.Drawing.Size(104, 23);
            this.btnSetEnable.TabIndex = 57;
            this.btnSetEnable.Text = "有効/無効設定";
            this.btnSetEnable.Click += new System.EventHandler(this.btnSetEnable_Click);
            // 
            // btnName
            // 
            this.btnName.Location = new System.Drawing.Point(238, 34);
            this.btnName.Name = "btnName";
            this.btnName.Size = new System.Drawing.Size(104, 23);
            this.btnName.TabIndex = 56;
            this.btnName.Text = "CE名取得";
            this.btnName.Click += new System.EventHandler(this.btnName_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(289, 650);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(53, 23);
            this.btnQuit.TabIndex = 55;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(5, 34);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 54;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(64, 5);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 53;
            this.cbId.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 5);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 52;
            this.label1.Text = "CEID選択";
            // 
            // btnCount
            // 
            this.btnCount.Location = new System.Drawing.Point(220, 214);
            this.btnCount.Name = "btnCount";
            this.btnCount.Size = new System.Drawing.Size(104, 23);
            this.btnCount.TabIndex = 64;
            this.btnCount.Text = "ﾘﾝｸRP数取得";
            this.btnCount.Click += new System.EventHandler(this.btnCount_Click);
            // 
            // cbOrder
            // 
            this.cbOrder.FormattingEnabled = true;
            this.cbOrder.Items.AddRange(new object[] {
            " 0",
            " 1",
            " 2",
            " 3",
            " 4",
            " 5",
            " 6",
            " 7",
            " 8",
            " 9",
            " 10",
            " 11",
            " 12",
            " 13",
            " 14",
            " 15"});
            this.cbOrder.Location = new System.Drawing.Point(126, 233);
            this.cbOrder.Name = "cbOrder";
            this.cbOrder.Size = new System.Drawing.Size(62, 20);
            this.cbOrder.TabIndex = 85;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(126, 214);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 16);
            this.label2.TabIndex = 63;
            this.label2.Text = "順位(0,1,2..)";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(12, 191);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(132, 15);
            this.label3.TabIndex = 88;
            this.label3.Text = "ｲﾍﾞﾝﾄﾚﾎﾟｰﾄ有効/無効";
            // 
            // cbTarget
            // 
            this.cbTarget.Items.AddRange(new object[] {
            "個別",
            "全部"});
            this.cbTarget.Location = new System.Drawing.Point(137, 170);
            this.cbTarget.Name = "cbTarget";
            this.cbTarget.Size = new System.Drawing.Size(60, 20);
            this.cbTarget.TabIndex = 87;
            this.cbTarget.Text = "comboBox1";
            // 
            // btnS2F37
            // 
            this.btnS2F37.Location = new System.Drawing.Point(16, 167);
            this.btnS2F37.Name = "btnS2F37";
            this.btnS2F37.Size = new System.Drawing.Size(104, 23);
            this.btnS2F37.TabIndex = 86;
            this.btnS2F37.Text = "S2F37送信";
            this.btnS2F37.Click += new System.EventHandler(this.btnS2F37_Click);
            // 
            // gbS2F35
            // 
            this.gbS2F35.Controls.Add(this.btnS2F35AllSend);
            this.gbS2F35.Controls.Add(this.cbOrderP);
            this.gbS2F35.Controls.Add(this.lstRpid);
            this.gbS2F35.Controls.Add(this.label13);
            this.gbS2F35.Controls.Add(this.btnS2F35);
            this.gbS2F35.Controls.Add(this.btnAddRpid);
            this.gbS2F35.Controls.Add(this.cbRpId);
            this.gbS2F35.Controls.Add(this.label12);
            this.gbS2F35.Controls.Add(this.label11);
            this.gbS2F35.Controls.Add(this.txtRpidCount);
            this.gbS2F35.Controls.Add(this.label10);
            this.gbS2F35.Controls.Add(this.label9);
            this.gbS2F35.Controls.Add(this.btnInitLink);
            this.gbS2F35.Controls.Add(this.label8);
            this.gbS2F35.Controls.Add(this.label7);
            this.gbS2F35.Controls.Add(this.txtCount);
            this.gbS2F35.Controls.Add(this.label6);
            this.gbS2F35.Controls.Add(this.btnInit);
            this.gbS2F35.Controls.Add(this.label5);
            this.gbS2F35.Location = new System.Drawing.Point(-1, 301);
            this.gbS2F35.Name = "gbS2F35";
            this.gbS2F35.Size = new System.Drawing.Size(343, 345);
            this.gbS2F35.TabIndex = 91;
            this.gbS2F35.TabStop = false;
            this.gbS2F35.Text = "Link Event Report";
            // 
            // btnS2F35AllSend
            // 
            this.btnS2F35AllSend.Location = new System.Drawing.Point(20, 308);
            this.btnS2F35AllSend.Name = "btnS2F35AllSend";
            this.btnS2F35AllSend.Size = new System.Drawing.Size(127, 30);
            this.btnS2F35AllSend.TabIndex = 99;
            this.btnS2F35AllSend.Text = "S2F35全CEID送信";
            this.btnS2F35AllSend.Click += new System.EventHandler(this.btnS2F35AllSend_Click);
            // 
            // cbOrderP
            // 
            this.cbOrderP.FormattingEnabled = true;
            this.cbOrderP.Items.AddRange(new object[] {
            " 0",
            " 1",
            " 2",
            " 3",
            " 4",
            " 5",
            " 6",
            " 7",
            " 8",
            " 9",
            " 10",
            " 11",
            " 12",
            " 13",
            " 14",
            " 15"});
            this.cbOrderP.Location = new System.Drawing.Point(244, 102);
            this.cbOrderP.Name = "cbOrderP";
            this.cbOrderP.Size = new System.Drawing.Size(62, 20);
            this.cbOrderP.TabIndex = 97;
            // 
            // lstRpid
            // 
            this.lstRpid.FormattingEnabled = true;
            this.lstRpid.ItemHeight = 12;
            this.lstRpid.Location = new System.Drawing.Point(178, 202);
            this.lstRpid.Name = "lstRpid";
            this.lstRpid.Size = new System.Drawing.Size(148, 136);
            this.lstRpid.TabIndex = 96;
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(21, 255);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(142, 41);
            this.label13.TabIndex = 95;
            this.label13.Text = "S2F35を正常に送信できた\r\n場合、内部の情報を更新\r\nします。";
            // 
            // btnS2F35
            // 
            this.btnS2F35.Location = new System.Drawing.Point(20, 226);
            this.btnS2F35.Name = "btnS2F35";
            this.btnS2F35.Size = new System.Drawing.Size(104, 23);
            this.btnS2F35.TabIndex = 94;
            this.btnS2F35.Text = "S2F35送信";
            this.btnS2F35.Click += new System.EventHandler(this.btnS2F35_Click);
            // 
            // btnAddRpid
            // 
            this.btnAddRpid.Location = new System.Drawing.Point(20, 199);
            this.btnAddRpid.Name = "btnAddRpid";
            this.btnAddRpid.Size = new System.Drawing.Size(104, 23);
            this.btnAddRpid.TabIndex = 93;
            this.btnAddRpid.Text = "RPID追加登録";
            this.btnAddRpid.Click += new System.EventHandler(this.btnAddRpid_Click);
            // 
            // cbRpId
            // 
            this.cbRpId.Location = new System.Drawing.Point(77, 173);
            this.cbRpId.Name = "cbRpId";
            this.cbRpId.Size = new System.Drawing.Size(168, 20);
            this.cbRpId.TabIndex = 92;
            this.cbRpId.Text = "comboBox1";
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(21, 177);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(56, 16);
            this.label12.TabIndex = 91;
            this.label12.Text = "RPID選択";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(18, 153);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(266, 18);
            this.label11.TabIndex = 90;
            this.label11.Text = "以下、CEIDにﾘﾝｸするRPIDを順に設定してください。";
            // 
            // txtRpidCount
            // 
            this.txtRpidCount.Location = new System.Drawing.Point(244, 128);
            this.txtRpidCount.Name = "txtRpidCount";
            this.txtRpidCount.Size = new System.Drawing.Size(56, 19);
            this.txtRpidCount.TabIndex = 89;
            this.txtRpidCount.Text = "1";
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(129, 131);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(98, 19);
            this.label10.TabIndex = 88;
            this.label10.Text = "ﾘﾝｸするRPID数";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(130, 106);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(108, 19);
            this.label9.TabIndex = 87;
            this.label9.Text = "ﾘｽﾄ内CE順位(0～)";
            // 
            // btnInitLink
            // 
            this.btnInitLink.Location = new System.Drawing.Point(20, 103);
            this.btnInitLink.Name = "btnInitLink";
            this.btnInitLink.Size = new System.Drawing.Size(104, 23);
            this.btnInitLink.TabIndex = 85;
            this.btnInitLink.Text = "CEIDﾘﾝｸ初期化";
            this.btnInitLink.Click += new System.EventHandler(this.btnInitLink_Click);
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(18, 86);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(266, 18);
            this.label8.TabIndex = 84;
            this.label8.Text = "CEID設定順位(0,1...)とRPID数を設定し実行しｊます。";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(18, 68);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(246, 18);
            this.label7.TabIndex = 83;
            this.label7.Text = "画面左上のCEIDを選択してください。そして、";
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(208, 41);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(56, 19);
            this.txtCount.TabIndex = 82;
            this.txtCount.Text = "1";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(159, 46);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(43, 16);
            this.label6.TabIndex = 81;
            this.label6.Text = "CEID数";
            // 
            // btnInit
            // 
            this.btnInit.Location = new System.Drawing.Point(20, 39);
            this.btnInit.Name = "btnInit";
            this.btnInit.Size = new System.Drawing.Size(104, 23);
            this.btnInit.TabIndex = 80;
            this.btnInit.Text = "CEIDﾘｽﾄ初期化";
            this.btnInit.Click += new System.EventHandler(this.btnInit_Click);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(34, 18);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(266, 18);
            this.label5.TabIndex = 79;
            this.label5.Text = "S2F35で送信したいCEID数を設定し実行します。";
            // 
            // labS6F15
            // 
            this.labS6F15.Location = new System.Drawing.Point(126, 278);
            this.labS6F15.Name = "labS6F15";
            this.labS6F15.Size = new System.Drawing.Size(101, 15);
            this.labS6F15.TabIndex = 90;
            this.labS6F15.Text = "ｲﾍﾞﾝﾄﾚﾎﾟｰﾄ要求";
            // 
            // btnS6F15
            // 
            this.btnS6F15.Location = new System.Drawing.Point(16, 270);
            this.btnS6F15.Name = "btnS6F15";
            this.btnS6F15.Size = new System.Drawing.Size(104, 23);
            this.btnS6F15.TabIndex = 89;
            this.btnS6F15.Text = "S6F15送信";
            this.btnS6F15.Click += new System.EventHandler(this.btnS6F15_Click);
            // 
            // btnGetContent
            // 
            this.btnGetContent.Location = new System.Drawing.Point(220, 242);
            this.btnGetContent.Name = "btnGetContent";
            this.btnGetContent.Size = new System.Drawing.Size(104, 23);
            this.btnGetContent.TabIndex = 92;
            this.btnGetContent.Text = "CEｺﾝﾃﾝﾄ取得";
            this.btnGetContent.Click += new System.EventHandler(this.btnGetContent_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(243, 0);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(47, 23);
            this.btnRefresh.TabIndex = 95;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // gbS6F11
            // 
            this.gbS6F11.Controls.Add(this.label15);
            this.gbS6F11.Controls.Add(this.label4);
            this.gbS6F11.Controls.Add(this.txtLimit);
            this.gbS6F11.Controls.Add(this.cbFixed);
            this.gbS6F11.Controls.Add(this.txtS6F11Count);
            this.gbS6F11.Controls.Add(this.cbInterval);
            this.gbS6F11.Controls.Add(this.label14);
            this.gbS6F11.Controls.Add(this.btnContS6F11);
            this.gbS6F11.Controls.Add(this.btnNEvent);
            this.gbS6F11.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.gbS6F11.Location = new System.Drawing.Point(-1, 60);
            this.gbS6F11.Name = "gbS6F11";
            this.gbS6F11.Size = new System.Drawing.Size(343, 72);
            this.gbS6F11.TabIndex = 96;
            this.gbS6F11.TabStop = false;
            this.gbS6F11.Text = "イベント通知";
            // 
            // label15
            // 
            this.label15.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label15.Location = new System.Drawing.Point(229, 22);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(53, 18);
            this.label15.TabIndex = 21;
            this.label15.Text = "実施回数";
            // 
            // label4
            // 
            this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label4.Location = new System.Drawing.Point(202, 50);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(82, 16);
            this.label4.TabIndex = 20;
            this.label4.Text = "回数 0:無制限";
            // 
            // txtLimit
            // 
            this.txtLimit.Location = new System.Drawing.Point(283, 44);
            this.txtLimit.Name = "txtLimit";
            this.txtLimit.Size = new System.Drawing.Size(57, 19);
            this.txtLimit.TabIndex = 19;
            this.txtLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cbFixed
            // 
            this.cbFixed.Items.AddRange(new object[] {
            "ID順番",
            "ID固定"});
            this.cbFixed.Location = new System.Drawing.Point(125, 44);
            this.cbFixed.Name = "cbFixed";
            this.cbFixed.Size = new System.Drawing.Size(71, 20);
            this.cbFixed.TabIndex = 18;
            // 
            // txtS6F11Count
            // 
            this.txtS6F11Count.Location = new System.Drawing.Point(283, 19);
            this.txtS6F11Count.Name = "txtS6F11Count";
            this.txtS6F11Count.Size = new System.Drawing.Size(57, 19);
            this.txtS6F11Count.TabIndex = 17;
            this.txtS6F11Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cbInterval
            // 
            this.cbInterval.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbInterval.Items.AddRange(new object[] {
            "   10",
            "   20",
            "   30",
            "   40",
            "   50",
            "   60",
            "   70",
            "   80",
            "   90",
            "  100",
            "  200",
            "  300",
            "  400",
            "  500",
            "  600",
            "  700",
            "  800",
            "  900",
            " 1000",
            " 1500",
            " 2000",
            " 2500",
            " 3000"});
            this.cbInterval.Location = new System.Drawing.Point(168, 18);
            this.cbInterval.Name = "cbInterval";
            this.cbInterval.Size = new System.Drawing.Size(59, 20);
            this.cbInterval.TabIndex = 16;
            // 
            // label14
            // 
            this.label14.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label14.Location = new System.Drawing.Point(124, 22);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(44, 18);
            this.label14.TabIndex = 15;
            this.label14.Text = "周期ms";
            // 
            // btnContS6F11
            // 
            this.btnContS6F11.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnContS6F11.Location = new System.Drawing.Point(6, 44);
            this.btnContS6F11.Name = "btnContS6F11";
            this.btnContS6F11.Size = new System.Drawing.Size(115, 23);
            this.btnContS6F11.TabIndex = 2;
            this.btnContS6F11.Text = "連続送信開始";
            this.btnContS6F11.Click += new System.EventHandler(this.btnContS6F11_Click);
            // 
            // btnNEvent
            // 
            this.btnNEvent.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnNEvent.Location = new System.Drawing.Point(7, 16);
            this.btnNEvent.Name = "btnNEvent";
            this.btnNEvent.Size = new System.Drawing.Size(114, 23);
            this.btnNEvent.TabIndex = 0;
            this.btnNEvent.Text = "ｲﾍﾞﾝﾄ通知(S6F11)";
            this.btnNEvent.Click += new System.EventHandler(this.btnNEvent_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnShowDgv.Location = new System.Drawing.Point(122, 34);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 106;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            // 
            // formCE
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(346, 674);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnName);
            this.Controls.Add(this.gbS6F11);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnGetContent);
            this.Controls.Add(this.gbS2F35);
            this.Controls.Add(this.labS6F15);
            this.Controls.Add(this.btnS6F15);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbTarget);
            this.Controls.Add(this.btnS2F37);
            this.Controls.Add(this.cbOrder);
            this.Controls.Add(this.btnCount);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbOnOff);
            this.Controls.Add(this.getAllRpid);
            this.Controls.Add(this.btnGetRpid);
            this.Controls.Add(this.btnGetEnabled);
            this.Controls.Add(this.btnSetEnable);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formCE";
            this.Text = "formCE";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formCE_FormClosing);
            this.Load += new System.EventHandler(this.formCE_Load);
            this.gbS2F35.ResumeLayout(false);
            this.gbS2F35.PerformLayout();
            this.gbS6F11.ResumeLayout(false);
            this.gbS6F11.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.ComboBox cbOnOff;
        internal System.Windows.Forms.Button getAllRpid;
        internal System.Windows.Forms.Button btnGetRpid;
        internal System.Windows.Forms.Button btnGetEnabled;
        internal System.Windows.Forms.Button btnSetEnable;
        internal System.Windows.Forms.Button btnName;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnCount;
        internal System.Windows.Forms.ComboBox cbOrder;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.ComboBox cbTarget;
        internal System.Windows.Forms.Button btnS2F37;
        private System.Windows.Forms.GroupBox gbS2F35;
        internal System.Windows.Forms.ComboBox cbOrderP;
        private System.Windows.Forms.ListBox lstRpid;
        internal System.Windows.Forms.Label label13;
        internal System.Windows.Forms.Button btnS2F35;
        internal System.Windows.Forms.Button btnAddRpid;
        internal System.Windows.Forms.ComboBox cbRpId;
        internal System.Windows.Forms.Label label12;
        internal System.Windows.Forms.Label label11;
        internal System.Windows.Forms.TextBox txtRpidCount;
        internal System.Windows.Forms.Label label10;
        internal System.Windows.Forms.Label label9;
        internal System.Windows.Forms.Button btnInitLink;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Button btnInit;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Label labS6F15;
        internal System.Windows.Forms.Button btnS6F15;
        internal System.Windows.Forms.Button btnGetContent;
        internal System.Windows.Forms.Button btnS2F35AllSend;
        internal System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.GroupBox gbS6F11;
        internal System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txtLimit;
        internal System.Windows.Forms.ComboBox cbFixed;
        private System.Windows.Forms.TextBox txtS6F11Count;
        internal System.Windows.Forms.ComboBox cbInterval;
        internal System.Windows.Forms.Label label14;
        internal System.Windows.Forms.Button btnContS6F11;
        internal System.Windows.Forms.Button btnNEvent;
        internal System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.Label label15;
        internal System.Windows.Forms.Button btnShowDgv;
    }
}
