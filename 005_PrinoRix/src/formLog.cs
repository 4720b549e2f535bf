/*
 * Shows and records log text that arrives as a custom window message carrying a pointer to an ANSI
 * string. WndProc decodes each message and passes it to display_log when DshLog.dbg is 1. It also
 * appends the message, with a timestamp, to a file that Load opens. The text box shows a copy of
 * the static LogList, which is cut back in blocks so the display stays bounded. The tag field
 * gates the life cycle: at 0 Resize does no layout, Load sets it to 1, and the window can only
 * close while it is 2.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Security.Permissions;

namespace PrinoRix
{
    /// <summary>
    /// ログ表示ウィンドウ
    /// </summary>
    public class formLog : System.Windows.Forms.Form
    {
        /// <summary>
        /// Static and never added to the form's controls, so it only stores the lines behind txtLog
        /// and is shared by every instance.
        /// </summary>
        public static ListBox LogList=new ListBox();                   // ログ格納用
        public formMain fm;
        public int tag;
        static int log_count=0;
        /// <summary>
        /// When LogList passes 3000 lines, the oldest 500 are dropped at once: after the 3001st
        /// line, 2501 remain, and the next trim comes 500 lines later.
        /// </summary>
        private const int MAX_LOG_LINE = 3000;
        private const int LOG_MARGINE = 500;

        /// <summary>
        /// Set in Load; Resize keeps txtLog's margins, and the bottom row's distance from the lower
        /// edge, equal to these.
        /// </summary>
        int org_h;
        int org_w;
        int ofs_T;
        int ofs_L;
        int td_H;
        int bd_H;
        int td_W;
        object syncObject = new object();
        string log_file="Eng5AppCsDemo.log";
        System.IO.StreamWriter strm;

        internal System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbLogOnOff;
        internal System.Windows.Forms.Label labCount;
        internal System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnResetFile;
        private System.ComponentModel.IContainer components = null;
        
        public formLog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// フォームロード時の初期設定
        /// </summary>
        private void formLog_Load(object sender, System.EventArgs e)
        {
            // ウィンドウの位置を左上にする
            this.Left= 0;
            this.Top = 0;
            // 初期サイズを保存
            org_h=this.Height;                // 達標ウィンドウ高さ
            org_w=this.Width;                 // 達標ウィンドウ幅

            // テキストボックスの位置を保存
            ofs_T=txtLog.Location.Y;
            ofs_L=txtLog.Location.X;
            // テキストボックスの初期枠寸法を保存
            td_H=this.Height-txtLog.Height;
            td_W=this.Width-txtLog.Width;

            // ボタンの枠寸法を保存
            bd_H=this.Height-btnErase.Top;

            // テキストボックスをクリア
            txtLog.Clear();

            // 表示Onに設定
            cbLogOnOff.SelectedIndex = 1;

            // ログファイルを開く
            strm=new System.IO.StreamWriter(log_file);

            // 有効にセットする
            tag=1;
        }

        private void formLog_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Every close request, including the user's, is cancelled unless tag is 2. A close
            // that goes through closes the log file and resets tag to 0, so Resize stops moving
            // controls.
            if(tag!=2){
                e.Cancel=true;
                return;
            }

            strm.Close();                            // 念のためにファイルをClose

            tag=0;
        }

        /// <summary>
        /// サイズ変更時の再描画を実行
        /// </summary>
        /// <param name="e"></param>
        private void formLog_Resize(object sender, System.EventArgs e)
        {
            // Resize can fire while InitializeComponent sets ClientSize, before Load has saved the
            // offsets; tag is still 0 then, so layout is skipped. Example: making the window 100
            // taller grows txtLog by 100 and moves the bottom row down by 100.
            if(tag==0) return;

            int h=this.Height-org_h;     // 現状のウィンドウ変化途分を取得
            int w=this.Width -org_w;     // 現状のウィンドウ変化途分を取得

            // テキストボックスを最大化
            txtLog.Height=this.Height-td_H;
            txtLog.Width =this.Width -td_W;

            btnErase.Top      =this.Height-bd_H;
            label6.Top        =this.Height-bd_H+3;
            cbLogOnOff.Top    =this.Height-bd_H;
            labCount.Top      =this.Height-bd_H+3;
        }

        /// <summary>
        /// Windows プロシージャをオーバーライド
        /// </summary>
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
        protected override void WndProc(ref Message m)
        {
            IntPtr handle;
            string str;

            switch(m.Msg){
            case wm_msg.WM_log:                                      // ログメッセージ
                handle=m.WParam;
                // The string is copied here, so the sender's memory only has to stay valid until
                // this point.
                str = Marshal.PtrToStringAnsi(handle);

                // ログを表示します
                if(m.Msg==wm_msg.WM_log){
                    if(DshLog.dbg==1)
                        display_log(str);
                }

                string time="";
                // A bare line break gets no timestamp, so in the file it only ends the previous
                // line.
                if(str!="\n" && str!="\r\n"){
                    DateTime dt = DateTime.Now;
                    time= dt.ToString("yyyy/MM/dd HH:mm:ss.fff")+" ";
                }

                // 受信ログをファイルに書き込む
                strm.Write(time+str);
                // Flushing every message keeps the file current even if the window is never closed
                // normally.
                strm.Flush();

                // Updated for every message, but the count only rises when display_log shows a
                // line.
                labCount.Text=log_count.ToString();

                break;
            }

            base.WndProc(ref m);
        }

        /// <summary>
        /// ログを画面に表示
        /// </summary>
        private void display_log(string str)
        {
            // Newlines inside the message are dropped and exactly one Environment.NewLine is
            // appended, so each received message becomes one display line and one LogList entry.
            // txtLog wraps its lines: Mono measures an unwrapped line prefix by prefix, so one line of
            // 10,000 characters took ~40 s.
            string s=str.Replace("\n","")+Environment.NewLine;

            // Index 1 is the " On" item; with Off the line is neither shown, counted nor kept in
            // LogList.
            if(cbLogOnOff.SelectedIndex==1){
                // ログ数を制限
                txtLog.AppendText(s);
                log_count++;

                LogList.Items.Add(s);
                if(LogList.Items.Count>MAX_LOG_LINE){
                    int i;
                    for(i=0;i<LOG_MARGINE;i++){
                        LogList.Items.RemoveAt(0);
                    }

                    // 行が増えてきた場合は一気にクリアする
                    txtLog.Clear();
                    // Hidden while it is refilled, so the box is not redrawn after each of the
                    // thousands of appends.
                    txtLog.Visible = false;

                    for(i=0;i<LogList.Items.Count;i++){
                        txtLog.AppendText(LogList.Items[i].ToString());
                    }

                    txtLog.Visible = true;
                }
            }
        }

        /// <summary>
        /// ログ消去
        /// </summary>
        private void btnErase_Click(object sender, System.EventArgs e)
        {
            // log_count is left as it is, so the counter keeps its total after the display is
            // cleared.
            txtLog.Clear();                                         // 画面から消去
            GC.Collect();                                           // ガーベージコレクタ起動
            LogList.Items.Clear();                                  // ﾘｽﾄﾎﾞｯｸｽから削除
        }

        /// <summary>
        /// ログファイルのリセット
        /// </summary>
        private void btnResetFile_Click(object sender, System.EventArgs e)
        {
            // 念のためにリセットの旨を表示します。
            if(dlg_id.DlgConfirm("ﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認","リセットしてもよろしいですか ?")){
                // Closed first so the file can be deleted; an empty file is then created under the
                // same name.
                strm.Close();
                System.IO.File.Delete(log_file);
                strm=new System.IO.StreamWriter(log_file);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The combo box items are ordered Off then On, which is why index 1 means display on
        /// throughout the class.
        /// </summary>
        private void InitializeComponent()
        {
            this.txtLog = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cbLogOnOff = new System.Windows.Forms.ComboBox();
            this.labCount = new System.Windows.Forms.Label();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnResetFile = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // txtLog
            // 
            this.txtLog.AcceptsReturn = true;
            this.txtLog.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtLog.Location = new System.Drawing.Point(0, -1);
            this.txtLog.MaxLength = 65000;
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtLog.Size = new System.Drawing.Size(384, 638);
            this.txtLog.TabIndex = 102;
            this.txtLog.Text = "textBox1";
            this.txtLog.WordWrap = true;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(48, 649);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(63, 12);
            this.label6.TabIndex = 101;
            this.label6.Text = "Log On/Off";
            // 
            // cbLogOnOff
            // 
            this.cbLogOnOff.FormattingEnabled = true;
            this.cbLogOnOff.Items.AddRange(new object[] {
            " Off",
            " On"});
            this.cbLogOnOff.Location = new System.Drawing.Point(114, 646);
            this.cbLogOnOff.Name = "cbLogOnOff";
            this.cbLogOnOff.Size = new System.Drawing.Size(60, 20);
            this.cbLogOnOff.TabIndex = 100;
            // 
            // labCount
            // 
            this.labCount.Location = new System.Drawing.Point(180, 647);
            this.labCount.Name = "labCount";
            this.labCount.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.labCount.Size = new System.Drawing.Size(70, 16);
            this.labCount.TabIndex = 99;
            this.labCount.Text = "0";
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(3, 643);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(40, 24);
            this.btnErase.TabIndex = 98;
            this.btnErase.Text = "消去";
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnResetFile
            // 
            this.btnResetFile.Location = new System.Drawing.Point(259, 645);
            this.btnResetFile.Name = "btnResetFile";
            this.btnResetFile.Size = new System.Drawing.Size(75, 23);
            this.btnResetFile.TabIndex = 104;
            this.btnResetFile.Text = "ﾌｧｲﾙ・ﾘｾｯﾄ";
            this.btnResetFile.UseVisualStyleBackColor = true;
            this.btnResetFile.Click += new System.EventHandler(this.btnResetFile_Click);
            // 
            // formLog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 672);
            this.Controls.Add(this.btnResetFile);
            this.Controls.Add(this.txtLog);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.cbLogOnOff);
            this.Controls.Add(this.labCount);
            this.Controls.Add(this.btnErase);
            this.Name = "formLog";
            this.Text = "formLog";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formLog_FormClosing);
            this.Load += new System.EventHandler(this.formLog_Load);
            this.Resize += new System.EventHandler(this.formLog_Resize);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
