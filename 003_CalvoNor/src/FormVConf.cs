/*
 * Lets the user pick an equipment startup (.cnf) file and a variable definition file, then loads
 * the variables and opens the next screen. Both choices come from the text boxes, file dialogs or
 * history lists kept under fm.base_dir. formList and formVMenu talk back through custom window
 * messages caught in WndProc. For a .txt source, btnGo_Click starts the external compiler and
 * timer1_Tick polls for its flag file. Only then is the compiled .fil loaded and message 5001
 * sent. Paths and settings flow through the shared formMain instance fm, which must be assigned
 * before the form loads.
 */
using System;
using System.Windows.Forms;
using System.Security.Policy;
using System.Security.Permissions;

using System.IO;     // FileExits()

using System.Runtime.InteropServices;  // DllImportAttribute

using System.Diagnostics;
using CYVADOR;

namespace CalvoNor
{
    public partial class formVConf : Form
    {
        /// <summary>
        /// Used both as the size of hist_list and as the entry limit passed to every history read
        /// and update.
        /// </summary>
        const int MAX_HIST = 16;
        /// <summary>
        /// Owner form set by the caller; Load, WndProc and most handlers read fm with no null
        /// check.
        /// </summary>
        public formMain fm;

        /// <summary>
        /// One buffer is shared by both history files, so each use reads its file again before
        /// showing or indexing it.
        /// </summary>
        private string[] hist_list = new string[MAX_HIST];
        private string HIST_VAR_CONF;
        private string HIST_EQ_CONF;

        /// <summary>
        /// Set by message 3000 from the list dialog; a negative value leaves the text box
        /// unchanged.
        /// </summary>
        private int file_index = 0;
        /// <summary>
        /// Counts one-second ticks while waiting for the compiler flag file.
        /// </summary>
        private int timer_count = 0;

        // フォーム初期化、描画、他
        public formVConf()
        {
            InitializeComponent();
        }

        private void formVConf_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            this.Top = 0;
            this.Left = 0;

            // 装置変数定義ﾌｧｲﾙ名
            edtFile.Text = "";

            setup_hint();

            HIST_VAR_CONF = fm.base_dir + "\\eq_var.his";
            HIST_EQ_CONF = fm.base_dir + "\\eq_conf.his";

            // Fills hist_list from the startup-file history; entry 0 is used as the default path.
            int no = class_list.read_ListBoxFile(MAX_HIST, HIST_EQ_CONF, hist_list);
            if (no > 0)
            {
                edtConf.Text = hist_list[0];
                fm.eq_conf_file = hist_list[0];
            }

            // Overwrites hist_list with the variable-file history.
            no = class_list.read_ListBoxFile(MAX_HIST, HIST_VAR_CONF, hist_list);
            if (no > 0)
            {
                edtFile.Text = hist_list[0];
                fm.eq_info_file = hist_list[0];
            }

            // Puts the engine into mode 1 before any variables are created or loaded.
            CYVADOR.EngAPI.edit_mode = 1;
        }
        private void formVConf_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Shows the main form again however this form is closed.
            fm.set_visible(true);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void Browser_Click(object sender, EventArgs e)
        {
            string str;
            // An empty string means the dialog gave no file, so the text box is left as it was.
            str = class_dialog.open_dlg("", fm.base_dir, "装置起動ファイル名(*.cnf)", "装置起動ﾌｧｲﾙ(*.cnf)|*.cnf|All files(*.*)|*.*");
            if (str != "")
            {
                edtConf.Text = str;
            }
        }

        private void btnReopen_Click(object sender, EventArgs e)
        {
            // With no startup-file history, this falls back to the file dialog instead of showing
            // an empty list.
            int no = class_list.read_ListBoxFile(MAX_HIST, HIST_EQ_CONF, hist_list);
            if (no == 0)
            {
                Browser_Click(sender, e);
                return;
            }

            formList fl = new formList();
            // The list form gets this handle so its selection can come back as message 3000 before
            // ShowDialog returns.
            fl.h_caller = this.Handle;
            fl.set_list(no, hist_list);
            fl.ShowDialog();

            if (file_index >= 0)
            {
                edtConf.Text = hist_list[file_index];
            }
        }

        // プロセスからの呼び出しメッセージ処理
        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 3000:      // 一覧画面からの選択番号
                    // The WParam carries the index into hist_list.
                    file_index = m.WParam.ToInt32();
                    break;
                case 5000:      // ログ表示
                    // (USER が書き込んだ)AAZZ ﾌｧｲﾙを開く
                    StreamReader sr = new StreamReader("AAZZ");
                    string buf = sr.ReadLine();
                    sr.Close();

                    out_log(buf);   // 変数定義処理のログ表示
                    break;
                case 5002:      // 画面の再表示
                    this.Visible = true;
                    break;
                case 5001:      // 次の画面へ
                    // Commits both paths to fm before the next form is opened.
                    fm.eq_conf_file = edtConf.Text;
                    fm.eq_info_file = edtFile.Text;
                    formVMenu f = new formVMenu();
                    f.conf_file = fm.eq_conf_file;
                    f.fm = fm;
                    // Hides this form while the modal formVMenu runs; message 5002 makes it
                    // visible again.
                    this.Visible = false;
                    f.h_conf = this.Handle;
                    f.f_conf = this;
                    f.ShowDialog();
                    break;
            }
            // Every message, custom or not, still reaches the base handler.
            base.WndProc(ref m);
        }

        public string get_memo()
        {
            return Memo.Text;
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            edtFile.Text = "";
            // 指定された装置起動ﾌｧｲﾙがまだ無ければ、既定の内容(装置)で作成する
            string conf = edtConf.Text.Trim();
            // Creates a default startup file only when a path is given and nothing exists there,
            // so an existing file is never overwritten.
            if (conf != "" && !File.Exists(conf))
            {
                class_default_file.make_default_conf_file(1, conf);
            }
        }

        private void btnOpen2_Click(object sender, EventArgs e)
        {
            string str;
            str = class_dialog.open_dlg("", fm.base_dir, "装置GEM情報定義ファイル名(*.fil)を開く", "装置GEM情報定義ｿｰｽﾌｧｲﾙ(*.txt)|*.txt|装置GEM情報定義ｵﾌﾞｼﾞｪｸﾄﾌｧｲﾙ(*.fil)|*.fil|All files(*.*)|*.*");

            if (str != "")
            {
                edtFile.Text = str;
            }
        }

        private void btnReopen2_Click(object sender, EventArgs e)
        {
            // Reloads the variable-file history, since hist_list may still hold startup-file
            // entries.
            int no = class_list.read_ListBoxFile(MAX_HIST, HIST_VAR_CONF, hist_list);
            if (no == 0)
            {
                btnOpen2_Click(sender, e);
                return;
            }

            formList fl = new formList();
            fl.h_caller = this.Handle;
            fl.set_list(no, hist_list);
            fl.ShowDialog();

            if (file_index >= 0)
            {
                edtFile.Text = hist_list[file_index];
            }
        }

        private void btnEditor_Click(object sender, EventArgs e)
        {
            // Quotes the path so names with spaces reach the editor as one argument.
            Process.Start(fm.editor_exe, "\"" + edtFile.Text.Trim() + "\"");
        }

        private void btnErase_Click(object sender, EventArgs e)
        {
            Memo.Clear();
        }

        private void btnGo_Click(object sender, EventArgs e)
        {
            int ei = 0;
            string fname;

            string conf  = edtConf.Text.Trim();
            if (conf == "")
            {
                MessageBox.Show("装置起動ﾌｧｲﾙを設定してください。");
                return;
            }
            // Both histories are updated only after the startup file is found to exist.
            if (File.Exists(conf) != true)
            {
                MessageBox.Show("指定された装置起動ﾌｧｲﾙが見つかりません。");
                return;
            }

            // read_conf_file() の処理
            class_list.update_ListBoxFile(MAX_HIST, HIST_EQ_CONF, edtConf.Text);

            // 管理変数定義ファイルを選択・作成
            class_list.update_ListBoxFile(MAX_HIST, HIST_VAR_CONF, edtFile.Text);

            fname = edtFile.Text.Trim();

            // Creates the engine variables before any definition file is loaded.
            CYVADOR.EngAPI.Create_Var();

            // ﾌｧｲﾙが存在しない場合の処理
            if (fname != "" && !File.Exists(fname))
            {
                string eqinfo = System.IO.Path.GetDirectoryName(fname) + "\\EQINFO.txt";
                // EQINFO.TXT のコピーを指定ﾌｧｲﾙ名で作成・終了表示
                if (File.Exists(eqinfo) == true)
                {
                    File.Copy(eqinfo, fname);
                    MessageBox.Show("指定された装置変数定義ﾌｧｲﾙが見つかりません。EQINFO.TXTをコピーして進めます。");
                }
                else
                {
                    MessageBox.Show("指定された装置変数定義ﾌｧｲﾙが見つかりません。EQINFO.TXTをコピーします。\r\n中止します");
                    return;
                }
            }

            string source;
            string oname;
            // source stays empty when the name is blank, which ends the handler with a prompt
            // below.
            if (fname=="")
            {
                source = "";
            } 
            else if (File.Exists(fname) == true)
            {   // 変数情報が存在すれば
                source = fname;
            } 
            else 
            {
                source = "";
            }

            if(source!="")               // ﾌｧｲﾙ名が設定されていたら
            {
                // A .fil source maps to itself; a.txt maps to a.fil, the file loaded after
                // compiling.
                oname = System.IO.Path.ChangeExtension(source, ".fil");
                if (File.Exists(oname) == false)
                {
                    // This message only informs; the flow goes on either way.
                    MessageBox.Show("!! " + oname + " ファイルが見つかりません。\n\u3000DshCompile.exeを使ってコンパイルします。");
                } 
                var ext = System.IO.Path.GetExtension(source);
                // Only the exact extensions .txt and .TXT go through the compiler; any other name
                // is loaded directly as oname.
                if (ext == ".txt" || ext == ".TXT")
                {
                    // The form handle is written before the compiler starts.
                    write_form_handle(this.Handle);
                    ei = compile_file(source);
                    if (ei == 0)
                    {
                        timer_count = 0;
                        timer1.Interval = 1000;  // ms
                        timer1.Enabled = true;
                        // Leaves the handler here; timer1_Tick finishes the loading.
                        return;     // 変数読み込みはｺﾝﾊﾟｲﾙ終了後 (timer1_Tick)
                    }
                    else
                    {
                        MessageBox.Show("Compile ei = " + ei.ToString());
                        class_lib.beep();
                    }
                }
            }
            else
            {
                MessageBox.Show("装置管理変数情報定義ﾌｧｲﾙを指定してください。");
                return;
            }

            string msg = "";
            // !! ここで変数読み込み (.fil を直接指定した場合)
            ei = CYVADOR.class_vconf.load_variable(oname,ref msg);
            if (ei < 0)
            {
                timer1.Enabled = false;
                out_log(msg + "　　先に進みます"); //先に進ませたい
            }
            else
            {
                // SendMessage runs WndProc synchronously, so formVMenu's modal dialog opens before
                // this handler returns.
                WinAPI.SendMessage(this.Handle, 5001, 0, 0);
            }
        }

        private void write_form_handle(IntPtr h)
        {
            // Overwrites fm.pass_file with the decimal value of the handle on one line.
            StreamWriter objWriter = new StreamWriter(fm.pass_file);
            objWriter.WriteLine(h.ToString());
            objWriter.Close();
        }

        // run_compiler() の処理
        private int compile_file(string fname)
        {
            string COM = fm.COMPILER;
            string args = "\"" + fname + "\" \"" + fm.LOGFILE + "\" \"" + fm.LOGFLAG + "\"";
            // Starts the compiler without waiting. It gets the source, fm.LOGFILE and fm.LOGFLAG
            // as quoted arguments, and the method returns 0.
            Process.Start(COM, args);
            return 0;
        }
        private void timer1_Tick(object sender, EventArgs e)
        {
            // The flag file's presence marks the end of the compile, and its first line holds the
            // result code.
            if (File.Exists(fm.LOGFLAG))
            {
                out_log("==== Compile end ===");
                timer1.Enabled = false;

                string line;
                StreamReader logfile = new StreamReader(fm.LOGFLAG);
                line = logfile.ReadLine();
                // Any nonzero result stops here without loading variables.
                int result = Convert.ToInt32(line);
                out_log("    result = " + result.ToString());
                logfile.Close();

                if (result != 0)
                {
                    return;
                }
                // ｺﾝﾊﾟｲﾙされた .fil の変数読み込み
                string msg = "";
                // Derives the .fil path from the text box again, e.g. eq.txt gives eq.fil.
                if (CYVADOR.class_vconf.load_variable(Path.ChangeExtension(edtFile.Text.Trim(), ".fil"), ref msg) < 0)
                {
                    out_log(msg);
                    return;
                }
                // 次の画面へ
                WinAPI.SendMessage(this.Handle, 5001, 0, 0);

                return;
           }
            // timer 処理の続き
            timer_count++;
            // The flag is checked before counting, so it can still be seen on the fifth tick.
            // After five one-second ticks without it, polling stops.
            if (timer_count >= 5)
            {   // ﾀｲﾑｵｰﾊﾞｰ
                timer1.Enabled = false;
                out_log("  !! -- Compile time out");
                return;
            }
            return;
        }

        private void out_log(string str)
        {
            Memo.Text = Memo.Text + str + "\r\n";
            // Moves the caret to the end so ScrollToCaret shows the newest line.
            Memo.SelectionStart = Memo.TextLength;
            Memo.ScrollToCaret();
        }

        private void setup_hint()
        {
            toolTip1.SetToolTip(Browser, "既存のﾌｧｲﾙをﾀﾞｲｱﾛｸﾞ画面で選択します。");
            toolTip1.SetToolTip(btnReopen, "これまで開いたﾌｧｲﾙを表示して選択します。");
            toolTip1.SetToolTip(btnNew, "新規にﾌｧｲﾙを作成します。");
            toolTip1.SetToolTip(btnOpen2, "既存のﾌｧｲﾙをﾀﾞｲｱﾛｸﾞ画面で選択します。");
            toolTip1.SetToolTip(btnReopen2, "これまで開いたﾌｧｲﾙ一覧表から選択します。");
            toolTip1.SetToolTip(btnEditor, "ｴﾃﾞｨﾀｰを開いて内容を確認します。");
            toolTip1.SetToolTip(btnGo, "装置管理情報定義ﾌｧｲﾙの操作に進みます。");
            toolTip1.SetToolTip(btnErase, "ﾛｸﾞ画面の内容を消去します。");
            toolTip1.SetToolTip(btnCancel, "画面を閉じます。");
        }


    }

}
