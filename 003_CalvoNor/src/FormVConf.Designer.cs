namespace CalvoNor
{
    partial class formVConf
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox edtFile;
        private System.Windows.Forms.Button btnEditor;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox edtConf;
        private System.Windows.Forms.Button btnNew;
        private System.Windows.Forms.Button btnOpen2;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button Browser;
        private System.Windows.Forms.Button btnReopen;
        private System.Windows.Forms.Button btnReopen2;
        private System.Windows.Forms.TextBox Memo;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnGo;
        private System.Windows.Forms.MenuStrip menuMain;
        private System.Windows.Forms.ToolStripMenuItem ﾌｧｲﾙFToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem menuOpen;
        private System.Windows.Forms.ToolStripMenuItem menuReopen;
        private System.Windows.Forms.ToolStripMenuItem menuExit;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.TextBox textBox1;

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
            this.label2 = new System.Windows.Forms.Label();
            this.edtFile = new System.Windows.Forms.TextBox();
            this.btnEditor = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.edtConf = new System.Windows.Forms.TextBox();
            this.btnNew = new System.Windows.Forms.Button();
            this.btnOpen2 = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.Browser = new System.Windows.Forms.Button();
            this.btnReopen = new System.Windows.Forms.Button();
            this.btnReopen2 = new System.Windows.Forms.Button();
            this.Memo = new System.Windows.Forms.TextBox();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnGo = new System.Windows.Forms.Button();
            this.menuMain = new System.Windows.Forms.MenuStrip();
            this.ﾌｧｲﾙFToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.menuReopen = new System.Windows.Forms.ToolStripMenuItem();
            this.menuExit = new System.Windows.Forms.ToolStripMenuItem();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.menuMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(18, 105);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(233, 12);
            this.label2.TabIndex = 12;
            this.label2.Text = "装置管理変数情報定義ﾌｧｲﾙ名（.filまたは.txt）";
            // 
            // edtFile
            // 
            this.edtFile.Location = new System.Drawing.Point(9, 120);
            this.edtFile.Name = "edtFile";
            this.edtFile.Size = new System.Drawing.Size(317, 19);
            this.edtFile.TabIndex = 11;
            // 
            // btnEditor
            // 
            this.btnEditor.Location = new System.Drawing.Point(10, 145);
            this.btnEditor.Name = "btnEditor";
            this.btnEditor.Size = new System.Drawing.Size(86, 23);
            this.btnEditor.TabIndex = 10;
            this.btnEditor.Text = "ｴﾃﾞｨﾀｰで確認";
            this.btnEditor.UseVisualStyleBackColor = true;
            this.btnEditor.Click += new System.EventHandler(this.btnEditor_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(18, 62);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(171, 12);
            this.label1.TabIndex = 9;
            this.label1.Text = "装置起動情報定義ﾌｧｲﾙ名（.cnf）";
            // 
            // edtConf
            // 
            this.edtConf.Location = new System.Drawing.Point(9, 77);
            this.edtConf.Name = "edtConf";
            this.edtConf.Size = new System.Drawing.Size(317, 19);
            this.edtConf.TabIndex = 8;
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(409, 118);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(73, 23);
            this.btnNew.TabIndex = 15;
            this.btnNew.Text = "新規ﾌｧｲﾙ";
            this.btnNew.UseVisualStyleBackColor = true;
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnOpen2
            // 
            this.btnOpen2.Location = new System.Drawing.Point(330, 118);
            this.btnOpen2.Name = "btnOpen2";
            this.btnOpen2.Size = new System.Drawing.Size(73, 23);
            this.btnOpen2.TabIndex = 14;
            this.btnOpen2.Text = "既存ﾌｧｲﾙ";
            this.btnOpen2.UseVisualStyleBackColor = true;
            this.btnOpen2.Click += new System.EventHandler(this.btnOpen2_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(459, 181);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(58, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // Browser
            // 
            this.Browser.Location = new System.Drawing.Point(330, 75);
            this.Browser.Name = "Browser";
            this.Browser.Size = new System.Drawing.Size(58, 23);
            this.Browser.TabIndex = 16;
            this.Browser.Text = "参照";
            this.Browser.UseVisualStyleBackColor = true;
            this.Browser.Click += new System.EventHandler(this.Browser_Click);
            // 
            // btnReopen
            // 
            this.btnReopen.Location = new System.Drawing.Point(410, 75);
            this.btnReopen.Name = "btnReopen";
            this.btnReopen.Size = new System.Drawing.Size(73, 23);
            this.btnReopen.TabIndex = 17;
            this.btnReopen.Text = "開きなおす";
            this.btnReopen.UseVisualStyleBackColor = true;
            this.btnReopen.Click += new System.EventHandler(this.btnReopen_Click);
            // 
            // btnReopen2
            // 
            this.btnReopen2.Location = new System.Drawing.Point(330, 145);
            this.btnReopen2.Name = "btnReopen2";
            this.btnReopen2.Size = new System.Drawing.Size(105, 23);
            this.btnReopen2.TabIndex = 18;
            this.btnReopen2.Text = "最近開いたﾌｧｲﾙ";
            this.btnReopen2.UseVisualStyleBackColor = true;
            this.btnReopen2.Click += new System.EventHandler(this.btnReopen2_Click);
            // 
            // Memo
            // 
            this.Memo.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.Memo.Location = new System.Drawing.Point(3, 205);
            this.Memo.Multiline = true;
            this.Memo.Name = "Memo";
            this.Memo.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.Memo.Size = new System.Drawing.Size(514, 211);
            this.Memo.TabIndex = 19;
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(3, 181);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(67, 23);
            this.btnErase.TabIndex = 20;
            this.btnErase.Text = "ﾛｸﾞ消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnGo
            // 
            this.btnGo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.btnGo.Location = new System.Drawing.Point(146, 160);
            this.btnGo.Name = "btnGo";
            this.btnGo.Size = new System.Drawing.Size(105, 32);
            this.btnGo.TabIndex = 21;
            this.btnGo.Text = "設定操作開始";
            this.btnGo.UseVisualStyleBackColor = false;
            this.btnGo.Click += new System.EventHandler(this.btnGo_Click);
            // 
            // menuMain
            // 
            this.menuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ﾌｧｲﾙFToolStripMenuItem});
            this.menuMain.Location = new System.Drawing.Point(0, 0);
            this.menuMain.Name = "menuMain";
            this.menuMain.Size = new System.Drawing.Size(520, 24);
            this.menuMain.TabIndex = 22;
            this.menuMain.Text = "menuStrip1";
            // 
            // ﾌｧｲﾙFToolStripMenuItem
            // 
            this.ﾌｧｲﾙFToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuOpen,
            this.menuReopen,
            this.menuExit});
            this.ﾌｧｲﾙFToolStripMenuItem.Name = "ﾌｧｲﾙFToolStripMenuItem";
            this.ﾌｧｲﾙFToolStripMenuItem.Size = new System.Drawing.Size(60, 20);
            this.ﾌｧｲﾙFToolStripMenuItem.Text = "ﾌｧｲﾙ(&F)";
            // 
            // menuOpen
            // 
            this.menuOpen.Name = "menuOpen";
            this.menuOpen.Size = new System.Drawing.Size(137, 22);
            this.menuOpen.Text = "開く(&O)";
            // 
            // menuReopen
            // 
            this.menuReopen.Name = "menuReopen";
            this.menuReopen.Size = new System.Drawing.Size(137, 22);
            this.menuReopen.Text = "開きなおす(&R)";
            // 
            // menuExit
            // 
            this.menuExit.Name = "menuExit";
            this.menuExit.Size = new System.Drawing.Size(137, 22);
            this.menuExit.Text = "終了(&X)";
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // textBox1
            // 
            this.textBox1.BackColor = System.Drawing.SystemColors.Control;
            this.textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.textBox1.Location = new System.Drawing.Point(64, 26);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            this.textBox1.Size = new System.Drawing.Size(360, 30);
            this.textBox1.TabIndex = 23;
            this.textBox1.Text = "装置起動情報亭gﾌｧｲﾙ名、装置管理変数情報定義ﾌｧｲﾙ名を指定し、\r\n設定操作開始ﾎﾞﾀﾝをクリックしてください。";
            this.textBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // formVConf
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(520, 418);
            this.Controls.Add(this.textBox1);
            this.Controls.Add(this.btnGo);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.Memo);
            this.Controls.Add(this.btnReopen2);
            this.Controls.Add(this.btnReopen);
            this.Controls.Add(this.Browser);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnOpen2);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.edtFile);
            this.Controls.Add(this.btnEditor);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.edtConf);
            this.Controls.Add(this.menuMain);
            this.MainMenuStrip = this.menuMain;
            this.Name = "formVConf";
            this.Text = "装置管理変数情報定義ファイルの設定・編集の準備";
            this.Load += new System.EventHandler(this.formVConf_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formVConf_FormClosing);
            this.menuMain.ResumeLayout(false);
            this.menuMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion 
    }
}
