namespace PrinoRix
{
    partial class formAckSet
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

        private static object[] ack_items()
        {
            return new object[] {
                "通常",
                "  1",
                "  2",
                "  3",
                "  4",
                "  5",
                "  6",
                "  7",
                "  8",
                "  9",
                " 10",
                " 11",
                " 12",
                " 13",
                " 14",
                " 15"};
        }

        private static object[] bool_items()
        {
            return new object[] {
                "False",
                "True"};
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formAckSet));
            this.label1 = new System.Windows.Forms.Label();
            this.btnSet = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.cbS1F15 = new System.Windows.Forms.ComboBox();
            this.cbS1F17 = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbS2F41 = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.cbS2F23 = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.cbS3F17 = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cbS2F49 = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cbS2F45 = new System.Windows.Forms.ComboBox();
            this.label8 = new System.Windows.Forms.Label();
            this.cbS2F43 = new System.Windows.Forms.ComboBox();
            this.label9 = new System.Windows.Forms.Label();
            this.cbS3F35 = new System.Windows.Forms.ComboBox();
            this.label10 = new System.Windows.Forms.Label();
            this.cbS3F27 = new System.Windows.Forms.ComboBox();
            this.label11 = new System.Windows.Forms.Label();
            this.cbS3F25 = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.cbS3F23 = new System.Windows.Forms.ComboBox();
            this.label13 = new System.Windows.Forms.Label();
            this.cbS7F23 = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.cbS7F3 = new System.Windows.Forms.ComboBox();
            this.label16 = new System.Windows.Forms.Label();
            this.cbS7F1 = new System.Windows.Forms.ComboBox();
            this.label17 = new System.Windows.Forms.Label();
            this.cbS16F27 = new System.Windows.Forms.ComboBox();
            this.label20 = new System.Windows.Forms.Label();
            this.cbS16F17 = new System.Windows.Forms.ComboBox();
            this.label21 = new System.Windows.Forms.Label();
            this.cbS16F15 = new System.Windows.Forms.ComboBox();
            this.label22 = new System.Windows.Forms.Label();
            this.cbS16F11 = new System.Windows.Forms.ComboBox();
            this.label23 = new System.Windows.Forms.Label();
            this.cbS16F5 = new System.Windows.Forms.ComboBox();
            this.label24 = new System.Windows.Forms.Label();
            this.cbS15F13 = new System.Windows.Forms.ComboBox();
            this.label25 = new System.Windows.Forms.Label();
            this.cbS15F5 = new System.Windows.Forms.ComboBox();
            this.label26 = new System.Windows.Forms.Label();
            this.cbS15F3 = new System.Windows.Forms.ComboBox();
            this.label27 = new System.Windows.Forms.Label();
            this.cbS14F21 = new System.Windows.Forms.ComboBox();
            this.label28 = new System.Windows.Forms.Label();
            this.cbS14F19 = new System.Windows.Forms.ComboBox();
            this.label29 = new System.Windows.Forms.Label();
            this.cbS14F11 = new System.Windows.Forms.ComboBox();
            this.label30 = new System.Windows.Forms.Label();
            this.cbS14F9 = new System.Windows.Forms.ComboBox();
            this.label31 = new System.Windows.Forms.Label();
            this.cbS10F5 = new System.Windows.Forms.ComboBox();
            this.label32 = new System.Windows.Forms.Label();
            this.cbS10F3 = new System.Windows.Forms.ComboBox();
            this.label33 = new System.Windows.Forms.Label();
            this.btnDefault = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(298, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "受信した１次ﾒｯｾｰｼﾞに対して応答するAckの値を設定します。";
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(218, 515);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(67, 23);
            this.btnSet.TabIndex = 1;
            this.btnSet.Text = "設定";
            this.btnSet.UseVisualStyleBackColor = true;
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(301, 515);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(61, 23);
            this.btnQuit.TabIndex = 2;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(14, 54);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(72, 12);
            this.label2.TabIndex = 3;
            this.label2.Text = "S1F15 oflack";
            // 
            // cbS1F15
            // 
            this.cbS1F15.FormattingEnabled = true;
            this.cbS1F15.Items.AddRange(ack_items());
            this.cbS1F15.Location = new System.Drawing.Point(94, 51);
            this.cbS1F15.Name = "cbS1F15";
            this.cbS1F15.Size = new System.Drawing.Size(66, 20);
            this.cbS1F15.TabIndex = 4;
            this.cbS1F15.Text = "通常";
            // 
            // cbS1F17
            // 
            this.cbS1F17.FormattingEnabled = true;
            this.cbS1F17.Items.AddRange(ack_items());
            this.cbS1F17.Location = new System.Drawing.Point(94, 81);
            this.cbS1F17.Name = "cbS1F17";
            this.cbS1F17.Size = new System.Drawing.Size(66, 20);
            this.cbS1F17.TabIndex = 6;
            this.cbS1F17.Text = "通常";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(14, 84);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(74, 12);
            this.label3.TabIndex = 5;
            this.label3.Text = "S1F17 onlack";
            // 
            // cbS2F41
            // 
            this.cbS2F41.FormattingEnabled = true;
            this.cbS2F41.Items.AddRange(ack_items());
            this.cbS2F41.Location = new System.Drawing.Point(94, 142);
            this.cbS2F41.Name = "cbS2F41";
            this.cbS2F41.Size = new System.Drawing.Size(66, 20);
            this.cbS2F41.TabIndex = 10;
            this.cbS2F41.Text = "通常";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(14, 145);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(71, 12);
            this.label4.TabIndex = 9;
            this.label4.Text = "S2F41 hcack";
            // 
            // cbS2F23
            // 
            this.cbS2F23.FormattingEnabled = true;
            this.cbS2F23.Items.AddRange(ack_items());
            this.cbS2F23.Location = new System.Drawing.Point(94, 112);
            this.cbS2F23.Name = "cbS2F23";
            this.cbS2F23.Size = new System.Drawing.Size(66, 20);
            this.cbS2F23.TabIndex = 8;
            this.cbS2F23.Text = "通常";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(14, 115);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(69, 12);
            this.label5.TabIndex = 7;
            this.label5.Text = "S2F23 rsack";
            // 
            // cbS3F17
            // 
            this.cbS3F17.FormattingEnabled = true;
            this.cbS3F17.Items.AddRange(ack_items());
            this.cbS3F17.Location = new System.Drawing.Point(96, 264);
            this.cbS3F17.Name = "cbS3F17";
            this.cbS3F17.Size = new System.Drawing.Size(66, 20);
            this.cbS3F17.TabIndex = 18;
            this.cbS3F17.Text = "通常";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(16, 267);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(71, 12);
            this.label6.TabIndex = 17;
            this.label6.Text = "S3F17 caack";
            // 
            // cbS2F49
            // 
            this.cbS2F49.FormattingEnabled = true;
            this.cbS2F49.Items.AddRange(ack_items());
            this.cbS2F49.Location = new System.Drawing.Point(96, 234);
            this.cbS2F49.Name = "cbS2F49";
            this.cbS2F49.Size = new System.Drawing.Size(66, 20);
            this.cbS2F49.TabIndex = 16;
            this.cbS2F49.Text = "通常";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(16, 237);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(71, 12);
            this.label7.TabIndex = 15;
            this.label7.Text = "S2F49 hcack";
            // 
            // cbS2F45
            // 
            this.cbS2F45.FormattingEnabled = true;
            this.cbS2F45.Items.AddRange(ack_items());
            this.cbS2F45.Location = new System.Drawing.Point(96, 203);
            this.cbS2F45.Name = "cbS2F45";
            this.cbS2F45.Size = new System.Drawing.Size(66, 20);
            this.cbS2F45.TabIndex = 14;
            this.cbS2F45.Text = "通常";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(16, 206);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(68, 12);
            this.label8.TabIndex = 13;
            this.label8.Text = "S2F45 lvack";
            // 
            // cbS2F43
            // 
            this.cbS2F43.FormattingEnabled = true;
            this.cbS2F43.Items.AddRange(ack_items());
            this.cbS2F43.Location = new System.Drawing.Point(96, 173);
            this.cbS2F43.Name = "cbS2F43";
            this.cbS2F43.Size = new System.Drawing.Size(66, 20);
            this.cbS2F43.TabIndex = 12;
            this.cbS2F43.Text = "通常";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(16, 176);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(69, 12);
            this.label9.TabIndex = 11;
            this.label9.Text = "S2F43 rsack";
            // 
            // cbS3F35
            // 
            this.cbS3F35.FormattingEnabled = true;
            this.cbS3F35.Items.AddRange(ack_items());
            this.cbS3F35.Location = new System.Drawing.Point(96, 384);
            this.cbS3F35.Name = "cbS3F35";
            this.cbS3F35.Size = new System.Drawing.Size(66, 20);
            this.cbS3F35.TabIndex = 26;
            this.cbS3F35.Text = "通常";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(16, 387);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(78, 12);
            this.label10.TabIndex = 25;
            this.label10.Text = "S3F35 rpmack";
            // 
            // cbS3F27
            // 
            this.cbS3F27.FormattingEnabled = true;
            this.cbS3F27.Items.AddRange(ack_items());
            this.cbS3F27.Location = new System.Drawing.Point(96, 354);
            this.cbS3F27.Name = "cbS3F27";
            this.cbS3F27.Size = new System.Drawing.Size(66, 20);
            this.cbS3F27.TabIndex = 24;
            this.cbS3F27.Text = "通常";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(16, 357);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(71, 12);
            this.label11.TabIndex = 23;
            this.label11.Text = "S3F27 caack";
            // 
            // cbS3F25
            // 
            this.cbS3F25.FormattingEnabled = true;
            this.cbS3F25.Items.AddRange(ack_items());
            this.cbS3F25.Location = new System.Drawing.Point(96, 323);
            this.cbS3F25.Name = "cbS3F25";
            this.cbS3F25.Size = new System.Drawing.Size(66, 20);
            this.cbS3F25.TabIndex = 22;
            this.cbS3F25.Text = "通常";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(16, 326);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(71, 12);
            this.label12.TabIndex = 21;
            this.label12.Text = "S3F25 caack";
            // 
            // cbS3F23
            // 
            this.cbS3F23.FormattingEnabled = true;
            this.cbS3F23.Items.AddRange(ack_items());
            this.cbS3F23.Location = new System.Drawing.Point(96, 293);
            this.cbS3F23.Name = "cbS3F23";
            this.cbS3F23.Size = new System.Drawing.Size(66, 20);
            this.cbS3F23.TabIndex = 20;
            this.cbS3F23.Text = "通常";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(16, 296);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(71, 12);
            this.label13.TabIndex = 19;
            this.label13.Text = "S3F23 caack";
            // 
            // cbS7F23
            // 
            this.cbS7F23.FormattingEnabled = true;
            this.cbS7F23.Items.AddRange(ack_items());
            this.cbS7F23.Location = new System.Drawing.Point(96, 475);
            this.cbS7F23.Name = "cbS7F23";
            this.cbS7F23.Size = new System.Drawing.Size(66, 20);
            this.cbS7F23.TabIndex = 32;
            this.cbS7F23.Text = "通常";
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(16, 478);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(71, 12);
            this.label15.TabIndex = 31;
            this.label15.Text = "S7F23 ackc7";
            // 
            // cbS7F3
            // 
            this.cbS7F3.FormattingEnabled = true;
            this.cbS7F3.Items.AddRange(ack_items());
            this.cbS7F3.Location = new System.Drawing.Point(96, 444);
            this.cbS7F3.Name = "cbS7F3";
            this.cbS7F3.Size = new System.Drawing.Size(66, 20);
            this.cbS7F3.TabIndex = 30;
            this.cbS7F3.Text = "通常";
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(16, 447);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(65, 12);
            this.label16.TabIndex = 29;
            this.label16.Text = "S7F3 ackc7";
            // 
            // cbS7F1
            // 
            this.cbS7F1.FormattingEnabled = true;
            this.cbS7F1.Items.AddRange(ack_items());
            this.cbS7F1.Location = new System.Drawing.Point(96, 414);
            this.cbS7F1.Name = "cbS7F1";
            this.cbS7F1.Size = new System.Drawing.Size(66, 20);
            this.cbS7F1.TabIndex = 28;
            this.cbS7F1.Text = "通常";
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Location = new System.Drawing.Point(16, 417);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(65, 12);
            this.label17.TabIndex = 27;
            this.label17.Text = "S7F1 ackc7";
            // 
            // cbS16F27
            // 
            this.cbS16F27.FormattingEnabled = true;
            this.cbS16F27.Items.AddRange(bool_items());
            this.cbS16F27.Location = new System.Drawing.Point(296, 444);
            this.cbS16F27.Name = "cbS16F27";
            this.cbS16F27.Size = new System.Drawing.Size(66, 20);
            this.cbS16F27.TabIndex = 62;
            this.cbS16F27.Text = "通常";
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(216, 447);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(71, 12);
            this.label20.TabIndex = 61;
            this.label20.Text = "S16F27 acka";
            // 
            // cbS16F17
            // 
            this.cbS16F17.FormattingEnabled = true;
            this.cbS16F17.Items.AddRange(bool_items());
            this.cbS16F17.Location = new System.Drawing.Point(296, 414);
            this.cbS16F17.Name = "cbS16F17";
            this.cbS16F17.Size = new System.Drawing.Size(66, 20);
            this.cbS16F17.TabIndex = 60;
            this.cbS16F17.Text = "通常";
            // 
            // label21
            // 
            this.label21.AutoSize = true;
            this.label21.Location = new System.Drawing.Point(216, 417);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(71, 12);
            this.label21.TabIndex = 59;
            this.label21.Text = "S16F17 acka";
            // 
            // cbS16F15
            // 
            this.cbS16F15.FormattingEnabled = true;
            this.cbS16F15.Items.AddRange(bool_items());
            this.cbS16F15.Location = new System.Drawing.Point(296, 384);
            this.cbS16F15.Name = "cbS16F15";
            this.cbS16F15.Size = new System.Drawing.Size(66, 20);
            this.cbS16F15.TabIndex = 58;
            this.cbS16F15.Text = "通常";
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Location = new System.Drawing.Point(216, 387);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(71, 12);
            this.label22.TabIndex = 57;
            this.label22.Text = "S16F15 acka";
            // 
            // cbS16F11
            // 
            this.cbS16F11.FormattingEnabled = true;
            this.cbS16F11.Items.AddRange(bool_items());
            this.cbS16F11.Location = new System.Drawing.Point(296, 354);
            this.cbS16F11.Name = "cbS16F11";
            this.cbS16F11.Size = new System.Drawing.Size(66, 20);
            this.cbS16F11.TabIndex = 56;
            this.cbS16F11.Text = "通常";
            // 
            // label23
            // 
            this.label23.AutoSize = true;
            this.label23.Location = new System.Drawing.Point(216, 357);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(71, 12);
            this.label23.TabIndex = 55;
            this.label23.Text = "S16F11 acka";
            // 
            // cbS16F5
            // 
            this.cbS16F5.FormattingEnabled = true;
            this.cbS16F5.Items.AddRange(bool_items());
            this.cbS16F5.Location = new System.Drawing.Point(296, 323);
            this.cbS16F5.Name = "cbS16F5";
            this.cbS16F5.Size = new System.Drawing.Size(66, 20);
            this.cbS16F5.TabIndex = 54;
            this.cbS16F5.Text = "通常";
            // 
            // label24
            // 
            this.label24.AutoSize = true;
            this.label24.Location = new System.Drawing.Point(216, 326);
            this.label24.Name = "label24";
            this.label24.Size = new System.Drawing.Size(65, 12);
            this.label24.TabIndex = 53;
            this.label24.Text = "S16F5 acka";
            // 
            // cbS15F13
            // 
            this.cbS15F13.FormattingEnabled = true;
            this.cbS15F13.Items.AddRange(ack_items());
            this.cbS15F13.Location = new System.Drawing.Point(296, 293);
            this.cbS15F13.Name = "cbS15F13";
            this.cbS15F13.Size = new System.Drawing.Size(66, 20);
            this.cbS15F13.TabIndex = 52;
            this.cbS15F13.Text = "通常";
            // 
            // label25
            // 
            this.label25.AutoSize = true;
            this.label25.Location = new System.Drawing.Point(216, 296);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(78, 12);
            this.label25.TabIndex = 51;
            this.label25.Text = "S15F13 rmack";
            // 
            // cbS15F5
            // 
            this.cbS15F5.FormattingEnabled = true;
            this.cbS15F5.Items.AddRange(ack_items());
            this.cbS15F5.Location = new System.Drawing.Point(296, 264);
            this.cbS15F5.Name = "cbS15F5";
            this.cbS15F5.Size = new System.Drawing.Size(66, 20);
            this.cbS15F5.TabIndex = 50;
            this.cbS15F5.Text = "通常";
            // 
            // label26
            // 
            this.label26.AutoSize = true;
            this.label26.Location = new System.Drawing.Point(216, 267);
            this.label26.Name = "label26";
            this.label26.Size = new System.Drawing.Size(72, 12);
            this.label26.TabIndex = 49;
            this.label26.Text = "S15F5 rmack";
            // 
            // cbS15F3
            // 
            this.cbS15F3.FormattingEnabled = true;
            this.cbS15F3.Items.AddRange(ack_items());
            this.cbS15F3.Location = new System.Drawing.Point(296, 234);
            this.cbS15F3.Name = "cbS15F3";
            this.cbS15F3.Size = new System.Drawing.Size(66, 20);
            this.cbS15F3.TabIndex = 48;
            this.cbS15F3.Text = "通常";
            // 
            // label27
            // 
            this.label27.AutoSize = true;
            this.label27.Location = new System.Drawing.Point(216, 237);
            this.label27.Name = "label27";
            this.label27.Size = new System.Drawing.Size(72, 12);
            this.label27.TabIndex = 47;
            this.label27.Text = "S15F3 rmack";
            // 
            // cbS14F21
            // 
            this.cbS14F21.FormattingEnabled = true;
            this.cbS14F21.Items.AddRange(ack_items());
            this.cbS14F21.Location = new System.Drawing.Point(296, 203);
            this.cbS14F21.Name = "cbS14F21";
            this.cbS14F21.Size = new System.Drawing.Size(66, 20);
            this.cbS14F21.TabIndex = 46;
            this.cbS14F21.Text = "通常";
            // 
            // label28
            // 
            this.label28.AutoSize = true;
            this.label28.Location = new System.Drawing.Point(212, 206);
            this.label28.Name = "label28";
            this.label28.Size = new System.Drawing.Size(87, 12);
            this.label28.TabIndex = 45;
            this.label28.Text = "S14F21 dataack";
            // 
            // cbS14F19
            // 
            this.cbS14F19.FormattingEnabled = true;
            this.cbS14F19.Items.AddRange(ack_items());
            this.cbS14F19.Location = new System.Drawing.Point(296, 173);
            this.cbS14F19.Name = "cbS14F19";
            this.cbS14F19.Size = new System.Drawing.Size(66, 20);
            this.cbS14F19.TabIndex = 44;
            this.cbS14F19.Text = "通常";
            // 
            // label29
            // 
            this.label29.AutoSize = true;
            this.label29.Location = new System.Drawing.Point(216, 176);
            this.label29.Name = "label29";
            this.label29.Size = new System.Drawing.Size(83, 12);
            this.label29.TabIndex = 43;
            this.label29.Text = "S14F19 svcack";
            // 
            // cbS14F11
            // 
            this.cbS14F11.FormattingEnabled = true;
            this.cbS14F11.Items.AddRange(ack_items());
            this.cbS14F11.Location = new System.Drawing.Point(294, 142);
            this.cbS14F11.Name = "cbS14F11";
            this.cbS14F11.Size = new System.Drawing.Size(66, 20);
            this.cbS14F11.TabIndex = 42;
            this.cbS14F11.Text = "通常";
            // 
            // label30
            // 
            this.label30.AutoSize = true;
            this.label30.Location = new System.Drawing.Point(214, 145);
            this.label30.Name = "label30";
            this.label30.Size = new System.Drawing.Size(80, 12);
            this.label30.TabIndex = 41;
            this.label30.Text = "S14F11 objack";
            // 
            // cbS14F9
            // 
            this.cbS14F9.FormattingEnabled = true;
            this.cbS14F9.Items.AddRange(ack_items());
            this.cbS14F9.Location = new System.Drawing.Point(294, 112);
            this.cbS14F9.Name = "cbS14F9";
            this.cbS14F9.Size = new System.Drawing.Size(66, 20);
            this.cbS14F9.TabIndex = 40;
            this.cbS14F9.Text = "通常";
            // 
            // label31
            // 
            this.label31.AutoSize = true;
            this.label31.Location = new System.Drawing.Point(214, 115);
            this.label31.Name = "label31";
            this.label31.Size = new System.Drawing.Size(74, 12);
            this.label31.TabIndex = 39;
            this.label31.Text = "S14F9 objack";
            // 
            // cbS10F5
            // 
            this.cbS10F5.FormattingEnabled = true;
            this.cbS10F5.Items.AddRange(ack_items());
            this.cbS10F5.Location = new System.Drawing.Point(294, 81);
            this.cbS10F5.Name = "cbS10F5";
            this.cbS10F5.Size = new System.Drawing.Size(66, 20);
            this.cbS10F5.TabIndex = 38;
            this.cbS10F5.Text = "通常";
            // 
            // label32
            // 
            this.label32.AutoSize = true;
            this.label32.Location = new System.Drawing.Point(214, 84);
            this.label32.Name = "label32";
            this.label32.Size = new System.Drawing.Size(77, 12);
            this.label32.TabIndex = 37;
            this.label32.Text = "S10F5 ackc10";
            // 
            // cbS10F3
            // 
            this.cbS10F3.FormattingEnabled = true;
            this.cbS10F3.Items.AddRange(ack_items());
            this.cbS10F3.Location = new System.Drawing.Point(294, 51);
            this.cbS10F3.Name = "cbS10F3";
            this.cbS10F3.Size = new System.Drawing.Size(66, 20);
            this.cbS10F3.TabIndex = 36;
            this.cbS10F3.Text = "通常";
            // 
            // label33
            // 
            this.label33.AutoSize = true;
            this.label33.Location = new System.Drawing.Point(214, 54);
            this.label33.Name = "label33";
            this.label33.Size = new System.Drawing.Size(77, 12);
            this.label33.TabIndex = 35;
            this.label33.Text = "S10F3 ackc10";
            // 
            // btnDefault
            // 
            this.btnDefault.Location = new System.Drawing.Point(61, 515);
            this.btnDefault.Name = "btnDefault";
            this.btnDefault.Size = new System.Drawing.Size(98, 22);
            this.btnDefault.TabIndex = 63;
            this.btnDefault.Text = "ﾃﾞﾌｫﾙﾄに戻す";
            this.btnDefault.UseVisualStyleBackColor = true;
            this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);
            // 
            // formAckSet
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(382, 544);
            this.Controls.Add(this.btnDefault);
            this.Controls.Add(this.cbS16F27);
            this.Controls.Add(this.label20);
            this.Controls.Add(this.cbS16F17);
            this.Controls.Add(this.label21);
            this.Controls.Add(this.cbS16F15);
            this.Controls.Add(this.label22);
            this.Controls.Add(this.cbS16F11);
            this.Controls.Add(this.label23);
            this.Controls.Add(this.cbS16F5);
            this.Controls.Add(this.label24);
            this.Controls.Add(this.cbS15F13);
            this.Controls.Add(this.label25);
            this.Controls.Add(this.cbS15F5);
            this.Controls.Add(this.label26);
            this.Controls.Add(this.cbS15F3);
            this.Controls.Add(this.label27);
            this.Controls.Add(this.cbS14F21);
            this.Controls.Add(this.label28);
            this.Controls.Add(this.cbS14F19);
            this.Controls.Add(this.label29);
            this.Controls.Add(this.cbS14F11);
            this.Controls.Add(this.label30);
            this.Controls.Add(this.cbS14F9);
            this.Controls.Add(this.label31);
            this.Controls.Add(this.cbS10F5);
            this.Controls.Add(this.label32);
            this.Controls.Add(this.cbS10F3);
            this.Controls.Add(this.label33);
            this.Controls.Add(this.cbS7F23);
            this.Controls.Add(this.label15);
            this.Controls.Add(this.cbS7F3);
            this.Controls.Add(this.label16);
            this.Controls.Add(this.cbS7F1);
            this.Controls.Add(this.label17);
            this.Controls.Add(this.cbS3F35);
            this.Controls.Add(this.label10);
            this.Controls.Add(this.cbS3F27);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.cbS3F25);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.cbS3F23);
            this.Controls.Add(this.label13);
            this.Controls.Add(this.cbS3F17);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.cbS2F49);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.cbS2F45);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.cbS2F43);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.cbS2F41);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cbS2F23);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.cbS1F17);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbS1F15);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSet);
            this.Controls.Add(this.label1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "formAckSet";
            this.Text = "formAckSet";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formAckSet_FormClosing);
            this.Load += new System.EventHandler(this.formAckSet_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnSet;
        private System.Windows.Forms.Button btnQuit;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbS1F15;
        private System.Windows.Forms.ComboBox cbS1F17;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cbS2F41;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox cbS2F23;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ComboBox cbS3F17;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbS2F49;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox cbS2F45;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.ComboBox cbS2F43;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.ComboBox cbS3F35;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.ComboBox cbS3F27;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.ComboBox cbS3F25;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.ComboBox cbS3F23;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.ComboBox cbS7F23;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.ComboBox cbS7F3;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.ComboBox cbS7F1;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.ComboBox cbS16F27;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.ComboBox cbS16F17;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.ComboBox cbS16F15;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.ComboBox cbS16F11;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.ComboBox cbS16F5;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.ComboBox cbS15F13;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.ComboBox cbS15F5;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.ComboBox cbS15F3;
        private System.Windows.Forms.Label label27;
        private System.Windows.Forms.ComboBox cbS14F21;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.ComboBox cbS14F19;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.ComboBox cbS14F11;
        private System.Windows.Forms.Label label30;
        private System.Windows.Forms.ComboBox cbS14F9;
        private System.Windows.Forms.Label label31;
        private System.Windows.Forms.ComboBox cbS10F5;
        private System.Windows.Forms.Label label32;
        private System.Windows.Forms.ComboBox cbS10F3;
        private System.Windows.Forms.Label label33;
        private System.Windows.Forms.Button btnDefault;
    }
}
