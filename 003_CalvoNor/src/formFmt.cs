/*
 * Shows a fixed list of SECS format names and reports the chosen one to the formVSet in f_vset.
 * Choosing a name, by double-click or the OK button, copies it into unmanaged ANSI memory, sends
 * message 3002 with that pointer as WParam, frees the memory and closes. Cancel just closes and
 * sends nothing. f_vset must be set before a choice is made.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    /// <summary>
    /// 変数のﾌｫｰﾏｯﾄ選択：選んだ型名 (ANSI 文字列) をﾒｯｾｰｼﾞ 3002 の WParam で f_vset に送る
    /// </summary>
    public class formFmt : Form
    {
        public formVSet f_vset;

        // formVSet の Format 欄 (class_dgv の選択肢) と同じ型名
        private static string[] fmt_str_list =
        {
            "L", "B", "Boolean", "A", "J", "I1", "I2", "I4", "I8", "U1", "U2", "U4", "U8", "F4", "F8"
        };

        private ListBox lbFmt;

        public formFmt()
        {
            lbFmt = new ListBox();
            lbFmt.Name = "lbFmt";
            lbFmt.SetBounds(8, 8, 120, 220);
            lbFmt.Items.AddRange(fmt_str_list);
            // Double-click runs the same handler as the OK button, so both follow one path.
            lbFmt.DoubleClick += new EventHandler(btnOK_Click);
            Button btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "選択";
            btnOK.SetBounds(8, 234, 56, 24);
            btnOK.Click += new EventHandler(btnOK_Click);
            Button btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "取消";
            btnCancel.SetBounds(72, 234, 56, 24);
            btnCancel.Click += new EventHandler(btnCancel_Click);
            Controls.Add(lbFmt);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            ClientSize = new Size(136, 266);
            Text = "Format";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // With nothing selected the click does nothing and the form stays open.
            if (lbFmt.SelectedIndex < 0) {
                return;
            }
            IntPtr p = Marshal.StringToHGlobalAnsi(lbFmt.SelectedItem.ToString());
            WinAPI.SendMessage(f_vset.Handle, 3002, p, 0);
            // The memory is freed as soon as SendMessage returns, so the receiver can only read
            // the name while it handles 3002.
            Marshal.FreeHGlobal(p);
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
