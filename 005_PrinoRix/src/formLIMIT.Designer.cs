namespace PrinoRix
{
    partial class formLIMIT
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
            this.btnEnable = new System.Windows.Forms.Button();
            this.label9 = new System.Windows.Forms.Label();
            this.lstId = new System.Windows.Forms.ListBox();
            this.btnS2F45 = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.label10 = new System.Windows.Forms.Label();
            this.btnReset = new System.Windows.Forms.Button();
            this.cbCount = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.btnS2F47 = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.btnDisable = new System.Windows.Forms.Button();
            this.gbS2Fx = new System.Windows.Forms.GroupBox();
            this.grpSet = new System.Windows.Forms.GroupBox();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnDeVLimit = new System.Windows.Forms.Button();
            this.btnGetVLimt = new System.Windows.Forms.Button();
            this.btnSetVLimit = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbS2Fx.SuspendLayout();
            this.grpSet.SuspendLayout();
            this.SuspendLayout();
            //
            //btnEnable
            //
            this.btnEnable.Location = new System.Drawing.Point(11, 207);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(119, 23);
            this.btnEnable.TabIndex = 117;
            this.btnEnable.Text = "Enable LimitEvent";
            //
            //label9
            //
            this.label9.Location = new System.Drawing.Point(19, 139);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(68, 16);
            this.label9.TabIndex = 97;
            this.label9.Text = "一覧要求";
            //
            //lstId
            //
            this.lstId.FormattingEnabled = true;
            this.lstId.ItemHeight = 12;
            this.lstId.Location = new System.Drawing.Point(132, 38);
            this.lstId.Name = "lstId";
            this.lstId.Size = new System.Drawing.Size(120, 184);
            this.lstId.TabIndex = 96;
            //
            //btnS2F45
            //
            this.btnS2F45.Location = new System.Drawing.Point(8, 100);
            this.btnS2F45.Name = "btnS2F45";
            this.btnS2F45.Size = new System.Drawing.Size(104, 23);
            this.btnS2F45.TabIndex = 93;
            this.btnS2F45.Text = "S2F45送信";
            //
            //btnAdd
            //
            this.btnAdd.Location = new System.Drawing.Point(8, 48);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(104, 23);
            this.btnAdd.TabIndex = 85;
            this.btnAdd.Text = "VIDﾘｽﾄ 追加";
            //
            //label10
            //
            this.label10.Location = new System.Drawing.Point(21, 85);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(59, 18);
            this.label10.TabIndex = 83;
            this.label10.Text = "Limit定義";
            //
            //btnReset
            //
            this.btnReset.Location = new System.Drawing.Point(8, 19);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(104, 23);
            this.btnReset.TabIndex = 80;
            this.btnReset.Text = "VIDﾘｽﾄ ﾘｾｯﾄ";
            //
            //cbCount
            //
            this.cbCount.Items.AddRange(new object[] {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"});
            this.cbCount.Location = new System.Drawing.Point(84, 15);
            this.cbCount.Name = "cbCount";
            this.cbCount.Size = new System.Drawing.Size(51, 20);
            this.cbCount.TabIndex = 107;
            this.cbCount.Text = "comboBox1";
            //
            //label5
            //
            this.label5.Location = new System.Drawing.Point(177, 38);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(56, 16);
            this.label5.TabIndex = 97;
            this.label5.Text = "Upperdb";
            //
            //label4
            //
            this.label4.Location = new System.Drawing.Point(89, 38);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(56, 16);
            this.label4.TabIndex = 96;
            this.label4.Text = "Lowerdb";
            //
            //label3
            //
            this.label3.Location = new System.Drawing.Point(25, 38);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(56, 16);
            this.label3.TabIndex = 95;
            this.label3.Text = "LimitID";
            //
            //label8
            //
            this.label8.Location = new System.Drawing.Point(177, 21);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(59, 14);
            this.label8.TabIndex = 99;
            this.label8.Text = "IDﾘｽﾄ";
            //
            //btnS2F47
            //
            this.btnS2F47.Location = new System.Drawing.Point(8, 158);
            this.btnS2F47.Name = "btnS2F47";
            this.btnS2F47.Size = new System.Drawing.Size(104, 23);
            this.btnS2F47.TabIndex = 98;
            this.btnS2F47.Text = "S2F47送信";
            //
            //label2
            //
            this.label2.Location = new System.Drawing.Point(27, 18);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 23);
            this.label2.TabIndex = 94;
            this.label2.Text = "設定ID数";
            //
            //btnDisable
            //
            this.btnDisable.Location = new System.Drawing.Point(136, 207);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(119, 23);
            this.btnDisable.TabIndex = 118;
            this.btnDisable.Text = "Disable LimitEvent";
            //
            //gbS2Fx
            //
            this.gbS2Fx.Controls.Add(this.label8);
            this.gbS2Fx.Controls.Add(this.btnS2F47);
            this.gbS2Fx.Controls.Add(this.label9);
            this.gbS2Fx.Controls.Add(this.lstId);
            this.gbS2Fx.Controls.Add(this.btnS2F45);
            this.gbS2Fx.Controls.Add(this.btnAdd);
            this.gbS2Fx.Controls.Add(this.label10);
            this.gbS2Fx.Controls.Add(this.btnReset);
            this.gbS2Fx.Location = new System.Drawing.Point(3, 249);
            this.gbS2Fx.Name = "gbS2Fx";
            this.gbS2Fx.Size = new System.Drawing.Size(263, 236);
            this.gbS2Fx.TabIndex = 116;
            this.gbS2Fx.TabStop = false;
            this.gbS2Fx.Text = "Limit情報ｱｸｾｽVIDﾘｽﾄ";
            //
            //grpSet
            //
            this.grpSet.Controls.Add(this.cbCount);
            this.grpSet.Controls.Add(this.label5);
            this.grpSet.Controls.Add(this.label4);
            this.grpSet.Controls.Add(this.label3);
            this.grpSet.Controls.Add(this.label2);
            this.grpSet.Location = new System.Drawing.Point(3, 29);
            this.grpSet.Name = "grpSet";
            this.grpSet.Size = new System.Drawing.Size(263, 134);
            this.grpSet.TabIndex = 115;
            this.grpSet.TabStop = false;
            this.grpSet.Text = "設定";
            //
            //btnQuit
            //
            this.btnQuit.Location = new System.Drawing.Point(182, 491);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(64, 23);
            this.btnQuit.TabIndex = 114;
            this.btnQuit.Text = "閉じる";
            //
            //btnDeVLimit
            //
            this.btnDeVLimit.Location = new System.Drawing.Point(178, 169);
            this.btnDeVLimit.Name = "btnDeVLimit";
            this.btnDeVLimit.Size = new System.Drawing.Size(90, 23);
            this.btnDeVLimit.TabIndex = 113;
            this.btnDeVLimit.Text = "ﾘﾐｯﾄ情報削除";
            //
            //btnGetVLimt
            //
            this.btnGetVLimt.Location = new System.Drawing.Point(89, 169);
            this.btnGetVLimt.Name = "btnGetVLimt";
            this.btnGetVLimt.Size = new System.Drawing.Size(86, 23);
            this.btnGetVLimt.TabIndex = 112;
            this.btnGetVLimt.Text = "ﾘﾐｯﾄ情報取得";
            //
            //btnSetVLimit
            //
            this.btnSetVLimit.Location = new System.Drawing.Point(-2, 169);
            this.btnSetVLimit.Name = "btnSetVLimit";
            this.btnSetVLimit.Size = new System.Drawing.Size(87, 23);
            this.btnSetVLimit.TabIndex = 111;
            this.btnSetVLimit.Text = "ﾘﾐｯﾄ情報設定";
            //
            //cbId
            //
            this.cbId.Location = new System.Drawing.Point(57, 3);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 110;
            this.cbId.Text = "comboBox1";
            //
            //label1
            //
            this.label1.Location = new System.Drawing.Point(1, 3);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 109;
            this.label1.Text = "VID選択";
            //
            //formLIMIT
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 12.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(270, 516);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.btnDisable);
            this.Controls.Add(this.gbS2Fx);
            this.Controls.Add(this.grpSet);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnDeVLimit);
            this.Controls.Add(this.btnGetVLimt);
            this.Controls.Add(this.btnSetVLimit);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formLIMIT";
            this.Text = "formLimit";
            this.gbS2Fx.ResumeLayout(false);
            this.grpSet.ResumeLayout(false);
            this.Load += new System.EventHandler(this.formLIMIT_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formLIMIT_FormClosing);
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            this.btnSetVLimit.Click += new System.EventHandler(this.btnSetVLimit_Click);
            this.btnGetVLimt.Click += new System.EventHandler(this.btnGetVLimt_Click);
            this.btnDeVLimit.Click += new System.EventHandler(this.btnDeVLimit_Click);
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.btnS2F45.Click += new System.EventHandler(this.btnS2F45_Click);
            this.btnS2F47.Click += new System.EventHandler(this.btnS2F47_Click);
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            this.ResumeLayout(false);
        }

        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Label label9;
        private System.Windows.Forms.ListBox lstId;
        internal System.Windows.Forms.Button btnS2F45;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Label label10;
        internal System.Windows.Forms.Button btnReset;
        internal System.Windows.Forms.ComboBox cbCount;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Button btnS2F47;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnDisable;
        private System.Windows.Forms.GroupBox gbS2Fx;
        private System.Windows.Forms.GroupBox grpSet;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnDeVLimit;
        internal System.Windows.Forms.Button btnGetVLimt;
        internal System.Windows.Forms.Button btnSetVLimit;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
    }
}
