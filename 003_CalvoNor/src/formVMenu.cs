/*
 * Menu that opens the editing forms for the loaded definition and saves it back to a text source
 * file. Each button creates a new editor owned by this menu and hands it fm and the menu itself,
 * so the editor can report edits through set_changed. The changed value drives the "(変更あり)" mark
 * on the file label; saving writes the definition, clears the mark and beeps. When closing with
 * unsaved changes the user can save, discard or stay. After the close, message 5002 goes to
 * h_conf.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    /// <summary>
    /// 変数定義の編集メニュー：formVConf が定義を読み込んだ後に開く。
    /// 各編集画面 (EC/SV/DV, CE, ﾚﾎﾟｰﾄ, ｱﾗｰﾑ, ﾄﾚｰｽ, FPP) を開き、編集結果を定義ｿｰｽﾌｧｲﾙに保存する。
    /// </summary>
    public class formVMenu : Form
    {
        public formMain fm;
        public string conf_file;
        public IntPtr h_conf;           // formVConf (閉じたら 5002 で再表示)
        public formVConf f_conf;
        /// <summary>
        /// 編集画面で定義が変更されると 1、保存すると 0
        /// </summary>
        public int changed;

        private Label labConf;
        private Label labFile;

        public formVMenu()
        {
            // names, texts and handlers are matched by index and must have the same length,
            // because the loop runs over names.Length.
            string[] names = { "btnEC", "btnSV", "btnDV", "btnCE", "btnReport", "btnAlarm", "btnTrace", "btnFPP", "btnSave", "btnCancel" };
            string[] texts = { "EC 装置定数", "SV 装置状態変数", "DVVAL 装置ﾃﾞｰﾀ変数", "CE ｲﾍﾞﾝﾄ", "ﾚﾎﾟｰﾄ", "ｱﾗｰﾑ",
                               "ﾄﾚｰｽ", "FPP", "保存", "閉じる" };
            EventHandler[] handlers = { btnEC_Click, btnSV_Click, btnDV_Click, btnCE_Click, btnReport_Click, btnAlarm_Click,
                                        btnTrace_Click, btnFPP_Click, btnSave_Click, btnCancel_Click };
            for (int i = 0; i < names.Length; i++) {
                Button b = new Button();
                b.Name = names[i];
                b.Text = texts[i];
                // Buttons sit in two columns at 156 px steps, with one row per pair: i % 2 picks
                // the column and i / 2 the row. For example, i = 9 (btnCancel) lands at x = 168, y
                // = 184.
                b.SetBounds(12 + (i % 2) * 156, 56 + (i / 2) * 32, 148, 26);
                b.Click += handlers[i];
                Controls.Add(b);
            }
            labConf = new Label();
            labConf.SetBounds(12, 8, 300, 18);
            labFile = new Label();
            labFile.SetBounds(12, 28, 300, 18);
            Controls.Add(labConf);
            Controls.Add(labFile);
            ClientSize = new Size(324, 222);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Text = "装置管理変数情報の編集";
            Load += new EventHandler(formVMenu_Load);
            FormClosing += new FormClosingEventHandler(formVMenu_FormClosing);
            FormClosed += new FormClosedEventHandler(formVMenu_FormClosed);
        }

        private void formVMenu_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            labConf.Text = conf_file;
            // The label is built from fm.eq_info_file, so fm must be set before the form loads.
            show_changed();
        }

        public void set_changed()
        {
            changed = 1;
            show_changed();
        }

        private void show_changed()
        {
            labFile.Text = get_source_file() + (changed != 0 ? "  (変更あり)" : "");
        }

        /// <summary>
        /// 保存先：定義ｿｰｽﾌｧｲﾙ (.fil が選ばれていたら同じ名前の .txt)
        /// </summary>
        private string get_source_file()
        {
            string s = fm.eq_info_file.Trim();
            // The name is trimmed, then any extension other than .txt, compared ignoring case, is
            // replaced. "eq.fil" becomes "eq.txt", a name with no extension gains ".txt", and
            // "EQ.TXT" stays as it is.
            if (Path.GetExtension(s).ToLower() != ".txt") {
                s = Path.ChangeExtension(s, ".txt");
            }
            return s;
        }

        /// <summary>
        /// vt picks which variable kind (a VTYPE value) the new formVSet edits.
        /// </summary>
        private void open_vset(int vt)
        {
            formVSet f = new formVSet();
            f.fm = fm;
            f.f_menu = this;
            f.vtype = vt;
            // Show(this) makes the menu the owner, so the editor stays above it and is closed
            // along with it.
            f.Show(this);
        }

        private void btnEC_Click(object sender, EventArgs e)
        {
            open_vset((int)VTYPE.EC_TYPE);
        }

        private void btnSV_Click(object sender, EventArgs e)
        {
            open_vset((int)VTYPE.SV_TYPE);
        }

        private void btnDV_Click(object sender, EventArgs e)
        {
            open_vset((int)VTYPE.DVVAL_TYPE);
        }

        private void btnCE_Click(object sender, EventArgs e)
        {
            formCE f = new formCE();
            f.fm = fm;
            f.f_menu = this;
            f.Show(this);
        }

        private void btnReport_Click(object sender, EventArgs e)
        {
            formReport f = new formReport();
            f.fm = fm;
            f.f_menu = this;
            f.Show(this);
        }

        private void btnAlarm_Click(object sender, EventArgs e)
        {
            formAlarm f = new formAlarm();
            f.fm = fm;
            f.f_menu = this;
            f.Show(this);
        }

        private void btnTrace_Click(object sender, EventArgs e)
        {
            formTrace f = new formTrace();
            f.fm = fm;
            f.f_menu = this;
            f.Show(this);
        }

        private void btnFPP_Click(object sender, EventArgs e)
        {
            formFPP f = new formFPP();
            f.fm = fm;
            f.f_menu = this;
            f.Show(this);
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // The whole definition is rewritten on each save, and changed is reset only after
            // DshWriteEqInfo returns.
            class_Output_info.DshWriteEqInfo(get_source_file());
            changed = 0;
            show_changed();
            class_lib.beep();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void formVMenu_FormClosing(object sender, FormClosingEventArgs e)
        {
            // With no unsaved changes the menu closes without asking.
            if (changed == 0) {
                return;
            }
            DialogResult r = MessageBox.Show(get_source_file() + " に変更を保存しますか？", "確認", MessageBoxButtons.YesNoCancel);
            // Yes saves through the Save button's handler and lets the close continue. No closes
            // without saving. Cancel keeps the menu open.
            if (r == DialogResult.Yes) {
                btnSave_Click(sender, e);
            } else if (r == DialogResult.Cancel) {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Runs only when the close was not cancelled, so h_conf gets message 5002 once the menu is
        /// really gone.
        /// </summary>
        private void formVMenu_FormClosed(object sender, FormClosedEventArgs e)
        {
            // formVConf の再表示
            WinAPI.SendMessage(h_conf, 5002, 0, 0);
        }
    }
}
