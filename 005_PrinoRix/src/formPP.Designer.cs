namespace PrinoRix
{
    partial class formPP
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
            this.txtState = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.btnSendS7F5 = new System.Windows.Forms.Button();
            this.btnSendS7F3 = new System.Windows.Forms.Button();
            this.btnGetState = new System.Windows.Forms.Button();
            this.btnSetState = new System.Windows.Forms.Button();
            this.btnDelIno = new System.Windows.Forms.Button();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSetInfo = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.txtPpbody = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.btnSendS7F19 = new System.Windows.Forms.Button();
            this.btnSendS7F29 = new System.Windows.Forms.Button();
            this.btnSendS7F27 = new System.Windows.Forms.Button();
            this.btnSendS7F1 = new System.Windows.Forms.Button();
            this.txtLength = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.gbS7F17 = new System.Windows.Forms.GroupBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.lstId = new System.Windows.Forms.ListBox();
            this.btnSendS7F17 = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.labS7F29 = new System.Windows.Forms.Label();
            this.labS7F27 = new System.Windows.Forms.Label();
            this.gbS7F17.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtState
            // 
            this.txtState.Location = new System.Drawing.Point(120, 162);
            this.txtState.Name = "txtState";
            this.txtState.Size = new System.Drawing.Size(32, 19);
            this.txtState.TabIndex = 124;
            this.txtState.Text = "0";
            this.txtState.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(118, 143);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(40, 16);
            this.label4.TabIndex = 123;
            this.label4.Text = "state";
            // 
            // btnSendS7F5
            // 
            this.btnSendS7F5.Location = new System.Drawing.Point(128, 277);
            this.btnSendS7F5.Name = "btnSendS7F5";
            this.btnSendS7F5.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F5.TabIndex = 120;
            this.btnSendS7F5.Text = "S7F5送信";
            this.btnSendS7F5.Click += new System.EventHandler(this.btnSendS7F5_Click);
            // 
            // btnSendS7F3
            // 
            this.btnSendS7F3.Location = new System.Drawing.Point(8, 277);
            this.btnSendS7F3.Name = "btnSendS7F3";
            this.btnSendS7F3.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F3.TabIndex = 119;
            this.btnSendS7F3.Text = "S7F3送信";
            this.btnSendS7F3.Click += new System.EventHandler(this.btnSendS7F3_Click);
            // 
            // btnGetState
            // 
            this.btnGetState.Location = new System.Drawing.Point(8, 187);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new System.Drawing.Size(104, 23);
            this.btnGetState.TabIndex = 115;
            this.btnGetState.Text = "State取得";
            this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
            // 
            // btnSetState
            // 
            this.btnSetState.Location = new System.Drawing.Point(8, 158);
            this.btnSetState.Name = "btnSetState";
            this.btnSetState.Size = new System.Drawing.Size(104, 23);
            this.btnSetState.TabIndex = 113;
            this.btnSetState.Text = "State設定";
            this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
            // 
            // btnDelIno
            // 
            this.btnDelIno.Location = new System.Drawing.Point(8, 129);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new System.Drawing.Size(104, 23);
            this.btnDelIno.TabIndex = 111;
            this.btnDelIno.Text = "PPID削除";
            this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(128, 100);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnGetInfo.TabIndex = 109;
            this.btnGetInfo.Text = "PP情報取得";
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(185, 520);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(51, 23);
            this.btnQuit.TabIndex = 107;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSetInfo
            // 
            this.btnSetInfo.Location = new System.Drawing.Point(8, 100);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnSetInfo.TabIndex = 105;
            this.btnSetInfo.Text = "PP情報設定";
            this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(128, 71);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 104;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // txtPpbody
            // 
            this.txtPpbody.Location = new System.Drawing.Point(70, 39);
            this.txtPpbody.Name = "txtPpbody";
            this.txtPpbody.Size = new System.Drawing.Size(168, 19);
            this.txtPpbody.TabIndex = 103;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(2, 39);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(73, 19);
            this.label2.TabIndex = 102;
            this.label2.Text = "ppbody入力";
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(70, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 101;
            this.cbId.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 100;
            this.label1.Text = "PPID選択";
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(8, 71);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(104, 23);
            this.btnAlloc.TabIndex = 125;
            this.btnAlloc.Text = "新規ID割り当て";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // btnSendS7F19
            // 
            this.btnSendS7F19.Location = new System.Drawing.Point(128, 319);
            this.btnSendS7F19.Name = "btnSendS7F19";
            this.btnSendS7F19.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F19.TabIndex = 127;
            this.btnSendS7F19.Text = "S7F19送信";
            this.btnSendS7F19.Click += new System.EventHandler(this.btnSendS7F19_Click);
            // 
            // btnSendS7F29
            // 
            this.btnSendS7F29.Location = new System.Drawing.Point(128, 371);
            this.btnSendS7F29.Name = "btnSendS7F29";
            this.btnSendS7F29.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F29.TabIndex = 129;
            this.btnSendS7F29.Text = "S7F29送信";
            this.btnSendS7F29.Click += new System.EventHandler(this.btnSendS7F29_Click);
            // 
            // btnSendS7F27
            // 
            this.btnSendS7F27.Location = new System.Drawing.Point(8, 371);
            this.btnSendS7F27.Name = "btnSendS7F27";
            this.btnSendS7F27.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F27.TabIndex = 128;
            this.btnSendS7F27.Text = "S7F27送信";
            this.btnSendS7F27.Click += new System.EventHandler(this.btnSendS7F27_Click);
            // 
            // btnSendS7F1
            // 
            this.btnSendS7F1.Location = new System.Drawing.Point(8, 229);
            this.btnSendS7F1.Name = "btnSendS7F1";
            this.btnSendS7F1.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F1.TabIndex = 130;
            this.btnSendS7F1.Text = "S7F1送信";
            this.btnSendS7F1.Click += new System.EventHandler(this.btnSendS7F1_Click);
            // 
            // txtLength
            // 
            this.txtLength.Location = new System.Drawing.Point(120, 233);
            this.txtLength.Name = "txtLength";
            this.txtLength.Size = new System.Drawing.Size(48, 19);
            this.txtLength.TabIndex = 132;
            this.txtLength.Text = "2000";
            this.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(125, 214);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(50, 16);
            this.label3.TabIndex = 131;
            this.label3.Text = "Length";
            // 
            // gbS7F17
            // 
            this.gbS7F17.Controls.Add(this.btnAdd);
            this.gbS7F17.Controls.Add(this.btnReset);
            this.gbS7F17.Controls.Add(this.lstId);
            this.gbS7F17.Controls.Add(this.btnSendS7F17);
            this.gbS7F17.Location = new System.Drawing.Point(2, 400);
            this.gbS7F17.Name = "gbS7F17";
            this.gbS7F17.Size = new System.Drawing.Size(234, 114);
            this.gbS7F17.TabIndex = 136;
            this.gbS7F17.TabStop = false;
            this.gbS7F17.Text = "PPID削除";
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(45, 47);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(65, 23);
            this.btnAdd.TabIndex = 139;
            this.btnAdd.Text = "ID追加";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(45, 18);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(65, 23);
            this.btnReset.TabIndex = 138;
            this.btnReset.Text = "リセット";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // lstId
            // 
            this.lstId.FormattingEnabled = true;
            this.lstId.ItemHeight = 12;
            this.lstId.Location = new System.Drawing.Point(117, 18);
            this.lstId.Name = "lstId";
            this.lstId.Size = new System.Drawing.Size(104, 88);
            this.lstId.TabIndex = 137;
            // 
            // btnSendS7F17
            // 
            this.btnSendS7F17.Location = new System.Drawing.Point(6, 83);
            this.btnSendS7F17.Name = "btnSendS7F17";
            this.btnSendS7F17.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F17.TabIndex = 136;
            this.btnSendS7F17.Text = "S7F17送信";
            this.btnSendS7F17.Click += new System.EventHandler(this.btnSendS7F17_Click);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(25, 214);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(87, 12);
            this.label5.TabIndex = 182;
            this.label5.Text = "load inquire";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(25, 262);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(87, 12);
            this.label6.TabIndex = 183;
            this.label6.Text = "pp send";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(140, 262);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(87, 12);
            this.label7.TabIndex = 184;
            this.label7.Text = "pp request";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(140, 305);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(87, 12);
            this.label8.TabIndex = 185;
            this.label8.Text = "eepd request";
            // 
            // labS7F29
            // 
            this.labS7F29.Location = new System.Drawing.Point(140, 356);
            this.labS7F29.Name = "labS7F29";
            this.labS7F29.Size = new System.Drawing.Size(87, 12);
            this.labS7F29.TabIndex = 186;
            this.labS7F29.Text = "verification inq";
            // 
            // labS7F27
            // 
            this.labS7F27.Location = new System.Drawing.Point(25, 356);
            this.labS7F27.Name = "labS7F27";
            this.labS7F27.Size = new System.Drawing.Size(98, 12);
            this.labS7F27.TabIndex = 187;
            this.labS7F27.Text = "verification send";
            // 
            // formPP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(245, 543);
            this.Controls.Add(this.labS7F27);
            this.Controls.Add(this.labS7F29);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.gbS7F17);
            this.Controls.Add(this.txtLength);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnSendS7F1);
            this.Controls.Add(this.btnSendS7F29);
            this.Controls.Add(this.btnSendS7F27);
            this.Controls.Add(this.btnSendS7F19);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.txtState);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnSendS7F5);
            this.Controls.Add(this.btnSendS7F3);
            this.Controls.Add(this.btnGetState);
            this.Controls.Add(this.btnSetState);
            this.Controls.Add(this.btnDelIno);
            this.Controls.Add(this.btnGetInfo);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSetInfo);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.txtPpbody);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formPP";
            this.Text = "formPP";
            this.Load += new System.EventHandler(this.formPP_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPP_FormClosing);
            this.gbS7F17.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.TextBox txtState;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnSendS7F5;
        internal System.Windows.Forms.Button btnSendS7F3;
        internal System.Windows.Forms.Button btnGetState;
        internal System.Windows.Forms.Button btnSetState;
        internal System.Windows.Forms.Button btnDelIno;
        internal System.Windows.Forms.Button btnGetInfo;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnSetInfo;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.TextBox txtPpbody;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.Button btnSendS7F19;
        internal System.Windows.Forms.Button btnSendS7F29;
        internal System.Windows.Forms.Button btnSendS7F27;
        internal System.Windows.Forms.Button btnSendS7F1;
        internal System.Windows.Forms.TextBox txtLength;
        internal System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox gbS7F17;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.ListBox lstId;
        internal System.Windows.Forms.Button btnSendS7F17;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label labS7F29;
        internal System.Windows.Forms.Label labS7F27;
    }
}
