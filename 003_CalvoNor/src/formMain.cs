/*
 * Main window that holds the file and tool settings the other forms read through fm, and starts
 * the editing flow. Its Shown event runs the same handler as its button. So on first display it
 * creates a formVConf, hides itself and shows the new form. Clicking the button later does the
 * same with a fresh formVConf each time. Other forms call set_icon to share its icon and
 * set_visible to show or hide it.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace CalvoNor
{
    /// <summary>
    /// 各画面が fm として参照する主画面：ファイル名の設定と画面の表示・非表示。
    /// 表示されると formVConf を開き、formVConf が閉じると再表示される。
    /// </summary>
    public class formMain : Form
    {
        public string base_dir = ".";                   // 履歴ﾌｧｲﾙ (eq_conf.his, eq_var.his) の場所
        public string COMPILER;                         // 装置GEM情報定義ｿｰｽﾌｧｲﾙのｺﾝﾊﾟｲﾗ
        public string LOGFILE = "DshCompile.log";       // ｺﾝﾊﾟｲﾗのﾛｸﾞ
        public string LOGFLAG = "DshCompile.flg";       // ｺﾝﾊﾟｲﾙ終了ﾌﾗｸﾞ (1行目 = 結果, 0 = 正常)
        public string pass_file = "DshCompile.hwd";     // formVConf のｳｨﾝﾄﾞｳﾊﾝﾄﾞﾙ
        public string editor_exe;                       // ﾃｷｽﾄｴﾃﾞｨﾀｰ
        public string eq_conf_file = "";                // 装置起動ﾌｧｲﾙ名
        public string eq_info_file = "";                // 装置管理変数情報定義ﾌｧｲﾙ名

        private Button btnVConf;

        public formMain()
        {
            // ｺﾝﾊﾟｲﾗとｴﾃﾞｨﾀｰは本ﾌﾟﾛｸﾞﾗﾑと同じﾌｫﾙﾀﾞにある
            string dir = Path.GetDirectoryName(typeof(formMain).Assembly.Location);
            // Both tools are looked up in the folder of the running assembly, not in the current
            // directory that base_dir "." refers to.
            COMPILER = Path.Combine(dir, "DshCompile.exe");
            editor_exe = Path.Combine(dir, "notepad.exe");

            btnVConf = new Button();
            btnVConf.Name = "btnVConf";
            btnVConf.Text = "装置管理変数情報定義ﾌｧｲﾙの設定・編集";
            btnVConf.SetBounds(12, 12, 268, 32);
            btnVConf.Click += new EventHandler(btnVConf_Click);
            Controls.Add(btnVConf);
            ClientSize = new Size(292, 56);
            Text = "CalvoNor";
            Shown += new EventHandler(btnVConf_Click);
        }

        public void set_icon(Form f)
        {
            f.Icon = Icon;
        }

        public void set_visible(bool visible)
        {
            Visible = visible;
        }

        private void btnVConf_Click(object sender, EventArgs e)
        {
            formVConf f = new formVConf();
            f.fm = this;
            // The main window is hidden before formVConf appears and stays hidden until
            // set_visible(true) is called.
            set_visible(false);
            f.Show();
        }
    }
}
