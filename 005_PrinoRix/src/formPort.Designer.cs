namespace PrinoRix
{
    partial class formPort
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
            this.label9 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.cbGrpName = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.cbGAction = new System.Windows.Forms.ComboBox();
            this.btnGSend = new System.Windows.Forms.Button();
            this.lstGPara = new System.Windows.Forms.ListBox();
            this.txtGCount = new System.Windows.Forms.TextBox();
            this.cbGPname = new System.Windows.Forms.ComboBox();
            this.btnGSetAll = new System.Windows.Forms.Button();
            this.cbGPval = new System.Windows.Forms.ComboBox();
            this.btnGAdd = new System.Windows.Forms.Button();
            this.cbGroup = new System.Windows.Forms.ComboBox();
            this.btnGInit = new System.Windows.Forms.Button();
            this.label6 = new System.Windows.Forms.Label();
            this.cbAccess = new System.Windows.Forms.ComboBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.cbAction = new System.Windows.Forms.ComboBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.lstPara = new System.Windows.Forms.ListBox();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.cbPname = new System.Windows.Forms.ComboBox();
            this.btnSetAll = new System.Windows.Forms.Button();
            this.cbPval = new System.Windows.Forms.ComboBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.cbPort = new System.Windows.Forms.ComboBox();
            this.btnInit = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.btnSendA = new System.Windows.Forms.Button();
            this.lstPort = new System.Windows.Forms.ListBox();
            this.txtCountA = new System.Windows.Forms.TextBox();
            this.btnAddAllPort = new System.Windows.Forms.Button();
            this.btnAddPort = new System.Windows.Forms.Button();
            this.cbPortA = new System.Windows.Forms.ComboBox();
            this.btnInitA = new System.Windows.Forms.Button();
            this.groupBox3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            //
            //label9
            //
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(128, 78);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(38, 12);
            this.label9.TabIndex = 48;
            this.label9.Text = "Port数";
            //
            //btnQuit
            //
            this.btnQuit.Location = new System.Drawing.Point(325, 136);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(63, 21);
            this.btnQuit.TabIndex = 1;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            //
            //label8
            //
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(5, 53);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(51, 12);
            this.label8.TabIndex = 44;
            this.label8.Text = "Ptn(Port)";
            //
            //label10
            //
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(6, 21);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(70, 12);
            this.label10.TabIndex = 42;
            this.label10.Text = "AccessMode";
            //
            //groupBox3
            //
            this.groupBox3.Controls.Add(this.label11);
            this.groupBox3.Controls.Add(this.label12);
            this.groupBox3.Controls.Add(this.label13);
            this.groupBox3.Controls.Add(this.cbGrpName);
            this.groupBox3.Controls.Add(this.label15);
            this.groupBox3.Controls.Add(this.label16);
            this.groupBox3.Controls.Add(this.cbGAction);
            this.groupBox3.Controls.Add(this.btnGSend);
            this.groupBox3.Controls.Add(this.lstGPara);
            this.groupBox3.Controls.Add(this.txtGCount);
            this.groupBox3.Controls.Add(this.cbGPname);
            this.groupBox3.Controls.Add(this.btnGSetAll);
            this.groupBox3.Controls.Add(this.cbGPval);
            this.groupBox3.Controls.Add(this.btnGAdd);
            this.groupBox3.Controls.Add(this.cbGroup);
            this.groupBox3.Controls.Add(this.btnGInit);
            this.groupBox3.Location = new System.Drawing.Point(3, 3);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(404, 189);
            this.groupBox3.TabIndex = 6;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "ﾎﾟｰﾄｸﾞﾙｰﾌﾟｱｸｼｮﾝ";
            //
            //label11
            //
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(122, 114);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(40, 12);
            this.label11.TabIndex = 47;
            this.label11.Text = "Para数";
            //
            //label12
            //
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(295, 13);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(47, 12);
            this.label12.TabIndex = 46;
            this.label12.Text = "para list";
            //
            //label13
            //
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(5, 89);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(57, 12);
            this.label13.TabIndex = 45;
            this.label13.Text = "ParaValue";
            //
            //cbGrpName
            //
            this.cbGrpName.AutoSize = true;
            this.cbGrpName.Location = new System.Drawing.Point(6, 40);
            this.cbGrpName.Name = "cbGrpName";
            this.cbGrpName.Size = new System.Drawing.Size(60, 12);
            this.cbGrpName.TabIndex = 44;
            this.cbGrpName.Text = "ＧｒｐＮａｍｅ";
            //
            //label15
            //
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(5, 65);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(57, 12);
            this.label15.TabIndex = 43;
            this.label15.Text = "ParaName";
            //
            //label16
            //
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(6, 19);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(59, 12);
            this.label16.TabIndex = 42;
            this.label16.Text = "PortAction";
            //
            //cbGAction
            //
            this.cbGAction.FormattingEnabled = true;
            this.cbGAction.Location = new System.Drawing.Point(73, 14);
            this.cbGAction.Name = "cbGAction";
            this.cbGAction.Size = new System.Drawing.Size(176, 20);
            this.cbGAction.TabIndex = 33;
            //
            //btnGSend
            //
            this.btnGSend.Location = new System.Drawing.Point(76, 163);
            this.btnGSend.Name = "btnGSend";
            this.btnGSend.Size = new System.Drawing.Size(93, 20);
            this.btnGSend.TabIndex = 37;
            this.btnGSend.Text = "S3F23送信";
            this.btnGSend.UseVisualStyleBackColor = true;
            //
            //lstGPara
            //
            this.lstGPara.FormattingEnabled = true;
            this.lstGPara.ItemHeight = 12;
            this.lstGPara.Location = new System.Drawing.Point(261, 28);
            this.lstGPara.Name = "lstGPara";
            this.lstGPara.Size = new System.Drawing.Size(127, 148);
            this.lstGPara.TabIndex = 41;
            //
            //txtGCount
            //
            this.txtGCount.Location = new System.Drawing.Point(174, 110);
            this.txtGCount.Name = "txtGCount";
            this.txtGCount.Size = new System.Drawing.Size(61, 19);
            this.txtGCount.TabIndex = 40;
            this.txtGCount.Text = "1";
            //
            //cbGPname
            //
            this.cbGPname.FormattingEnabled = true;
            this.cbGPname.Location = new System.Drawing.Point(73, 60);
            this.cbGPname.Name = "cbGPname";
            this.cbGPname.Size = new System.Drawing.Size(176, 20);
            this.cbGPname.TabIndex = 39;
            //
            //btnGSetAll
            //
            this.btnGSetAll.Location = new System.Drawing.Point(142, 136);
            this.btnGSetAll.Name = "btnGSetAll";
            this.btnGSetAll.Size = new System.Drawing.Size(93, 20);
            this.btnGSetAll.TabIndex = 38;
            this.btnGSetAll.Text = "全Para設定";
            this.btnGSetAll.UseVisualStyleBackColor = true;
            //
            //cbGPval
            //
            this.cbGPval.FormattingEnabled = true;
            this.cbGPval.Location = new System.Drawing.Point(73, 84);
            this.cbGPval.Name = "cbGPval";
            this.cbGPval.Size = new System.Drawing.Size(176, 20);
            this.cbGPval.TabIndex = 34;
            //
            //btnGAdd
            //
            this.btnGAdd.Location = new System.Drawing.Point(19, 136);
            this.btnGAdd.Name = "btnGAdd";
            this.btnGAdd.Size = new System.Drawing.Size(93, 20);
            this.btnGAdd.TabIndex = 36;
            this.btnGAdd.Text = "Para追加";
            this.btnGAdd.UseVisualStyleBackColor = true;
            //
            //cbGroup
            //
            this.cbGroup.FormattingEnabled = true;
            this.cbGroup.Items.AddRange(new object[] {"Group1", "Group2"});
            this.cbGroup.Location = new System.Drawing.Point(73, 37);
            this.cbGroup.Name = "cbGroup";
            this.cbGroup.Size = new System.Drawing.Size(176, 20);
            this.cbGroup.TabIndex = 35;
            //
            //btnGInit
            //
            this.btnGInit.Location = new System.Drawing.Point(19, 110);
            this.btnGInit.Name = "btnGInit";
            this.btnGInit.Size = new System.Drawing.Size(93, 20);
            this.btnGInit.TabIndex = 32;
            this.btnGInit.Text = "Para初期設定";
            this.btnGInit.UseVisualStyleBackColor = true;
            //
            //label6
            //
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(290, 24);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(45, 12);
            this.label6.TabIndex = 46;
            this.label6.Text = "port list";
            //
            //cbAccess
            //
            this.cbAccess.FormattingEnabled = true;
            this.cbAccess.Location = new System.Drawing.Point(76, 16);
            this.cbAccess.Name = "cbAccess";
            this.cbAccess.Size = new System.Drawing.Size(176, 20);
            this.cbAccess.TabIndex = 33;
            //
            //groupBox1
            //
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.cbAction);
            this.groupBox1.Controls.Add(this.btnSend);
            this.groupBox1.Controls.Add(this.lstPara);
            this.groupBox1.Controls.Add(this.txtCount);
            this.groupBox1.Controls.Add(this.cbPname);
            this.groupBox1.Controls.Add(this.btnSetAll);
            this.groupBox1.Controls.Add(this.cbPval);
            this.groupBox1.Controls.Add(this.btnAdd);
            this.groupBox1.Controls.Add(this.cbPort);
            this.groupBox1.Controls.Add(this.btnInit);
            this.groupBox1.Location = new System.Drawing.Point(3, 201);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(404, 189);
            this.groupBox1.TabIndex = 4;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "ﾎﾟｰﾄｱｸｼｮﾝ";
            //
            //label7
            //
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(122, 114);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(40, 12);
            this.label7.TabIndex = 47;
            this.label7.Text = "Para数";
            //
            //label5
            //
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(295, 13);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(47, 12);
            this.label5.TabIndex = 46;
            this.label5.Text = "para list";
            //
            //label4
            //
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(5, 89);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(57, 12);
            this.label4.TabIndex = 45;
            this.label4.Text = "ParaValue";
            //
            //label3
            //
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(6, 40);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(51, 12);
            this.label3.TabIndex = 44;
            this.label3.Text = "Ptn(Port)";
            //
            //label2
            //
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(5, 65);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(57, 12);
            this.label2.TabIndex = 43;
            this.label2.Text = "ParaName";
            //
            //label1
            //
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 19);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(59, 12);
            this.label1.TabIndex = 42;
            this.label1.Text = "PortAction";
            //
            //cbAction
            //
            this.cbAction.FormattingEnabled = true;
            this.cbAction.Location = new System.Drawing.Point(71, 14);
            this.cbAction.Name = "cbAction";
            this.cbAction.Size = new System.Drawing.Size(176, 20);
            this.cbAction.TabIndex = 33;
            //
            //btnSend
            //
            this.btnSend.Location = new System.Drawing.Point(76, 163);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(93, 20);
            this.btnSend.TabIndex = 37;
            this.btnSend.Text = "S3F25送信";
            this.btnSend.UseVisualStyleBackColor = true;
            //
            //lstPara
            //
            this.lstPara.FormattingEnabled = true;
            this.lstPara.ItemHeight = 12;
            this.lstPara.Location = new System.Drawing.Point(261, 28);
            this.lstPara.Name = "lstPara";
            this.lstPara.Size = new System.Drawing.Size(127, 148);
            this.lstPara.TabIndex = 41;
            //
            //txtCount
            //
            this.txtCount.Location = new System.Drawing.Point(174, 110);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(61, 19);
            this.txtCount.TabIndex = 40;
            this.txtCount.Text = "1";
            //
            //cbPname
            //
            this.cbPname.FormattingEnabled = true;
            this.cbPname.Location = new System.Drawing.Point(71, 60);
            this.cbPname.Name = "cbPname";
            this.cbPname.Size = new System.Drawing.Size(176, 20);
            this.cbPname.TabIndex = 39;
            //
            //btnSetAll
            //
            this.btnSetAll.Location = new System.Drawing.Point(142, 136);
            this.btnSetAll.Name = "btnSetAll";
            this.btnSetAll.Size = new System.Drawing.Size(93, 20);
            this.btnSetAll.TabIndex = 38;
            this.btnSetAll.Text = "全Para設定";
            this.btnSetAll.UseVisualStyleBackColor = true;
            //
            //cbPval
            //
            this.cbPval.FormattingEnabled = true;
            this.cbPval.Location = new System.Drawing.Point(71, 84);
            this.cbPval.Name = "cbPval";
            this.cbPval.Size = new System.Drawing.Size(176, 20);
            this.cbPval.TabIndex = 34;
            //
            //btnAdd
            //
            this.btnAdd.Location = new System.Drawing.Point(19, 136);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(93, 20);
            this.btnAdd.TabIndex = 36;
            this.btnAdd.Text = "Para追加";
            this.btnAdd.UseVisualStyleBackColor = true;
            //
            //cbPort
            //
            this.cbPort.FormattingEnabled = true;
            this.cbPort.Items.AddRange(new object[] {"Port-1", "Port-2"});
            this.cbPort.Location = new System.Drawing.Point(71, 37);
            this.cbPort.Name = "cbPort";
            this.cbPort.Size = new System.Drawing.Size(176, 20);
            this.cbPort.TabIndex = 35;
            //
            //btnInit
            //
            this.btnInit.Location = new System.Drawing.Point(19, 110);
            this.btnInit.Name = "btnInit";
            this.btnInit.Size = new System.Drawing.Size(93, 20);
            this.btnInit.TabIndex = 32;
            this.btnInit.Text = "Para初期設定";
            this.btnInit.UseVisualStyleBackColor = true;
            //
            //groupBox2
            //
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Controls.Add(this.btnQuit);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.label8);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.cbAccess);
            this.groupBox2.Controls.Add(this.btnSendA);
            this.groupBox2.Controls.Add(this.lstPort);
            this.groupBox2.Controls.Add(this.txtCountA);
            this.groupBox2.Controls.Add(this.btnAddAllPort);
            this.groupBox2.Controls.Add(this.btnAddPort);
            this.groupBox2.Controls.Add(this.cbPortA);
            this.groupBox2.Controls.Add(this.btnInitA);
            this.groupBox2.Location = new System.Drawing.Point(3, 396);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(404, 160);
            this.groupBox2.TabIndex = 5;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "アクセス変更";
            //
            //btnSendA
            //
            this.btnSendA.Location = new System.Drawing.Point(76, 137);
            this.btnSendA.Name = "btnSendA";
            this.btnSendA.Size = new System.Drawing.Size(93, 20);
            this.btnSendA.TabIndex = 37;
            this.btnSendA.Text = "S3F27送信";
            this.btnSendA.UseVisualStyleBackColor = true;
            //
            //lstPort
            //
            this.lstPort.FormattingEnabled = true;
            this.lstPort.ItemHeight = 12;
            this.lstPort.Location = new System.Drawing.Point(260, 45);
            this.lstPort.Name = "lstPort";
            this.lstPort.Size = new System.Drawing.Size(127, 88);
            this.lstPort.TabIndex = 41;
            //
            //txtCountA
            //
            this.txtCountA.Location = new System.Drawing.Point(174, 74);
            this.txtCountA.Name = "txtCountA";
            this.txtCountA.Size = new System.Drawing.Size(61, 19);
            this.txtCountA.TabIndex = 40;
            this.txtCountA.Text = "1";
            //
            //btnAddAllPort
            //
            this.btnAddAllPort.Location = new System.Drawing.Point(142, 109);
            this.btnAddAllPort.Name = "btnAddAllPort";
            this.btnAddAllPort.Size = new System.Drawing.Size(93, 20);
            this.btnAddAllPort.TabIndex = 38;
            this.btnAddAllPort.Text = "全Port設定";
            this.btnAddAllPort.UseVisualStyleBackColor = true;
            //
            //btnAddPort
            //
            this.btnAddPort.Location = new System.Drawing.Point(19, 109);
            this.btnAddPort.Name = "btnAddPort";
            this.btnAddPort.Size = new System.Drawing.Size(93, 20);
            this.btnAddPort.TabIndex = 36;
            this.btnAddPort.Text = "Port追加";
            this.btnAddPort.UseVisualStyleBackColor = true;
            //
            //cbPortA
            //
            this.cbPortA.FormattingEnabled = true;
            this.cbPortA.Items.AddRange(new object[] {"Port-1", "Port-2"});
            this.cbPortA.Location = new System.Drawing.Point(76, 45);
            this.cbPortA.Name = "cbPortA";
            this.cbPortA.Size = new System.Drawing.Size(176, 20);
            this.cbPortA.TabIndex = 35;
            //
            //btnInitA
            //
            this.btnInitA.Location = new System.Drawing.Point(19, 74);
            this.btnInitA.Name = "btnInitA";
            this.btnInitA.Size = new System.Drawing.Size(93, 20);
            this.btnInitA.TabIndex = 32;
            this.btnInitA.Text = "PortList初期設定";
            this.btnInitA.UseVisualStyleBackColor = true;
            //
            //formPort
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 12.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(410, 557);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2);
            this.Name = "formPort";
            this.Text = "formPort";
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.Load += new System.EventHandler(this.formPort_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPort_FormClosing);
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            this.btnInit.Click += new System.EventHandler(this.btnInit_Click);
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.btnSetAll.Click += new System.EventHandler(this.btnSetAll_Click);
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            this.btnInitA.Click += new System.EventHandler(this.btnInitA_Click);
            this.btnAddPort.Click += new System.EventHandler(this.btnAddPort_Click);
            this.btnAddAllPort.Click += new System.EventHandler(this.btnAddAllPort_Click);
            this.btnSendA.Click += new System.EventHandler(this.btnSendA_Click);
            this.btnGInit.Click += new System.EventHandler(this.btnGInit_Click);
            this.btnGAdd.Click += new System.EventHandler(this.btnGAdd_Click);
            this.btnGSetAll.Click += new System.EventHandler(this.btnGSetAll_Click);
            this.btnGSend.Click += new System.EventHandler(this.btnGSend_Click);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Button btnQuit;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label cbGrpName;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.ComboBox cbGAction;
        private System.Windows.Forms.Button btnGSend;
        private System.Windows.Forms.ListBox lstGPara;
        private System.Windows.Forms.TextBox txtGCount;
        private System.Windows.Forms.ComboBox cbGPname;
        private System.Windows.Forms.Button btnGSetAll;
        private System.Windows.Forms.ComboBox cbGPval;
        private System.Windows.Forms.Button btnGAdd;
        private System.Windows.Forms.ComboBox cbGroup;
        private System.Windows.Forms.Button btnGInit;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbAccess;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbAction;
        private System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.ListBox lstPara;
        private System.Windows.Forms.TextBox txtCount;
        private System.Windows.Forms.ComboBox cbPname;
        private System.Windows.Forms.Button btnSetAll;
        private System.Windows.Forms.ComboBox cbPval;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ComboBox cbPort;
        private System.Windows.Forms.Button btnInit;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Button btnSendA;
        private System.Windows.Forms.ListBox lstPort;
        private System.Windows.Forms.TextBox txtCountA;
        private System.Windows.Forms.Button btnAddAllPort;
        private System.Windows.Forms.Button btnAddPort;
        private System.Windows.Forms.ComboBox cbPortA;
        private System.Windows.Forms.Button btnInitA;
    }
}
