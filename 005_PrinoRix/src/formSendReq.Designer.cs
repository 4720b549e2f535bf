namespace PrinoRix
{
    partial class formSendReq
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnQuit = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbPpid = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnS7F5 = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbOnOff = new System.Windows.Forms.ComboBox();
            this.cbAlid = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnMsgSend = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.button2 = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.button1 = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.btnS2F31 = new System.Windows.Forms.Button();
            this.btnS1F13 = new System.Windows.Forms.Button();
            this.btnS2F17 = new System.Windows.Forms.Button();
            this.btnS1F1 = new System.Windows.Forms.Button();
            this.btnS1F65 = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(201, 294);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(72, 20);
            this.btnQuit.TabIndex = 77;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cbPpid);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.btnS7F5);
            this.groupBox1.Location = new System.Drawing.Point(7, 100);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(266, 91);
            this.groupBox1.TabIndex = 104;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "S7F5送信例";
            // 
            // cbPpid
            // 
            this.cbPpid.Location = new System.Drawing.Point(74, 16);
            this.cbPpid.Name = "cbPpid";
            this.cbPpid.Size = new System.Drawing.Size(186, 20);
            this.cbPpid.TabIndex = 106;
            this.cbPpid.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(33, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(44, 20);
            this.label1.TabIndex = 105;
            this.label1.Text = "PPID";
            // 
            // btnS7F5
            // 
            this.btnS7F5.BackColor = System.Drawing.SystemColors.Control;
            this.btnS7F5.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS7F5.Location = new System.Drawing.Point(168, 50);
            this.btnS7F5.Name = "btnS7F5";
            this.btnS7F5.Size = new System.Drawing.Size(83, 23);
            this.btnS7F5.TabIndex = 104;
            this.btnS7F5.Text = "S7F5送信";
            this.btnS7F5.UseVisualStyleBackColor = false;
            this.btnS7F5.Click += new System.EventHandler(this.btnS7F5_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.cbOnOff);
            this.groupBox2.Controls.Add(this.cbAlid);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.btnMsgSend);
            this.groupBox2.Location = new System.Drawing.Point(7, 3);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(266, 91);
            this.groupBox2.TabIndex = 105;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "S5F1送信例";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(6, 43);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(64, 16);
            this.label3.TabIndex = 110;
            this.label3.Text = "復旧/発生";
            // 
            // cbOnOff
            // 
            this.cbOnOff.Items.AddRange(new object[] {
            "復旧(0)",
            "発生(1)"});
            this.cbOnOff.Location = new System.Drawing.Point(76, 40);
            this.cbOnOff.Name = "cbOnOff";
            this.cbOnOff.Size = new System.Drawing.Size(72, 20);
            this.cbOnOff.TabIndex = 109;
            // 
            // cbAlid
            // 
            this.cbAlid.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.cbAlid.Items.AddRange(new object[] {
            "Off(0)",
            "On (1)"});
            this.cbAlid.Location = new System.Drawing.Point(74, 15);
            this.cbAlid.Name = "cbAlid";
            this.cbAlid.Size = new System.Drawing.Size(186, 20);
            this.cbAlid.TabIndex = 79;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(33, 15);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(32, 16);
            this.label2.TabIndex = 78;
            this.label2.Text = "ALID";
            // 
            // btnMsgSend
            // 
            this.btnMsgSend.BackColor = System.Drawing.SystemColors.Control;
            this.btnMsgSend.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnMsgSend.Location = new System.Drawing.Point(168, 52);
            this.btnMsgSend.Name = "btnMsgSend";
            this.btnMsgSend.Size = new System.Drawing.Size(83, 23);
            this.btnMsgSend.TabIndex = 77;
            this.btnMsgSend.Text = "S5F1送信";
            this.btnMsgSend.UseVisualStyleBackColor = false;
            this.btnMsgSend.Click += new System.EventHandler(this.btnMsgSend_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.button2);
            this.groupBox3.Controls.Add(this.label4);
            this.groupBox3.Controls.Add(this.txtCount);
            this.groupBox3.Controls.Add(this.button1);
            this.groupBox3.Location = new System.Drawing.Point(7, 197);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(266, 91);
            this.groupBox3.TabIndex = 106;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "S6F11送信例";
            // 
            // button2
            // 
            this.button2.BackColor = System.Drawing.SystemColors.Control;
            this.button2.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.button2.Location = new System.Drawing.Point(168, 50);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(83, 23);
            this.button2.TabIndex = 109;
            this.button2.Text = "停止";
            this.button2.UseVisualStyleBackColor = false;
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(72, 31);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(44, 16);
            this.label4.TabIndex = 108;
            this.label4.Text = "回数";
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(58, 50);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(58, 19);
            this.txtCount.TabIndex = 107;
            this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // button1
            // 
            this.button1.BackColor = System.Drawing.SystemColors.Control;
            this.button1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.button1.Location = new System.Drawing.Point(168, 18);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(83, 23);
            this.button1.TabIndex = 104;
            this.button1.Text = "S6F11送信";
            this.button1.UseVisualStyleBackColor = false;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.btnS1F65);
            this.groupBox4.Controls.Add(this.btnS2F31);
            this.groupBox4.Controls.Add(this.btnS1F13);
            this.groupBox4.Controls.Add(this.btnS2F17);
            this.groupBox4.Controls.Add(this.btnS1F1);
            this.groupBox4.Location = new System.Drawing.Point(279, 3);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(185, 188);
            this.groupBox4.TabIndex = 107;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "S1F1送信例";
            // 
            // btnS2F31
            // 
            this.btnS2F31.BackColor = System.Drawing.SystemColors.Control;
            this.btnS2F31.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS2F31.Location = new System.Drawing.Point(96, 52);
            this.btnS2F31.Name = "btnS2F31";
            this.btnS2F31.Size = new System.Drawing.Size(83, 23);
            this.btnS2F31.TabIndex = 80;
            this.btnS2F31.Text = "S2F31送信";
            this.btnS2F31.UseVisualStyleBackColor = false;
            this.btnS2F31.Click += new System.EventHandler(this.btnS2F31_Click);
            // 
            // btnS1F13
            // 
            this.btnS1F13.BackColor = System.Drawing.SystemColors.Control;
            this.btnS1F13.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS1F13.Location = new System.Drawing.Point(95, 18);
            this.btnS1F13.Name = "btnS1F13";
            this.btnS1F13.Size = new System.Drawing.Size(83, 23);
            this.btnS1F13.TabIndex = 79;
            this.btnS1F13.Text = "S1F13送信";
            this.btnS1F13.UseVisualStyleBackColor = false;
            this.btnS1F13.Click += new System.EventHandler(this.btnS1F13_Click);
            // 
            // btnS2F17
            // 
            this.btnS2F17.BackColor = System.Drawing.SystemColors.Control;
            this.btnS2F17.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS2F17.Location = new System.Drawing.Point(6, 52);
            this.btnS2F17.Name = "btnS2F17";
            this.btnS2F17.Size = new System.Drawing.Size(83, 23);
            this.btnS2F17.TabIndex = 78;
            this.btnS2F17.Text = "S2F17送信";
            this.btnS2F17.UseVisualStyleBackColor = false;
            this.btnS2F17.Click += new System.EventHandler(this.btnS2F17_Click);
            // 
            // btnS1F1
            // 
            this.btnS1F1.BackColor = System.Drawing.SystemColors.Control;
            this.btnS1F1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS1F1.Location = new System.Drawing.Point(6, 18);
            this.btnS1F1.Name = "btnS1F1";
            this.btnS1F1.Size = new System.Drawing.Size(83, 23);
            this.btnS1F1.TabIndex = 77;
            this.btnS1F1.Text = "S1F1送信";
            this.btnS1F1.UseVisualStyleBackColor = false;
            this.btnS1F1.Click += new System.EventHandler(this.btnS1F1_Click);
            // 
            // btnS1F65
            // 
            this.btnS1F65.BackColor = System.Drawing.SystemColors.Control;
            this.btnS1F65.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnS1F65.Location = new System.Drawing.Point(6, 81);
            this.btnS1F65.Name = "btnS1F65";
            this.btnS1F65.Size = new System.Drawing.Size(83, 23);
            this.btnS1F65.TabIndex = 82;
            this.btnS1F65.Text = "S1F65送信";
            this.btnS1F65.UseVisualStyleBackColor = false;
            this.btnS1F65.Click += new System.EventHandler(this.btnS1F65_Click);
            // 
            // formSendReq
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(469, 316);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnQuit);
            this.Name = "formSendReq";
            this.Text = "formSendReq";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSendReq_FormClosing);
            this.Load += new System.EventHandler(this.formSendReq_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnQuit;
        private System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.ComboBox cbPpid;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnS7F5;
        private System.Windows.Forms.GroupBox groupBox2;
        internal System.Windows.Forms.Button btnMsgSend;
        internal System.Windows.Forms.ComboBox cbAlid;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.ComboBox cbOnOff;
        private System.Windows.Forms.GroupBox groupBox3;
        internal System.Windows.Forms.Button button1;
        internal System.Windows.Forms.Button button2;
        internal System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txtCount;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.GroupBox groupBox4;
        internal System.Windows.Forms.Button btnS1F1;
        internal System.Windows.Forms.Button btnS2F17;
        internal System.Windows.Forms.Button btnS1F13;
        internal System.Windows.Forms.Button btnS2F31;
        internal System.Windows.Forms.Button btnS1F65;
    }
}
