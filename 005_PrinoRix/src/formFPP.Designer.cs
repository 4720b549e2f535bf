namespace PrinoRix
{
  partial class formFPP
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
            this.label17 = new System.Windows.Forms.Label();
            this.cbBlock = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.btnGetState = new System.Windows.Forms.Button();
            this.btnSetState = new System.Windows.Forms.Button();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label10 = new System.Windows.Forms.Label();
            this.txtCcode_1 = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.txtPpara_1_2 = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txtPpara_1_1 = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.btnDelIno = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.txtState = new System.Windows.Forms.TextBox();
            this.btnSetInfo = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.btnS7F25 = new System.Windows.Forms.Button();
            this.btnS7F23 = new System.Windows.Forms.Button();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.txtSoftrev = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.txtMdln = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.label11 = new System.Windows.Forms.Label();
            this.txtPpara_2_3 = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtCcode_2 = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.txtPpara_2_2 = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.txtPpara_2_1 = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.btnSendS7F23_big = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.SuspendLayout();
            // 
            // label17
            // 
            this.label17.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label17.Location = new System.Drawing.Point(179, 15);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(67, 17);
            this.label17.TabIndex = 188;
            this.label17.Text = "送信ﾓｰﾄﾞ";
            // 
            // cbBlock
            // 
            this.cbBlock.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbBlock.Items.AddRange(new object[] {
            "非ﾌﾞﾛｯｸﾓｰﾄﾞ",
            "ﾌﾞﾛｯｸﾓｰﾄﾞ"});
            this.cbBlock.Location = new System.Drawing.Point(247, 12);
            this.cbBlock.Name = "cbBlock";
            this.cbBlock.Size = new System.Drawing.Size(90, 20);
            this.cbBlock.TabIndex = 187;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(143, 79);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(40, 16);
            this.label4.TabIndex = 164;
            this.label4.Text = "state";
            // 
            // btnGetState
            // 
            this.btnGetState.Location = new System.Drawing.Point(230, 90);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new System.Drawing.Size(104, 23);
            this.btnGetState.TabIndex = 163;
            this.btnGetState.Text = "FPP state取得";
            this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
            // 
            // btnSetState
            // 
            this.btnSetState.Location = new System.Drawing.Point(6, 90);
            this.btnSetState.Name = "btnSetState";
            this.btnSetState.Size = new System.Drawing.Size(104, 23);
            this.btnSetState.TabIndex = 162;
            this.btnSetState.Text = "FPP state設定";
            this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(6, 18);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(104, 24);
            this.btnAlloc.TabIndex = 143;
            this.btnAlloc.Text = "新規ID割り当て";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label10);
            this.groupBox1.Controls.Add(this.txtCcode_1);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.txtPpara_1_2);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.txtPpara_1_1);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Location = new System.Drawing.Point(12, 218);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(158, 155);
            this.groupBox1.TabIndex = 175;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "CCODE - 1";
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(4, 110);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(48, 16);
            this.label10.TabIndex = 63;
            this.label10.Text = "(I4整数)";
            // 
            // txtCcode_1
            // 
            this.txtCcode_1.Location = new System.Drawing.Point(51, 25);
            this.txtCcode_1.Name = "txtCcode_1";
            this.txtCcode_1.Size = new System.Drawing.Size(95, 19);
            this.txtCcode_1.TabIndex = 62;
            this.txtCcode_1.Text = "ccode_1";
            this.txtCcode_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(12, 25);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(48, 16);
            this.label8.TabIndex = 61;
            this.label8.Text = "ccode";
            // 
            // txtPpara_1_2
            // 
            this.txtPpara_1_2.Location = new System.Drawing.Point(50, 93);
            this.txtPpara_1_2.Name = "txtPpara_1_2";
            this.txtPpara_1_2.Size = new System.Drawing.Size(95, 19);
            this.txtPpara_1_2.TabIndex = 58;
            this.txtPpara_1_2.Text = "100";
            this.txtPpara_1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(8, 93);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(48, 16);
            this.label5.TabIndex = 57;
            this.label5.Text = "para2";
            // 
            // txtPpara_1_1
            // 
            this.txtPpara_1_1.Location = new System.Drawing.Point(50, 61);
            this.txtPpara_1_1.Name = "txtPpara_1_1";
            this.txtPpara_1_1.Size = new System.Drawing.Size(95, 19);
            this.txtPpara_1_1.TabIndex = 52;
            this.txtPpara_1_1.Text = "ABCDEFG";
            this.txtPpara_1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 61);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(48, 16);
            this.label6.TabIndex = 51;
            this.label6.Text = "para1";
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(118, 48);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnGetInfo.TabIndex = 160;
            this.btnGetInfo.Text = "FPP情報取得";
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(80, 13);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(189, 20);
            this.cbId.TabIndex = 173;
            this.cbId.Text = "comboBox1";
            // 
            // btnDelIno
            // 
            this.btnDelIno.Location = new System.Drawing.Point(230, 48);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new System.Drawing.Size(104, 23);
            this.btnDelIno.TabIndex = 161;
            this.btnDelIno.Text = "FPP情報削除";
            this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(118, 18);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 142;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(282, 13);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(50, 20);
            this.btnRefresh.TabIndex = 178;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(297, 471);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(53, 23);
            this.btnQuit.TabIndex = 174;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 13);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(64, 16);
            this.label1.TabIndex = 172;
            this.label1.Text = "FPPID選択";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.txtState);
            this.groupBox3.Controls.Add(this.label4);
            this.groupBox3.Controls.Add(this.btnGetState);
            this.groupBox3.Controls.Add(this.btnSetState);
            this.groupBox3.Controls.Add(this.btnDelIno);
            this.groupBox3.Controls.Add(this.btnGetInfo);
            this.groupBox3.Controls.Add(this.btnSetInfo);
            this.groupBox3.Controls.Add(this.btnAlloc);
            this.groupBox3.Controls.Add(this.btnGetList);
            this.groupBox3.Location = new System.Drawing.Point(12, 35);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(338, 122);
            this.groupBox3.TabIndex = 177;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "情報ｱｸｾｽ";
            // 
            // txtState
            // 
            this.txtState.Location = new System.Drawing.Point(136, 92);
            this.txtState.Name = "txtState";
            this.txtState.Size = new System.Drawing.Size(54, 19);
            this.txtState.TabIndex = 165;
            this.txtState.Text = "0";
            this.txtState.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnSetInfo
            // 
            this.btnSetInfo.Location = new System.Drawing.Point(6, 48);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnSetInfo.TabIndex = 159;
            this.btnSetInfo.Text = "FPP情報設定";
            this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.btnSendS7F23_big);
            this.groupBox2.Controls.Add(this.label17);
            this.groupBox2.Controls.Add(this.cbBlock);
            this.groupBox2.Controls.Add(this.btnS7F25);
            this.groupBox2.Controls.Add(this.btnS7F23);
            this.groupBox2.Location = new System.Drawing.Point(8, 379);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(338, 86);
            this.groupBox2.TabIndex = 176;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "メッセージ送信";
            // 
            // btnS7F25
            // 
            this.btnS7F25.Location = new System.Drawing.Point(229, 47);
            this.btnS7F25.Name = "btnS7F25";
            this.btnS7F25.Size = new System.Drawing.Size(104, 23);
            this.btnS7F25.TabIndex = 176;
            this.btnS7F25.Text = "S7F25送信";
            this.btnS7F25.Click += new System.EventHandler(this.btnS7F25_Click);
            // 
            // btnS7F23
            // 
            this.btnS7F23.Location = new System.Drawing.Point(5, 47);
            this.btnS7F23.Name = "btnS7F23";
            this.btnS7F23.Size = new System.Drawing.Size(104, 23);
            this.btnS7F23.TabIndex = 169;
            this.btnS7F23.Text = "S7F23送信";
            this.btnS7F23.Click += new System.EventHandler(this.btnS7F23_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.txtSoftrev);
            this.groupBox4.Controls.Add(this.label13);
            this.groupBox4.Controls.Add(this.txtMdln);
            this.groupBox4.Controls.Add(this.label14);
            this.groupBox4.Location = new System.Drawing.Point(12, 163);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(337, 41);
            this.groupBox4.TabIndex = 179;
            this.groupBox4.TabStop = false;
            // 
            // txtSoftrev
            // 
            this.txtSoftrev.Location = new System.Drawing.Point(216, 16);
            this.txtSoftrev.Name = "txtSoftrev";
            this.txtSoftrev.Size = new System.Drawing.Size(104, 19);
            this.txtSoftrev.TabIndex = 54;
            this.txtSoftrev.Text = "rev-11.1";
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(168, 16);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(48, 16);
            this.label13.TabIndex = 53;
            this.label13.Text = "softrev";
            // 
            // txtMdln
            // 
            this.txtMdln.Location = new System.Drawing.Point(45, 13);
            this.txtMdln.Name = "txtMdln";
            this.txtMdln.Size = new System.Drawing.Size(104, 19);
            this.txtMdln.TabIndex = 52;
            this.txtMdln.Text = "model100";
            // 
            // label14
            // 
            this.label14.Location = new System.Drawing.Point(8, 16);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(48, 16);
            this.label14.TabIndex = 51;
            this.label14.Text = "mdln";
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.label11);
            this.groupBox5.Controls.Add(this.txtPpara_2_3);
            this.groupBox5.Controls.Add(this.label3);
            this.groupBox5.Controls.Add(this.txtCcode_2);
            this.groupBox5.Controls.Add(this.label2);
            this.groupBox5.Controls.Add(this.txtPpara_2_2);
            this.groupBox5.Controls.Add(this.label7);
            this.groupBox5.Controls.Add(this.txtPpara_2_1);
            this.groupBox5.Controls.Add(this.label9);
            this.groupBox5.Location = new System.Drawing.Point(191, 218);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(158, 155);
            this.groupBox5.TabIndex = 180;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "CCODE - 2";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(4, 140);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(56, 18);
            this.label11.TabIndex = 65;
            this.label11.Text = "(U4整数)";
            // 
            // txtPpara_2_3
            // 
            this.txtPpara_2_3.Location = new System.Drawing.Point(48, 126);
            this.txtPpara_2_3.Name = "txtPpara_2_3";
            this.txtPpara_2_3.Size = new System.Drawing.Size(95, 19);
            this.txtPpara_2_3.TabIndex = 64;
            this.txtPpara_2_3.Text = "2000";
            this.txtPpara_2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(6, 126);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(48, 16);
            this.label3.TabIndex = 63;
            this.label3.Text = "para2";
            // 
            // txtCcode_2
            // 
            this.txtCcode_2.Location = new System.Drawing.Point(51, 25);
            this.txtCcode_2.Name = "txtCcode_2";
            this.txtCcode_2.Size = new System.Drawing.Size(95, 19);
            this.txtCcode_2.TabIndex = 62;
            this.txtCcode_2.Text = "ccode_2";
            this.txtCcode_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(12, 25);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 16);
            this.label2.TabIndex = 61;
            this.label2.Text = "ccode";
            // 
            // txtPpara_2_2
            // 
            this.txtPpara_2_2.Location = new System.Drawing.Point(50, 93);
            this.txtPpara_2_2.Name = "txtPpara_2_2";
            this.txtPpara_2_2.Size = new System.Drawing.Size(95, 19);
            this.txtPpara_2_2.TabIndex = 58;
            this.txtPpara_2_2.Text = "para-2-2";
            this.txtPpara_2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 93);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(48, 16);
            this.label7.TabIndex = 57;
            this.label7.Text = "para2";
            // 
            // txtPpara_2_1
            // 
            this.txtPpara_2_1.Location = new System.Drawing.Point(50, 61);
            this.txtPpara_2_1.Name = "txtPpara_2_1";
            this.txtPpara_2_1.Size = new System.Drawing.Size(95, 19);
            this.txtPpara_2_1.TabIndex = 52;
            this.txtPpara_2_1.Text = "para-2-1";
            this.txtPpara_2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(8, 61);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(48, 16);
            this.label9.TabIndex = 51;
            this.label9.Text = "para1";
            // 
            // btnSendS7F23_big
            // 
            this.btnSendS7F23_big.Location = new System.Drawing.Point(119, 47);
            this.btnSendS7F23_big.Name = "btnSendS7F23_big";
            this.btnSendS7F23_big.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F23_big.TabIndex = 189;
            this.btnSendS7F23_big.Text = "S7F23送信-BIG";
            this.btnSendS7F23_big.Click += new System.EventHandler(this.btnSendS7F23_big_Click);
            // 
            // formFPP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(361, 498);
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Name = "formFPP";
            this.Text = "formFPP";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formFPP_FormClosing);
            this.Load += new System.EventHandler(this.formFPP_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.ResumeLayout(false);

        }

        internal System.Windows.Forms.Label label17;
        internal System.Windows.Forms.ComboBox cbBlock;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnGetState;
        internal System.Windows.Forms.Button btnSetState;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.TextBox txtPpara_1_2;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.TextBox txtPpara_1_1;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Button btnGetInfo;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Button btnDelIno;
        internal System.Windows.Forms.Button btnGetList;
        private System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox3;
        internal System.Windows.Forms.Button btnSetInfo;
        private System.Windows.Forms.GroupBox groupBox2;
        internal System.Windows.Forms.Button btnS7F25;
        internal System.Windows.Forms.Button btnS7F23;
        internal System.Windows.Forms.GroupBox groupBox4;
        internal System.Windows.Forms.TextBox txtSoftrev;
        internal System.Windows.Forms.Label label13;
        internal System.Windows.Forms.TextBox txtMdln;
        internal System.Windows.Forms.Label label14;
        internal System.Windows.Forms.TextBox txtCcode_1;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.GroupBox groupBox5;
        internal System.Windows.Forms.TextBox txtCcode_2;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.TextBox txtPpara_2_2;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.TextBox txtPpara_2_1;
        internal System.Windows.Forms.Label label9;
        internal System.Windows.Forms.TextBox txtPpara_2_3;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.TextBox txtState;
        internal System.Windows.Forms.Label label10;
        internal System.Windows.Forms.Label label11;
        internal System.Windows.Forms.Button btnSendS7F23_big;
  }
}
