/*
 * Hosts one data grid window whose content is chosen by x_dgv, a view index from 0 to 6. That
 * index selects which class_dgv_* helper fills and refreshes the grid, which timer settings file
 * is read and written, and which name the HTML export uses. The caller must call set_XDGV and set
 * f_caller before the form loads, because Load reads the timer file and builds the helper.
 * Refreshing happens from the View menu or from a timer whose interval can arrive later as window
 * message 3018. On close the form sends message 3009 to f_caller unless close_flag is set, and
 * then saves the timer state.
 */
namespace PrinoRix {
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// formDgv の概要の説明です。
    /// </summary>
    public class formDgv : System.Windows.Forms.Form {
        public static System.Drawing.Color CLM_HEADER_BACK_COLOR = Color.FromArgb(0, 255, 0);
        public static System.Drawing.Color CLM_HEADER_FORE_COLOR = Color.FromArgb(0, 0, 0);
        public static System.Drawing.Color CLM0_BACK_COLOR = Color.FromArgb(235, 235, 235);

        /// <summary>
        /// Taken from formMain.fm in Load; it supplies the icon and BASE_DIR, so it is null until
        /// Load runs.
        /// </summary>
        formMain fm;
        /// <summary>
        /// View selectors stored in x_dgv; each value also indexes TIMER_FILE_TAB and html_name, so
        /// both arrays must keep seven entries in this order.
        /// </summary>
        public const int XDGV_EC = 0;
        public const int XDGV_SV = 1;
        public const int XDGV_DV = 2;
        public const int XDGV_V = 3;
        public const int XDGV_CE = 4;
        public const int XDGV_RP = 5;
        public const int XDGV_AL = 6;

        /// <summary>
        /// Refresh period in seconds; where it changes, the code sets timer1.Interval to this value
        /// times 1000, so 3 gives 3000 ms.
        /// </summary>
        int time_interval = 3;

        private static string[] TIMER_FILE_TAB = {
            "timer_ec.txt", "timer_sv.txt", "timer_dv.txt",
            "timer_v.txt", "timer_ce.txt", "timer_rp.txt", "timer_al.txt" };
        private System.Windows.Forms.DataGridView dgv;
        private System.Windows.Forms.MenuStrip menuMain;
        private System.Windows.Forms.ToolStripMenuItem menuFile;
        private System.Windows.Forms.ToolStripMenuItem menuExit;
        private System.Windows.Forms.ToolStripMenuItem menuView;
        private System.Windows.Forms.ToolStripMenuItem mrenuRefresh;
        private System.Windows.Forms.ToolStripMenuItem menuTimerOn;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.ToolStripMenuItem menuTimerOff;
        private System.Windows.Forms.ToolStripMenuItem menuTimerInterval;

        /// <summary>
        /// Window that opened this form; it is passed to each helper and receives message 3009 on
        /// close, so it must be set whenever close_flag is 0.
        /// </summary>
        public System.Windows.Forms.Form f_caller = null;
        public int close_flag = 0;
        public int x_dgv = 0;

        /// <summary>
        /// Only the helper that matches x_dgv is created; the other fields stay null.
        /// </summary>
        class_dgv_v class_dgv_ec = null;
        class_dgv_v class_dgv_sv = null;
        class_dgv_v class_dgv_dv = null;
        class_dgv_v class_dgv_v = null;
        class_dgv_CE class_dgv_ce = null;
        class_dgv_Report class_dgv_rp = null;
        class_dgv_Alarm class_dgv_al = null;

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ToolStripMenuItem menuHtml;
        public formDgv() {
            //
            // Windows フォーム デザイナのサポートに必要です。
            //
            InitializeComponent();
        }

        //formMain 初期化(スレッドなし)した後で呼び出す。
        public void set_XDGV(int x) {
            x_dgv = x;
        }

        public DataGridView get_dgv() {
            return dgv;
        }

        private void formDgv_Load(object sender, System.EventArgs e) {
            fm = formMain.fm;

            this.Top = 20;
            this.Left = 40;
            this.Icon = fm.Icon;
            // Starts with the timer off, so the timer is switched on only if the file says ON;
            // with no file the view stays off with a 3-second interval.
            set_timer_menu_onoff(false);
            restore_refresh_timer();
            create_dgv_class();
            timer1.Interval = time_interval * 1000;
            // The timer is turned off during setup and then re-enabled from the menu state, where
            // a disabled On item means periodic refresh was chosen.
            timer1.Enabled = false;
            if(!menuTimerOn.Enabled) timer1.Enabled = true;
        }

        private void formDgv_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e) {

            if(close_flag == 0) {
                WinAPI.SendMessage(f_caller.Handle,
                    3009, 0, 0);
            }
            // Settings are written on every close, however the form was closed.
            save_refresh_timer();
        }

        private void menuExit_Click(object sender, System.EventArgs e) {
            Close();
        }

        private void mrenuRefresh_Click(object sender, System.EventArgs e) {
            refresh_dgv();
        }

        void create_dgv_class() {

            // Builds the helper for the current view and fills the grid once; refresh_dgv later
            // calls the same helper, so this must run first.
            switch(x_dgv) {
            case XDGV_EC:
                class_dgv_ec = new class_dgv_v(f_caller, this, dgv, x_dgv);
                class_dgv_ec.show_data();
                break;
            case XDGV_SV:
                class_dgv_sv = new class_dgv_v(f_caller, this, dgv, x_dgv);
                class_dgv_sv.show_data();
                break;
            case XDGV_DV:
                class_dgv_dv = new class_dgv_v(f_caller, this, dgv, x_dgv);
                class_dgv_dv.show_data();
                break;
            case XDGV_V:
                this.class_dgv_v = new class_dgv_v(f_caller, this, dgv, x_dgv);
                this.class_dgv_v.show_data();
                break;
            case XDGV_CE:
                class_dgv_ce = new class_dgv_CE(f_caller, this, dgv, x_dgv);
                class_dgv_ce.show_data();
                break;
            case XDGV_RP:
                class_dgv_rp = new class_dgv_Report(f_caller, this, dgv, x_dgv);
                class_dgv_rp.show_data();
                break;
            case XDGV_AL:
                class_dgv_al = new class_dgv_Alarm(f_caller, this, dgv, x_dgv);
                class_dgv_al.show_data();
                break;
            }
        }

        void refresh_dgv() {

            switch(x_dgv) {
            case XDGV_EC:
                class_dgv_ec.refresh_dgv();
                break;
            case XDGV_SV:
                class_dgv_sv.refresh_dgv();
                break;
            case XDGV_DV:
                class_dgv_dv.refresh_dgv();
                break;
            case XDGV_V:
                this.class_dgv_v.refresh_dgv();
                break;
            case XDGV_CE:
                class_dgv_ce.refresh_dgv();
                break;
            case XDGV_RP:
                class_dgv_rp.refresh_dgv();
                break;
            case XDGV_AL:
                class_dgv_al.refresh_dgv();
                break;
            }
        }

        /// <summary>
        /// Nothing is read back after ShowDialog; a new interval reaches this form only as message
        /// 3018 in WndProc.
        /// </summary>
        private void menuTimerInterval_Click(object sender, System.EventArgs e) {
            formTimerValue form = new formTimerValue();
            form.cur_time_value = time_interval;
            form.f_h = this.Handle;
            form.ShowDialog();
        }

        [System.Security.Permissions.PermissionSet(
            System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
    protected override void WndProc(ref Message m) {

        switch(m.Msg) {
            // WParam carries the new interval in seconds, so 5 gives 5000 ms; the timer's on or
            // off state is left unchanged.
            case 3018:
                time_interval = (int) m.WParam;
                timer1.Interval = time_interval * 1000;
                break;
        }
        base.WndProc(ref m);
    }

        private void timer1_Tick(object sender, System.EventArgs e) {
            refresh_dgv();
        }

        private void menuTimerOn_Click(object sender, System.EventArgs e) {
            set_timer_menu_onoff(true);
        }

        private void menuTimerOff_Click(object sender, System.EventArgs e) {
            set_timer_menu_onoff(false);
        }

        void restore_refresh_timer() {
            string path = fm.BASE_DIR + @"\" + TIMER_FILE_TAB[x_dgv];
            string buff;


            if(System.IO.File.Exists(path)) {
                System.IO.StreamReader fp = new System.IO.StreamReader(path);

                if((buff = fp.ReadLine()) != null) {

                    if(buff == "ON") {
                        set_timer_menu_onoff(true);
                    }
                    else {
                        set_timer_menu_onoff(false);
                    }

                    if((buff = fp.ReadLine()) != null) {
                        int n = Convert.ToInt32(buff);

                        // Intervals outside 1 to 10 seconds fall back to 3, so 0 and 15 both
                        // become 3.
                        if(n < 1 || n > 10) n = 3;
                        time_interval = n;
                        timer1.Interval = n * 1000;
                    }
                }
                fp.Close();
            }
        }

        void save_refresh_timer() {
            string path = fm.BASE_DIR + @"\" + TIMER_FILE_TAB[x_dgv];
            // Overwrites the file with two lines, in the order restore_refresh_timer reads them:
            // ON or OFF, then the interval.
            System.IO.StreamWriter fp = new System.IO.StreamWriter(path);
            string s = "ON";

            // The state is taken from the menu, not from the timer: an enabled On item means
            // periodic refresh is off.
            if(menuTimerOn.Enabled) s = "OFF";
            fp.WriteLine(s);
            fp.WriteLine(time_interval.ToString());
            fp.Close();
        }

        void set_timer_menu_onoff(bool f) {
            // The two items are kept opposite so that only the action which changes the state is
            // offered; Load and save_refresh_timer later read this menu state back.
            menuTimerOn.Enabled  = !f;
            menuTimerOff.Enabled = f;
            timer1.Enabled        = f;
        }

        private string[] html_name = {
            "EC", "SV", "DVVAL", "V", "CE", "Report", "Alarm" };

        private void menuHtml_Click(object sender, System.EventArgs e) {
            DateTime dt;
            String hdr;
            String html_path;

            dt = DateTime.Now;
            hdr = dt.ToString("yyyy/MM/dd-HH:mm:ss");

            // For example, view 2 proposes DVVAL_info.html and a header made of DVVAL plus the
            // timestamp.
            html_path = html_name[x_dgv] + "_info.html";
            hdr = html_name[x_dgv] + " - 情報一覧表　　　　" + hdr;

            html_path = DshDgvLib.DshDgvHtml.InputHtmFileName(html_path);
            // An empty name ends the command without writing or showing a file.
            if(html_path == "") return;

            DshDgvLib.DshDgvHtml.MakeHtmlFile(dgv, html_path, hdr);
            DshDgvLib.DshDgvHtml.ShowHtml(html_path);
        }

        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        protected override void Dispose(bool disposing) {
            if(disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDgv));
            this.dgv = new System.Windows.Forms.DataGridView();
            this.menuMain = new System.Windows.Forms.MenuStrip();
            this.menuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.menuExit = new System.Windows.Forms.ToolStripMenuItem();
            this.menuView = new System.Windows.Forms.ToolStripMenuItem();
            this.mrenuRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerOn = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerOff = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerInterval = new System.Windows.Forms.ToolStripMenuItem();
            this.menuHtml = new System.Windows.Forms.ToolStripMenuItem();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).BeginInit();
            this.menuMain.SuspendLayout();
            this.SuspendLayout();
            //
            // dgv
            //
            this.dgv.AllowUserToResizeRows = false;
            this.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgv.Location = new System.Drawing.Point(12, 27);
            this.dgv.Name = "dgv";
            this.dgv.RowTemplate.Height = 21;
            this.dgv.Size = new System.Drawing.Size(152, 90);
            this.dgv.TabIndex = 1;
            //
            // menuMain
            //
            this.menuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.menuFile,
                this.menuView,
                this.menuHtml});
            this.menuMain.Location = new System.Drawing.Point(0, 0);
            this.menuMain.Name = "menuMain";
            this.menuMain.Size = new System.Drawing.Size(292, 24);
            this.menuMain.TabIndex = 2;
            this.menuMain.Text = "menuStrip1";
            //
            // menuFile
            //
            this.menuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.menuExit});
            this.menuFile.Name = "menuFile";
            this.menuFile.Size = new System.Drawing.Size(57, 20);
            this.menuFile.Text = "ﾌｧｲﾙ(&F)";
            //
            // menuExit
            //
            this.menuExit.Name = "menuExit";
            this.menuExit.Size = new System.Drawing.Size(113, 22);
            this.menuExit.Text = "終了(&X)";
            this.menuExit.Click += new System.EventHandler(this.menuExit_Click);
            //
            // menuView
            //
            this.menuView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.mrenuRefresh,
                this.menuTimerOn,
                this.menuTimerOff,
                this.menuTimerInterval});
            this.menuView.Name = "menuView";
            this.menuView.Size = new System.Drawing.Size(58, 20);
            this.menuView.Text = "表示(&V)";
            //
            // mrenuRefresh
            //
            this.mrenuRefresh.Name = "mrenuRefresh";
            this.mrenuRefresh.Size = new System.Drawing.Size(161, 22);
            this.mrenuRefresh.Text = "表示更新(&R)";
            this.mrenuRefresh.Click += new System.EventHandler(this.mrenuRefresh_Click);
            //
            // menuTimerOn
            //
            this.menuTimerOn.Name = "menuTimerOn";
            this.menuTimerOn.Size = new System.Drawing.Size(161, 22);
            this.menuTimerOn.Text = "周期更新On(&N)";
            this.menuTimerOn.Click += new System.EventHandler(this.menuTimerOn_Click);
            //
            // menuTimerOff
            //
            this.menuTimerOff.Name = "menuTimerOff";
            this.menuTimerOff.Size = new System.Drawing.Size(161, 22);
            this.menuTimerOff.Text = "周期更新Off(&F)";
            this.menuTimerOff.Click += new System.EventHandler(this.menuTimerOff_Click);
            //
            // menuTimerInterval
            //
            this.menuTimerInterval.Name = "menuTimerInterval";
            this.menuTimerInterval.Size = new System.Drawing.Size(161, 22);
            this.menuTimerInterval.Text = "周期時間設定(P)";
            this.menuTimerInterval.Click += new System.EventHandler(this.menuTimerInterval_Click);
            //
            // menuHtml
            //
            this.menuHtml.Name = "menuHtml";
            this.menuHtml.Size = new System.Drawing.Size(92, 20);
            this.menuHtml.Text = "HTML表示(&H)";
            this.menuHtml.Click += new System.EventHandler(this.menuHtml_Click);
            //
            // timer1
            //
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            //
            // formDgv
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 266);
            this.Controls.Add(this.dgv);
            this.Controls.Add(this.menuMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.menuMain;
            this.Name = "formDgv";
            this.Text = "formDgv";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDgv_FormClosing);
            this.Load += new System.EventHandler(this.formDgv_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).EndInit();
            this.menuMain.ResumeLayout(false);
            this.menuMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
