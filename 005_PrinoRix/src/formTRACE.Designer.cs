namespace PrinoRix
{
    partial class formTRACE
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
            this.label2 = new System.Windows.Forms.Label();
            this.txtDsper = new System.Windows.Forms.TextBox();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.txtIndex = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.txtTotSmp = new System.Windows.Forms.TextBox();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDel = new System.Windows.Forms.Button();
            this.btnGet = new System.Windows.Forms.Button();
            this.btnSet = new System.Windows.Forms.Button();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.lstSvId = new System.Windows.Forms.ListBox();
            this.lstSvIdName = new System.Windows.Forms.ListBox();
            this.label8 = new System.Windows.Forms.Label();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnAddSvid = new System.Windows.Forms.Button();
            this.label7 = new System.Windows.Forms.Label();
            this.cbSvId = new System.Windows.Forms.ComboBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.txtRepgsz = new System.Windows.Forms.TextBox();
            this.txtDsper_time = new System.Windows.Forms.TextBox();
            this.txtSvCount = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.gbS2F23 = new System.Windows.Forms.GroupBox();
            this.btnS2F23 = new System.Windows.Forms.Button();
            this.btn_AllSet = new System.Windows.Forms.Button();
            this.btnS2F23_2 = new System.Windows.Forms.Button();
            this.btnS2F23_1 = new System.Windows.Forms.Button();
            this.btnS2F23_M = new System.Windows.Forms.Button();
            this.btn3IDSet = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.gbS2F23.SuspendLayout();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 48);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(90, 19);
            this.label2.TabIndex = 9;
            this.label2.Text = "DSPER(x 10ms)";
            // 
            // txtDsper
            // 
            this.txtDsper.Location = new System.Drawing.Point(96, 48);
            this.txtDsper.Name = "txtDsper";
            this.txtDsper.Size = new System.Drawing.Size(72, 19);
            this.txtDsper.TabIndex = 8;
            this.txtDsper.Text = "222222";
            this.txtDsper.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(72, 16);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 7;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 6;
            this.label1.Text = "TRID選択";
            // 
            // txtIndex
            // 
            this.txtIndex.Location = new System.Drawing.Point(120, 358);
            this.txtIndex.Name = "txtIndex";
            this.txtIndex.Size = new System.Drawing.Size(32, 19);
            this.txtIndex.TabIndex = 88;
            this.txtIndex.Text = "0";
            this.txtIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(4, 96);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(68, 16);
            this.label4.TabIndex = 13;
            this.label4.Text = "SV-COUNT";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(176, 72);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(72, 16);
            this.label6.TabIndex = 17;
            this.label6.Text = "REPGSZ";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(176, 48);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(88, 16);
            this.label5.TabIndex = 15;
            this.label5.Text = "DSPER_TIME";
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(260, 546);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(56, 24);
            this.btnQuit.TabIndex = 90;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(216, 358);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(88, 24);
            this.btnGetList.TabIndex = 87;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // txtTotSmp
            // 
            this.txtTotSmp.Location = new System.Drawing.Point(96, 72);
            this.txtTotSmp.Name = "txtTotSmp";
            this.txtTotSmp.Size = new System.Drawing.Size(72, 19);
            this.txtTotSmp.TabIndex = 10;
            this.txtTotSmp.Text = "textBox2";
            this.txtTotSmp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(8, 486);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(106, 24);
            this.btnEnable.TabIndex = 82;
            this.btnEnable.Text = "ﾄﾚｰｽ開始（Man)";
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDel
            // 
            this.btnDel.Location = new System.Drawing.Point(8, 454);
            this.btnDel.Name = "btnDel";
            this.btnDel.Size = new System.Drawing.Size(106, 24);
            this.btnDel.TabIndex = 81;
            this.btnDel.Text = "TRID削除";
            this.btnDel.Click += new System.EventHandler(this.btnDel_Click);
            // 
            // btnGet
            // 
            this.btnGet.Location = new System.Drawing.Point(8, 422);
            this.btnGet.Name = "btnGet";
            this.btnGet.Size = new System.Drawing.Size(106, 24);
            this.btnGet.TabIndex = 80;
            this.btnGet.Text = "ﾄﾚｰｽ情報取得";
            this.btnGet.Click += new System.EventHandler(this.btnGet_Click);
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(8, 390);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(106, 24);
            this.btnSet.TabIndex = 79;
            this.btnSet.Text = "ﾄﾚｰｽ情報設定";
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(8, 358);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(106, 24);
            this.btnAlloc.TabIndex = 78;
            this.btnAlloc.Text = "新規TRID登録";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // lstSvId
            // 
            this.lstSvId.ItemHeight = 12;
            this.lstSvId.Location = new System.Drawing.Point(208, 214);
            this.lstSvId.Name = "lstSvId";
            this.lstSvId.Size = new System.Drawing.Size(88, 124);
            this.lstSvId.TabIndex = 77;
            // 
            // lstSvIdName
            // 
            this.lstSvIdName.ItemHeight = 12;
            this.lstSvIdName.Location = new System.Drawing.Point(24, 214);
            this.lstSvIdName.Name = "lstSvIdName";
            this.lstSvIdName.Size = new System.Drawing.Size(184, 124);
            this.lstSvIdName.TabIndex = 76;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(154, 195);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(112, 16);
            this.label8.TabIndex = 75;
            this.label8.Text = "SVID ﾘｽﾄ(設定用）";
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(178, 162);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(105, 23);
            this.btnReset.TabIndex = 74;
            this.btnReset.Text = "SVIDﾘｽﾄのﾘｾｯﾄ";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnAddSvid
            // 
            this.btnAddSvid.Location = new System.Drawing.Point(24, 160);
            this.btnAddSvid.Name = "btnAddSvid";
            this.btnAddSvid.Size = new System.Drawing.Size(106, 23);
            this.btnAddSvid.TabIndex = 73;
            this.btnAddSvid.Text = "SVIDをﾘｽﾄに追加";
            this.btnAddSvid.Click += new System.EventHandler(this.btnAddSvid_Click);
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 134);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(56, 16);
            this.label7.TabIndex = 71;
            this.label7.Text = "SVID選択";
            // 
            // cbSvId
            // 
            this.cbSvId.Location = new System.Drawing.Point(72, 134);
            this.cbSvId.Name = "cbSvId";
            this.cbSvId.Size = new System.Drawing.Size(168, 20);
            this.cbSvId.TabIndex = 72;
            this.cbSvId.Text = "comboBox1";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.txtRepgsz);
            this.groupBox1.Controls.Add(this.txtDsper_time);
            this.groupBox1.Controls.Add(this.txtSvCount);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.txtTotSmp);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.txtDsper);
            this.groupBox1.Controls.Add(this.cbId);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Location = new System.Drawing.Point(2, 6);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(326, 120);
            this.groupBox1.TabIndex = 70;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Trace情報";
            // 
            // txtRepgsz
            // 
            this.txtRepgsz.Location = new System.Drawing.Point(248, 72);
            this.txtRepgsz.Name = "txtRepgsz";
            this.txtRepgsz.Size = new System.Drawing.Size(72, 19);
            this.txtRepgsz.TabIndex = 16;
            this.txtRepgsz.Text = "textBox5";
            this.txtRepgsz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtDsper_time
            // 
            this.txtDsper_time.Location = new System.Drawing.Point(248, 48);
            this.txtDsper_time.Name = "txtDsper_time";
            this.txtDsper_time.Size = new System.Drawing.Size(72, 19);
            this.txtDsper_time.TabIndex = 14;
            this.txtDsper_time.Text = "textBox4";
            this.txtDsper_time.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtSvCount
            // 
            this.txtSvCount.Location = new System.Drawing.Point(96, 96);
            this.txtSvCount.Name = "txtSvCount";
            this.txtSvCount.Size = new System.Drawing.Size(72, 19);
            this.txtSvCount.TabIndex = 12;
            this.txtSvCount.Text = "textBox3";
            this.txtSvCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(4, 72);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(52, 16);
            this.label3.TabIndex = 11;
            this.label3.Text = "TOTSMP";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(120, 342);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(40, 16);
            this.label9.TabIndex = 89;
            this.label9.Text = "index";
            // 
            // gbS2F23
            // 
            this.gbS2F23.Controls.Add(this.btn3IDSet);
            this.gbS2F23.Controls.Add(this.btnS2F23_M);
            this.gbS2F23.Controls.Add(this.btnS2F23_1);
            this.gbS2F23.Controls.Add(this.btnS2F23_2);
            this.gbS2F23.Controls.Add(this.btnS2F23);
            this.gbS2F23.Location = new System.Drawing.Point(133, 390);
            this.gbS2F23.Name = "gbS2F23";
            this.gbS2F23.Size = new System.Drawing.Size(189, 150);
            this.gbS2F23.TabIndex = 92;
            this.gbS2F23.TabStop = false;
            this.gbS2F23.Text = "ﾄﾚｰｽ条件設定S2F23";
            // 
            // btnS2F23
            // 
            this.btnS2F23.Location = new System.Drawing.Point(49, 21);
            this.btnS2F23.Name = "btnS2F23";
            this.btnS2F23.Size = new System.Drawing.Size(88, 24);
            this.btnS2F23.TabIndex = 87;
            this.btnS2F23.Text = "S2F23送信";
            this.btnS2F23.Click += new System.EventHandler(this.btnS2F23_Click);
            // 
            // btn_AllSet
            // 
            this.btn_AllSet.Location = new System.Drawing.Point(24, 188);
            this.btn_AllSet.Name = "btn_AllSet";
            this.btn_AllSet.Size = new System.Drawing.Size(106, 23);
            this.btn_AllSet.TabIndex = 93;
            this.btn_AllSet.Text = "全SVID設定";
            this.btn_AllSet.Click += new System.EventHandler(this.btn_AllSet_Click);
            // 
            // btnS2F23_2
            // 
            this.btnS2F23_2.Location = new System.Drawing.Point(6, 90);
            this.btnS2F23_2.Name = "btnS2F23_2";
            this.btnS2F23_2.Size = new System.Drawing.Size(88, 24);
            this.btnS2F23_2.TabIndex = 97;
            this.btnS2F23_2.Text = "2個S2F23送信";
            this.btnS2F23_2.Click += new System.EventHandler(this.btnS2F23_2_Click);
            // 
            // btnS2F23_1
            // 
            this.btnS2F23_1.Location = new System.Drawing.Point(6, 64);
            this.btnS2F23_1.Name = "btnS2F23_1";
            this.btnS2F23_1.Size = new System.Drawing.Size(88, 24);
            this.btnS2F23_1.TabIndex = 98;
            this.btnS2F23_1.Text = "1個S2F23送信";
            this.btnS2F23_1.Click += new System.EventHandler(this.btnS2F23_1_Click);
            // 
            // btnS2F23_M
            // 
            this.btnS2F23_M.Location = new System.Drawing.Point(6, 117);
            this.btnS2F23_M.Name = "btnS2F23_M";
            this.btnS2F23_M.Size = new System.Drawing.Size(88, 24);
            this.btnS2F23_M.TabIndex = 99;
            this.btnS2F23_M.Text = "3個S2F23送信";
            this.btnS2F23_M.Click += new System.EventHandler(this.btnS2F23_M_Click);
            // 
            // btn3IDSet
            // 
            this.btn3IDSet.Location = new System.Drawing.Point(98, 64);
            this.btn3IDSet.Name = "btn3IDSet";
            this.btn3IDSet.Size = new System.Drawing.Size(88, 24);
            this.btn3IDSet.TabIndex = 100;
            this.btn3IDSet.Text = "3個trid設定";
            this.btn3IDSet.Click += new System.EventHandler(this.btn3IDSet_Click);
            // 
            // formTRACE
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(328, 569);
            this.Controls.Add(this.btn_AllSet);
            this.Controls.Add(this.gbS2F23);
            this.Controls.Add(this.txtIndex);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.btnDel);
            this.Controls.Add(this.btnGet);
            this.Controls.Add(this.btnSet);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.lstSvId);
            this.Controls.Add(this.lstSvIdName);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnAddSvid);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.cbSvId);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.label9);
            this.Name = "formTRACE";
            this.Text = "formTRACE";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formTRACE_FormClosing);
            this.Load += new System.EventHandler(this.formTRACE_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.gbS2F23.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.TextBox txtDsper;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.TextBox txtIndex;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.TextBox txtTotSmp;
        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Button btnDel;
        internal System.Windows.Forms.Button btnGet;
        internal System.Windows.Forms.Button btnSet;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.ListBox lstSvId;
        internal System.Windows.Forms.ListBox lstSvIdName;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Button btnReset;
        internal System.Windows.Forms.Button btnAddSvid;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.ComboBox cbSvId;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.TextBox txtRepgsz;
        internal System.Windows.Forms.TextBox txtDsper_time;
        internal System.Windows.Forms.TextBox txtSvCount;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label9;
        private System.Windows.Forms.GroupBox gbS2F23;
        internal System.Windows.Forms.Button btnS2F23;
        internal System.Windows.Forms.Button btn_AllSet;
        internal System.Windows.Forms.Button btn3IDSet;
        internal System.Windows.Forms.Button btnS2F23_M;
        internal System.Windows.Forms.Button btnS2F23_1;
        internal System.Windows.Forms.Button btnS2F23_2;
    }
}
