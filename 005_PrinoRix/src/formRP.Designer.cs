namespace PrinoRix
{
    partial class formRP
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label2 = new System.Windows.Forms.Label();
            this.getAllRpid = new System.Windows.Forms.Button();
            this.btnGetRpid = new System.Windows.Forms.Button();
            this.btnName = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cbOrder = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.btnS6F19 = new System.Windows.Forms.Button();
            this.gbS2F33 = new System.Windows.Forms.GroupBox();
            this.btnNewRpid = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.txtNewRpid = new System.Windows.Forms.TextBox();
            this.btnS2F33AllDel = new System.Windows.Forms.Button();
            this.btnS2F33AllSend = new System.Windows.Forms.Button();
            this.cbOrderP = new System.Windows.Forms.ComboBox();
            this.lstVid = new System.Windows.Forms.ListBox();
            this.label13 = new System.Windows.Forms.Label();
            this.btnS2F33 = new System.Windows.Forms.Button();
            this.btnAddVid = new System.Windows.Forms.Button();
            this.cbVid = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.txtVidCount = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.btnInitLink = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.btnInit = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.btnGetContent = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.gbS2F33.SuspendLayout();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(134, 106);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 16);
            this.label2.TabIndex = 63;
            this.label2.Text = "順位(0,1,2..)";
            // 
            // getAllRpid
            // 
            this.getAllRpid.Location = new System.Drawing.Point(16, 125);
            this.getAllRpid.Name = "getAllRpid";
            this.getAllRpid.Size = new System.Drawing.Size(104, 23);
            this.getAllRpid.TabIndex = 61;
            this.getAllRpid.Text = "全ﾘﾝｸVID取得";
            this.getAllRpid.Click += new System.EventHandler(this.getAllRpid_Click);
            // 
            // btnGetRpid
            // 
            this.btnGetRpid.Location = new System.Drawing.Point(16, 97);
            this.btnGetRpid.Name = "btnGetRpid";
            this.btnGetRpid.Size = new System.Drawing.Size(104, 23);
            this.btnGetRpid.TabIndex = 60;
            this.btnGetRpid.Text = "ﾘﾝｸVID取得";
            this.btnGetRpid.Click += new System.EventHandler(this.btnGetRpid_Click);
            // 
            // btnName
            // 
            this.btnName.Location = new System.Drawing.Point(16, 68);
            this.btnName.Name = "btnName";
            this.btnName.Size = new System.Drawing.Size(104, 23);
            this.btnName.TabIndex = 59;
            this.btnName.Text = "ﾚﾎﾟｰﾄ名取得";
            this.btnName.Click += new System.EventHandler(this.btnName_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(296, 619);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(51, 23);
            this.btnQuit.TabIndex = 58;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(16, 39);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 57;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(64, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 56;
            this.cbId.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 55;
            this.label1.Text = "RPID選択";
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
            this.cbOrder.Location = new System.Drawing.Point(136, 125);
            this.cbOrder.Name = "cbOrder";
            this.cbOrder.Size = new System.Drawing.Size(62, 20);
            this.cbOrder.TabIndex = 85;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(239, 105);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(94, 18);
            this.label3.TabIndex = 87;
            this.label3.Text = "個別ﾚﾎﾟｰﾄ要求";
            // 
            // btnS6F19
            // 
            this.btnS6F19.Location = new System.Drawing.Point(229, 126);
            this.btnS6F19.Name = "btnS6F19";
            this.btnS6F19.Size = new System.Drawing.Size(104, 23);
            this.btnS6F19.TabIndex = 86;
            this.btnS6F19.Text = "S6F19送信";
            this.btnS6F19.Click += new System.EventHandler(this.btnS6F19_Click);
            // 
            // gbS2F33
            // 
            this.gbS2F33.Controls.Add(this.btnNewRpid);
            this.gbS2F33.Controls.Add(this.label4);
            this.gbS2F33.Controls.Add(this.txtNewRpid);
            this.gbS2F33.Controls.Add(this.btnS2F33AllDel);
            this.gbS2F33.Controls.Add(this.btnS2F33AllSend);
            this.gbS2F33.Controls.Add(this.cbOrderP);
            this.gbS2F33.Controls.Add(this.lstVid);
            this.gbS2F33.Controls.Add(this.label13);
            this.gbS2F33.Controls.Add(this.btnS2F33);
            this.gbS2F33.Controls.Add(this.btnAddVid);
            this.gbS2F33.Controls.Add(this.cbVid);
            this.gbS2F33.Controls.Add(this.label12);
            this.gbS2F33.Controls.Add(this.label11);
            this.gbS2F33.Controls.Add(this.txtVidCount);
            this.gbS2F33.Controls.Add(this.label10);
            this.gbS2F33.Controls.Add(this.label9);
            this.gbS2F33.Controls.Add(this.btnInitLink);
            this.gbS2F33.Controls.Add(this.label8);
            this.gbS2F33.Controls.Add(this.label7);
            this.gbS2F33.Controls.Add(this.txtCount);
            this.gbS2F33.Controls.Add(this.label6);
            this.gbS2F33.Controls.Add(this.btnInit);
            this.gbS2F33.Controls.Add(this.label5);
            this.gbS2F33.Location = new System.Drawing.Point(4, 155);
            this.gbS2F33.Name = "gbS2F33";
            this.gbS2F33.Size = new System.Drawing.Size(343, 458);
            this.gbS2F33.TabIndex = 88;
            this.gbS2F33.TabStop = false;
            this.gbS2F33.Text = "Define Report S2F33";
            // 
            // btnNewRpid
            // 
            this.btnNewRpid.Location = new System.Drawing.Point(18, 80);
            this.btnNewRpid.Name = "btnNewRpid";
            this.btnNewRpid.Size = new System.Drawing.Size(121, 23);
            this.btnNewRpid.TabIndex = 102;
            this.btnNewRpid.Text = "新規RPIDﾘｽﾄ初期化";
            this.btnNewRpid.Click += new System.EventHandler(this.btnNewRpid_Click);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(157, 83);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(61, 18);
            this.label4.TabIndex = 101;
            this.label4.Text = "新規RPID";
            // 
            // txtNewRpid
            // 
            this.txtNewRpid.Location = new System.Drawing.Point(224, 80);
            this.txtNewRpid.Name = "txtNewRpid";
            this.txtNewRpid.Size = new System.Drawing.Size(56, 19);
            this.txtNewRpid.TabIndex = 100;
            this.txtNewRpid.Text = "9990";
            // 
            // btnS2F33AllDel
            // 
            this.btnS2F33AllDel.Location = new System.Drawing.Point(18, 386);
            this.btnS2F33AllDel.Name = "btnS2F33AllDel";
            this.btnS2F33AllDel.Size = new System.Drawing.Size(121, 23);
            this.btnS2F33AllDel.TabIndex = 99;
            this.btnS2F33AllDel.Text = "S2F33全RPID削除";
            this.btnS2F33AllDel.Click += new System.EventHandler(this.btnS2F33AllDel_Click);
            // 
            // btnS2F33AllSend
            // 
            this.btnS2F33AllSend.Location = new System.Drawing.Point(18, 422);
            this.btnS2F33AllSend.Name = "btnS2F33AllSend";
            this.btnS2F33AllSend.Size = new System.Drawing.Size(121, 23);
            this.btnS2F33AllSend.TabIndex = 98;
            this.btnS2F33AllSend.Text = "S2F33全RPID送信";
            this.btnS2F33AllSend.Click += new System.EventHandler(this.btnS2F33AllSend_Click);
            // 
            // cbOrderP
            // 
            this.cbOrderP.FormattingEnabled = true;
            this.cbOrderP.Items.AddRange(new object[] {
            "0",
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15"});
            this.cbOrderP.Location = new System.Drawing.Point(237, 193);
            this.cbOrderP.Name = "cbOrderP";
            this.cbOrderP.Size = new System.Drawing.Size(59, 20);
            this.cbOrderP.TabIndex = 97;
            // 
            // lstVid
            // 
            this.lstVid.FormattingEnabled = true;
            this.lstVid.ItemHeight = 12;
            this.lstVid.Location = new System.Drawing.Point(184, 300);
            this.lstVid.Name = "lstVid";
            this.lstVid.Size = new System.Drawing.Size(148, 136);
            this.lstVid.TabIndex = 96;
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(10, 327);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(154, 41);
            this.label13.TabIndex = 95;
            this.label13.Text = "S2F33を正常に送信できた\r\n場合、内部のﾘﾝｸ情報を更新\r\nします。";
            // 
            // btnS2F33
            // 
            this.btnS2F33.Location = new System.Drawing.Point(20, 301);
            this.btnS2F33.Name = "btnS2F33";
            this.btnS2F33.Size = new System.Drawing.Size(104, 23);
            this.btnS2F33.TabIndex = 94;
            this.btnS2F33.Text = "S2F33送信";
            this.btnS2F33.Click += new System.EventHandler(this.btnS2F33_Click);
            // 
            // btnAddVid
            // 
            this.btnAddVid.Location = new System.Drawing.Point(20, 272);
            this.btnAddVid.Name = "btnAddVid";
            this.btnAddVid.Size = new System.Drawing.Size(104, 23);
            this.btnAddVid.TabIndex = 93;
            this.btnAddVid.Text = "VID追加登録";
            this.btnAddVid.Click += new System.EventHandler(this.btnAddVid_Click);
            // 
            // cbVid
            // 
            this.cbVid.Location = new System.Drawing.Point(178, 274);
            this.cbVid.Name = "cbVid";
            this.cbVid.Size = new System.Drawing.Size(159, 20);
            this.cbVid.TabIndex = 92;
            this.cbVid.Text = "comboBox1";
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(130, 278);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(56, 16);
            this.label12.TabIndex = 91;
            this.label12.Text = "VID選択";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(18, 250);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(266, 18);
            this.label11.TabIndex = 90;
            this.label11.Text = "以下、RPIDにﾘﾝｸするVIDを順に設定してください。";
            // 
            // txtVidCount
            // 
            this.txtVidCount.Location = new System.Drawing.Point(237, 219);
            this.txtVidCount.Name = "txtVidCount";
            this.txtVidCount.Size = new System.Drawing.Size(56, 19);
            this.txtVidCount.TabIndex = 89;
            this.txtVidCount.Text = "1";
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(130, 222);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(98, 19);
            this.label10.TabIndex = 88;
            this.label10.Text = "ﾘﾝｸするVID数";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(131, 197);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(115, 19);
            this.label9.TabIndex = 87;
            this.label9.Text = "ﾘｽﾄ内RPID順位(0～)";
            // 
            // btnInitLink
            // 
            this.btnInitLink.Location = new System.Drawing.Point(21, 194);
            this.btnInitLink.Name = "btnInitLink";
            this.btnInitLink.Size = new System.Drawing.Size(104, 23);
            this.btnInitLink.TabIndex = 85;
            this.btnInitLink.Text = "RPIDﾘﾝｸ初期化";
            this.btnInitLink.Click += new System.EventHandler(this.btnInitLink_Click);
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(18, 167);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(266, 18);
            this.label8.TabIndex = 84;
            this.label8.Text = "RPID設定順位(0,1...)とVD数を設定し実行しｊます。";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(18, 149);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(246, 18);
            this.label7.TabIndex = 83;
            this.label7.Text = "画面左上のRPIDを選択してください。そして、";
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(117, 45);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(56, 19);
            this.txtCount.TabIndex = 82;
            this.txtCount.Text = "1";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(24, 48);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(87, 16);
            this.label6.TabIndex = 81;
            this.label6.Text = "設定するRPID数";
            // 
            // btnInit
            // 
            this.btnInit.Location = new System.Drawing.Point(18, 110);
            this.btnInit.Name = "btnInit";
            this.btnInit.Size = new System.Drawing.Size(121, 23);
            this.btnInit.TabIndex = 80;
            this.btnInit.Text = "既存RPIDﾘｽﾄ初期化";
            this.btnInit.Click += new System.EventHandler(this.btnInit_Click);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(18, 25);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(266, 18);
            this.label5.TabIndex = 79;
            this.label5.Text = "S2F33で送信したいRPID数を設定し実行ます。";
            // 
            // btnGetContent
            // 
            this.btnGetContent.Location = new System.Drawing.Point(232, 39);
            this.btnGetContent.Name = "btnGetContent";
            this.btnGetContent.Size = new System.Drawing.Size(104, 23);
            this.btnGetContent.TabIndex = 93;
            this.btnGetContent.Text = "RPｺﾝﾃﾝﾄ取得";
            this.btnGetContent.Click += new System.EventHandler(this.btnGetContent_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(241, 7);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(47, 23);
            this.btnRefresh.TabIndex = 94;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnShowDgv.Location = new System.Drawing.Point(124, 39);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 107;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            // 
            // formRP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(348, 645);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnGetContent);
            this.Controls.Add(this.gbS2F33);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnS6F19);
            this.Controls.Add(this.cbOrder);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.getAllRpid);
            this.Controls.Add(this.btnGetRpid);
            this.Controls.Add(this.btnName);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formRP";
            this.Text = "formRP";
            this.Load += new System.EventHandler(this.formRP_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formRP_FormClosing);
            this.gbS2F33.ResumeLayout(false);
            this.gbS2F33.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button getAllRpid;
        internal System.Windows.Forms.Button btnGetRpid;
        internal System.Windows.Forms.Button btnName;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.ComboBox cbOrder;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Button btnS6F19;
        private System.Windows.Forms.GroupBox gbS2F33;
        private System.Windows.Forms.ComboBox cbOrderP;
        private System.Windows.Forms.ListBox lstVid;
        internal System.Windows.Forms.Label label13;
        internal System.Windows.Forms.Button btnS2F33;
        internal System.Windows.Forms.Button btnAddVid;
        internal System.Windows.Forms.ComboBox cbVid;
        internal System.Windows.Forms.Label label12;
        internal System.Windows.Forms.Label label11;
        internal System.Windows.Forms.TextBox txtVidCount;
        internal System.Windows.Forms.Label label10;
        internal System.Windows.Forms.Label label9;
        internal System.Windows.Forms.Button btnInitLink;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Button btnInit;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Button btnGetContent;
        internal System.Windows.Forms.Button btnS2F33AllSend;
        internal System.Windows.Forms.Button btnS2F33AllDel;
        internal System.Windows.Forms.TextBox txtNewRpid;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnNewRpid;
        internal System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.Button btnShowDgv;
    }
}
