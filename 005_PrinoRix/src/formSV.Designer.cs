namespace PrinoRix
{
    partial class formSV
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cbSelMsg = new System.Windows.Forms.ComboBox();
            this.cbInterval = new System.Windows.Forms.ComboBox();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.btnCont = new System.Windows.Forms.Button();
            this.btnS1F11 = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.label4 = new System.Windows.Forms.Label();
            this.btnSetArrayPos = new System.Windows.Forms.Button();
            this.btnGetArrayPos = new System.Windows.Forms.Button();
            this.btnGetArray = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.btnVidListSizeZero = new System.Windows.Forms.Button();
            this.btnSetListOne = new System.Windows.Forms.Button();
            this.btnSetListAll = new System.Windows.Forms.Button();
            this.btnVidListSize = new System.Windows.Forms.Button();
            this.txtListSize = new System.Windows.Forms.TextBox();
            this.txtVidCount = new System.Windows.Forms.TextBox();
            this.btnSetupEventEnabled = new System.Windows.Forms.Button();
            this.btnChangeSizeZero = new System.Windows.Forms.Button();
            this.btnChangeSize = new System.Windows.Forms.Button();
            this.btnSetArrayVal = new System.Windows.Forms.Button();
            this.btnGetArrayVal = new System.Windows.Forms.Button();
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.btnSetArray = new System.Windows.Forms.Button();
            this.gbS1Fx = new System.Windows.Forms.GroupBox();
            this.lstId = new System.Windows.Forms.ListBox();
            this.btnS1f3 = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.label7 = new System.Windows.Forms.Label();
            this.btnReset = new System.Windows.Forms.Button();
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
            this.txtVal = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnGetList = new System.Windows.Forms.Button();
            this.gbS1Fx.SuspendLayout();
            this.SuspendLayout();
            //
            //cbSelMsg
            //
            this.cbSelMsg.Items.AddRange(new object[] {"S1F3", "S1F11"});
            this.cbSelMsg.Location = new System.Drawing.Point(9, 208);
            this.cbSelMsg.Name = "cbSelMsg";
            this.cbSelMsg.Size = new System.Drawing.Size(73, 20);
            this.cbSelMsg.TabIndex = 103;
            this.cbSelMsg.Text = "comboBox1";
            //
            //cbInterval
            //
            this.cbInterval.Items.AddRange(new object[] {"10", "50", "100", "500", "1000", "2000", "3000", "4000", "5000"});
            this.cbInterval.Location = new System.Drawing.Point(8, 235);
            this.cbInterval.Name = "cbInterval";
            this.cbInterval.Size = new System.Drawing.Size(73, 20);
            this.cbInterval.TabIndex = 101;
            this.cbInterval.Text = "comboBox1";
            //
            //txtCount
            //
            this.txtCount.Location = new System.Drawing.Point(87, 235);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(48, 19);
            this.txtCount.TabIndex = 84;
            this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            //
            //btnCont
            //
            this.btnCont.Location = new System.Drawing.Point(8, 182);
            this.btnCont.Name = "btnCont";
            this.btnCont.Size = new System.Drawing.Size(104, 23);
            this.btnCont.TabIndex = 100;
            this.btnCont.Text = "連続送信";
            //
            //btnS1F11
            //
            this.btnS1F11.Location = new System.Drawing.Point(8, 150);
            this.btnS1F11.Name = "btnS1F11";
            this.btnS1F11.Size = new System.Drawing.Size(104, 23);
            this.btnS1F11.TabIndex = 98;
            this.btnS1F11.Text = "S1F11送信";
            //
            //timer1
            //
            this.timer1.Interval = 1000;
            //
            //label4
            //
            this.label4.Location = new System.Drawing.Point(177, 21);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(59, 14);
            this.label4.TabIndex = 99;
            this.label4.Text = "IDﾘｽﾄ";
            //
            //btnSetArrayPos
            //
            this.btnSetArrayPos.Location = new System.Drawing.Point(259, 142);
            this.btnSetArrayPos.Name = "btnSetArrayPos";
            this.btnSetArrayPos.Size = new System.Drawing.Size(104, 23);
            this.btnSetArrayPos.TabIndex = 157;
            this.btnSetArrayPos.Text = "変数値設定 pos";
            //
            //btnGetArrayPos
            //
            this.btnGetArrayPos.Location = new System.Drawing.Point(259, 171);
            this.btnGetArrayPos.Name = "btnGetArrayPos";
            this.btnGetArrayPos.Size = new System.Drawing.Size(104, 23);
            this.btnGetArrayPos.TabIndex = 155;
            this.btnGetArrayPos.Text = "変数値取得 - pos";
            //
            //btnGetArray
            //
            this.btnGetArray.Location = new System.Drawing.Point(259, 100);
            this.btnGetArray.Name = "btnGetArray";
            this.btnGetArray.Size = new System.Drawing.Size(104, 23);
            this.btnGetArray.TabIndex = 154;
            this.btnGetArray.Text = "変数値取得 size";
            //
            //label5
            //
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label5.Location = new System.Drawing.Point(43, 329);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(46, 11);
            this.label5.TabIndex = 153;
            this.label5.Text = "ﾘｽﾄｻｲｽﾞ";
            //
            //label6
            //
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label6.Location = new System.Drawing.Point(166, 329);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(33, 11);
            this.label6.TabIndex = 152;
            this.label6.Text = "VID数";
            //
            //btnVidListSizeZero
            //
            this.btnVidListSizeZero.Location = new System.Drawing.Point(131, 365);
            this.btnVidListSizeZero.Name = "btnVidListSizeZero";
            this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
            this.btnVidListSizeZero.TabIndex = 151;
            this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
            //
            //btnSetListOne
            //
            this.btnSetListOne.Location = new System.Drawing.Point(11, 394);
            this.btnSetListOne.Name = "btnSetListOne";
            this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
            this.btnSetListOne.TabIndex = 150;
            this.btnSetListOne.Text = "List vid1個設定";
            //
            //btnSetListAll
            //
            this.btnSetListAll.Location = new System.Drawing.Point(131, 394);
            this.btnSetListAll.Name = "btnSetListAll";
            this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
            this.btnSetListAll.TabIndex = 149;
            this.btnSetListAll.Text = "List 全vid設定";
            //
            //btnVidListSize
            //
            this.btnVidListSize.Location = new System.Drawing.Point(11, 365);
            this.btnVidListSize.Name = "btnVidListSize";
            this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
            this.btnVidListSize.TabIndex = 148;
            this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
            //
            //txtListSize
            //
            this.txtListSize.Location = new System.Drawing.Point(45, 343);
            this.txtListSize.Name = "txtListSize";
            this.txtListSize.Size = new System.Drawing.Size(28, 19);
            this.txtListSize.TabIndex = 147;
            this.txtListSize.Text = "8";
            this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //txtVidCount
            //
            this.txtVidCount.Location = new System.Drawing.Point(168, 343);
            this.txtVidCount.Name = "txtVidCount";
            this.txtVidCount.Size = new System.Drawing.Size(28, 19);
            this.txtVidCount.TabIndex = 146;
            this.txtVidCount.Text = "8";
            this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //btnSetupEventEnabled
            //
            this.btnSetupEventEnabled.Enabled = false;
            this.btnSetupEventEnabled.Location = new System.Drawing.Point(131, 423);
            this.btnSetupEventEnabled.Name = "btnSetupEventEnabled";
            this.btnSetupEventEnabled.Size = new System.Drawing.Size(104, 23);
            this.btnSetupEventEnabled.TabIndex = 145;
            this.btnSetupEventEnabled.Text = "VList CE設定例";
            //
            //btnChangeSizeZero
            //
            this.btnChangeSizeZero.Location = new System.Drawing.Point(142, 298);
            this.btnChangeSizeZero.Name = "btnChangeSizeZero";
            this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
            this.btnChangeSizeZero.TabIndex = 144;
            this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
            //
            //btnChangeSize
            //
            this.btnChangeSize.Location = new System.Drawing.Point(10, 298);
            this.btnChangeSize.Name = "btnChangeSize";
            this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
            this.btnChangeSize.TabIndex = 143;
            this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
            //
            //btnSetArrayVal
            //
            this.btnSetArrayVal.Location = new System.Drawing.Point(130, 269);
            this.btnSetArrayVal.Name = "btnSetArrayVal";
            this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
            this.btnSetArrayVal.TabIndex = 142;
            this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
            //
            //btnGetArrayVal
            //
            this.btnGetArrayVal.Location = new System.Drawing.Point(10, 269);
            this.btnGetArrayVal.Name = "btnGetArrayVal";
            this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
            this.btnGetArrayVal.TabIndex = 141;
            this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
            //
            //btnShowDgv
            //
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnShowDgv.Location = new System.Drawing.Point(11, 423);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 140;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            //
            //label3
            //
            this.label3.Location = new System.Drawing.Point(19, 131);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(68, 16);
            this.label3.TabIndex = 97;
            this.label3.Text = "一覧要求";
            //
            //btnSetArray
            //
            this.btnSetArray.Location = new System.Drawing.Point(259, 71);
            this.btnSetArray.Name = "btnSetArray";
            this.btnSetArray.Size = new System.Drawing.Size(104, 23);
            this.btnSetArray.TabIndex = 156;
            this.btnSetArray.Text = "変数値設定 size";
            //
            //gbS1Fx
            //
            this.gbS1Fx.Controls.Add(this.cbSelMsg);
            this.gbS1Fx.Controls.Add(this.cbInterval);
            this.gbS1Fx.Controls.Add(this.txtCount);
            this.gbS1Fx.Controls.Add(this.btnCont);
            this.gbS1Fx.Controls.Add(this.label4);
            this.gbS1Fx.Controls.Add(this.btnS1F11);
            this.gbS1Fx.Controls.Add(this.label3);
            this.gbS1Fx.Controls.Add(this.lstId);
            this.gbS1Fx.Controls.Add(this.btnS1f3);
            this.gbS1Fx.Controls.Add(this.btnAdd);
            this.gbS1Fx.Controls.Add(this.label7);
            this.gbS1Fx.Controls.Add(this.btnReset);
            this.gbS1Fx.Location = new System.Drawing.Point(10, 452);
            this.gbS1Fx.Name = "gbS1Fx";
            this.gbS1Fx.Size = new System.Drawing.Size(255, 268);
            this.gbS1Fx.TabIndex = 139;
            this.gbS1Fx.TabStop = false;
            this.gbS1Fx.Text = "SV S1F3, S1F11送信";
            //
            //lstId
            //
            this.lstId.FormattingEnabled = true;
            this.lstId.ItemHeight = 12;
            this.lstId.Location = new System.Drawing.Point(121, 38);
            this.lstId.Name = "lstId";
            this.lstId.Size = new System.Drawing.Size(120, 184);
            this.lstId.TabIndex = 96;
            //
            //btnS1f3
            //
            this.btnS1f3.Location = new System.Drawing.Point(8, 100);
            this.btnS1f3.Name = "btnS1f3";
            this.btnS1f3.Size = new System.Drawing.Size(104, 23);
            this.btnS1f3.TabIndex = 93;
            this.btnS1f3.Text = "S1F3送信";
            //
            //btnAdd
            //
            this.btnAdd.Location = new System.Drawing.Point(8, 48);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(104, 23);
            this.btnAdd.TabIndex = 85;
            this.btnAdd.Text = "SVIDﾘｽﾄAdd";
            //
            //label7
            //
            this.label7.Location = new System.Drawing.Point(21, 85);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(59, 18);
            this.label7.TabIndex = 83;
            this.label7.Text = "SV要求";
            //
            //btnReset
            //
            this.btnReset.Location = new System.Drawing.Point(8, 19);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(104, 23);
            this.btnReset.TabIndex = 80;
            this.btnReset.Text = "SVIDﾘｽﾄReset";
            //
            //btnGetAll
            //
            this.btnGetAll.Location = new System.Drawing.Point(131, 70);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new System.Drawing.Size(104, 24);
            this.btnGetAll.TabIndex = 138;
            this.btnGetAll.Text = "ID全情報取得";
            //
            //btnQuit
            //
            this.btnQuit.Location = new System.Drawing.Point(205, 724);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(59, 23);
            this.btnQuit.TabIndex = 137;
            this.btnQuit.Text = "閉じる";
            //
            //btnGetUnits
            //
            this.btnGetUnits.Location = new System.Drawing.Point(131, 238);
            this.btnGetUnits.Name = "btnGetUnits";
            this.btnGetUnits.Size = new System.Drawing.Size(104, 23);
            this.btnGetUnits.TabIndex = 136;
            this.btnGetUnits.Text = "物理単位名取得";
            //
            //btnCheckVal
            //
            this.btnCheckVal.Location = new System.Drawing.Point(11, 238);
            this.btnCheckVal.Name = "btnCheckVal";
            this.btnCheckVal.Size = new System.Drawing.Size(104, 23);
            this.btnCheckVal.TabIndex = 135;
            this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
            //
            //btnGetArraySize
            //
            this.btnGetArraySize.Location = new System.Drawing.Point(131, 206);
            this.btnGetArraySize.Name = "btnGetArraySize";
            this.btnGetArraySize.Size = new System.Drawing.Size(104, 23);
            this.btnGetArraySize.TabIndex = 134;
            this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
            //
            //btnGetMax
            //
            this.btnGetMax.Location = new System.Drawing.Point(11, 206);
            this.btnGetMax.Name = "btnGetMax";
            this.btnGetMax.Size = new System.Drawing.Size(104, 23);
            this.btnGetMax.TabIndex = 133;
            this.btnGetMax.Text = "最大値取得";
            //
            //btnGetFormat
            //
            this.btnGetFormat.Location = new System.Drawing.Point(131, 174);
            this.btnGetFormat.Name = "btnGetFormat";
            this.btnGetFormat.Size = new System.Drawing.Size(104, 23);
            this.btnGetFormat.TabIndex = 132;
            this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
            //
            //btnGetMin
            //
            this.btnGetMin.Location = new System.Drawing.Point(11, 174);
            this.btnGetMin.Name = "btnGetMin";
            this.btnGetMin.Size = new System.Drawing.Size(104, 23);
            this.btnGetMin.TabIndex = 131;
            this.btnGetMin.Text = "最小値取得";
            //
            //btnGetName
            //
            this.btnGetName.Location = new System.Drawing.Point(131, 142);
            this.btnGetName.Name = "btnGetName";
            this.btnGetName.Size = new System.Drawing.Size(104, 23);
            this.btnGetName.TabIndex = 130;
            this.btnGetName.Text = "変数名取得";
            //
            //btnGetNominal
            //
            this.btnGetNominal.Location = new System.Drawing.Point(11, 142);
            this.btnGetNominal.Name = "btnGetNominal";
            this.btnGetNominal.Size = new System.Drawing.Size(104, 23);
            this.btnGetNominal.TabIndex = 129;
            this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
            //
            //btnGetVal
            //
            this.btnGetVal.Location = new System.Drawing.Point(131, 110);
            this.btnGetVal.Name = "btnGetVal";
            this.btnGetVal.Size = new System.Drawing.Size(104, 23);
            this.btnGetVal.TabIndex = 128;
            this.btnGetVal.Text = "変数値取得";
            //
            //btnSetVal
            //
            this.btnSetVal.Location = new System.Drawing.Point(11, 110);
            this.btnSetVal.Name = "btnSetVal";
            this.btnSetVal.Size = new System.Drawing.Size(104, 23);
            this.btnSetVal.TabIndex = 127;
            this.btnSetVal.Text = "変数値設定";
            //
            //txtVal
            //
            this.txtVal.Location = new System.Drawing.Point(67, 38);
            this.txtVal.Name = "txtVal";
            this.txtVal.Size = new System.Drawing.Size(168, 19);
            this.txtVal.TabIndex = 125;
            //
            //label2
            //
            this.label2.Location = new System.Drawing.Point(11, 38);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 16);
            this.label2.TabIndex = 124;
            this.label2.Text = "値入力";
            //
            //cbId
            //
            this.cbId.Location = new System.Drawing.Point(67, 6);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 123;
            this.cbId.Text = "comboBox1";
            //
            //label1
            //
            this.label1.Location = new System.Drawing.Point(11, 6);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 122;
            this.label1.Text = "SVID選択";
            //
            //btnGetList
            //
            this.btnGetList.Location = new System.Drawing.Point(11, 70);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 126;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            //
            //formSV
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 12.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(366, 751);
            this.Controls.Add(this.btnSetArrayPos);
            this.Controls.Add(this.btnGetArrayPos);
            this.Controls.Add(this.btnGetArray);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.btnVidListSizeZero);
            this.Controls.Add(this.btnSetListOne);
            this.Controls.Add(this.btnSetListAll);
            this.Controls.Add(this.btnVidListSize);
            this.Controls.Add(this.txtListSize);
            this.Controls.Add(this.txtVidCount);
            this.Controls.Add(this.btnSetupEventEnabled);
            this.Controls.Add(this.btnChangeSizeZero);
            this.Controls.Add(this.btnChangeSize);
            this.Controls.Add(this.btnSetArrayVal);
            this.Controls.Add(this.btnGetArrayVal);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnSetArray);
            this.Controls.Add(this.gbS1Fx);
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
            this.Controls.Add(this.txtVal);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnGetList);
            this.Name = "formSV";
            this.Text = "formSV";
            this.gbS1Fx.ResumeLayout(false);
            this.gbS1Fx.PerformLayout();
            this.Load += new System.EventHandler(this.formSV_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSV_FormClosing);
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
            this.btnGetName.Click += new System.EventHandler(this.btnGetName_Click);
            this.btnSetVal.Click += new System.EventHandler(this.btnSetVal_Click);
            this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
            this.btnGetNominal.Click += new System.EventHandler(this.btnGetNominal_Click);
            this.btnGetMin.Click += new System.EventHandler(this.btnGetMin_Click);
            this.btnGetMax.Click += new System.EventHandler(this.btnGetMax_Click);
            this.btnGetFormat.Click += new System.EventHandler(this.btnGetFormat_Click);
            this.btnGetArraySize.Click += new System.EventHandler(this.btnGetArraySize_Click);
            this.btnCheckVal.Click += new System.EventHandler(this.btnCheckVal_Click);
            this.btnGetUnits.Click += new System.EventHandler(this.btnGetUnits_Click);
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.btnS1f3.Click += new System.EventHandler(this.btnS1f3_Click);
            this.btnS1F11.Click += new System.EventHandler(this.btnS1F11_Click);
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            this.btnCont.Click += new System.EventHandler(this.btnCont_Click);
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
            this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
            this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
            this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
            this.btnSetupEventEnabled.Click += new System.EventHandler(this.btnSetupEventEnabled_Click);
            this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
            this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
            this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
            this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
            this.btnSetArray.Click += new System.EventHandler(this.btnSetArray_Click);
            this.btnGetArray.Click += new System.EventHandler(this.btnGetArray_Click);
            this.btnSetArrayPos.Click += new System.EventHandler(this.btnSetArrayPos_Click);
            this.btnGetArrayPos.Click += new System.EventHandler(this.btnGetArrayPos_Click);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.ComboBox cbSelMsg;
        internal System.Windows.Forms.ComboBox cbInterval;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Button btnCont;
        internal System.Windows.Forms.Button btnS1F11;
        internal System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnSetArrayPos;
        internal System.Windows.Forms.Button btnGetArrayPos;
        internal System.Windows.Forms.Button btnGetArray;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Button btnVidListSizeZero;
        internal System.Windows.Forms.Button btnSetListOne;
        internal System.Windows.Forms.Button btnSetListAll;
        internal System.Windows.Forms.Button btnVidListSize;
        private System.Windows.Forms.TextBox txtListSize;
        private System.Windows.Forms.TextBox txtVidCount;
        internal System.Windows.Forms.Button btnSetupEventEnabled;
        internal System.Windows.Forms.Button btnChangeSizeZero;
        internal System.Windows.Forms.Button btnChangeSize;
        internal System.Windows.Forms.Button btnSetArrayVal;
        internal System.Windows.Forms.Button btnGetArrayVal;
        internal System.Windows.Forms.Button btnShowDgv;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Button btnSetArray;
        private System.Windows.Forms.GroupBox gbS1Fx;
        private System.Windows.Forms.ListBox lstId;
        internal System.Windows.Forms.Button btnS1f3;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.Button btnReset;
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
        internal System.Windows.Forms.TextBox txtVal;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnGetList;
    }
}
