/*
 * Shows the CEIDs from EngAPI.M_CE with their names and returns the chosen one through message
 * 3005. The CEID goes in WParam and a pointer to the name, in unmanaged ANSI memory, goes in
 * LParam. The receiver is h_v when index is 2 and h_al for any other value. The caller must set
 * index, the matching handle and fm, which supplies the icon, before the form loads. Cancel closes
 * without sending.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    /// <summary>
    /// CEID の選択：選んだ CEID を WParam、CE 名 (ANSI 文字列) を LParam にしてﾒｯｾｰｼﾞ 3005 を送る。
    /// index 2 は formVSet (h_v) から、0 (CE off) と 1 (CE on) は formAlarm (h_al) から開かれる。
    /// </summary>
    public class formSelCE : Form
    {
        /// <summary>
        /// Capacity of id_list and name_list, given to get_id_name_list as its limit.
        /// </summary>
        private const int MAX_SIZE = 2048;

        public int index;
        public formMain fm;
        public formVSet f_v;
        public IntPtr h_v;
        public formAlarm f_al;
        public IntPtr h_al;

        private uint[] id_list = new uint[MAX_SIZE];
        private string[] name_list = new string[MAX_SIZE];
        private ListBox lbCE;

        public formSelCE()
        {
            lbCE = new ListBox();
            lbCE.Name = "lbCE";
            lbCE.SetBounds(8, 8, 280, 260);
            lbCE.DoubleClick += new EventHandler(btnOK_Click);
            Button btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "選択";
            btnOK.SetBounds(124, 276, 78, 24);
            btnOK.Click += new EventHandler(btnOK_Click);
            Button btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "取消";
            btnCancel.SetBounds(210, 276, 78, 24);
            btnCancel.Click += new EventHandler(btnCancel_Click);
            Controls.Add(lbCE);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            ClientSize = new Size(296, 308);
            Text = "CEID の選択";
            Load += new EventHandler(formSelCE_Load);
        }

        private void formSelCE_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            int n = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_SIZE);
            // Rows follow list order, so a row index is also the index into id_list and name_list.
            for (int i = 0; i < n; i++) {
                lbCE.Items.Add(id_list[i].ToString() + "  " + name_list[i]);
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            int i = lbCE.SelectedIndex;
            // With no row selected, OK and double-click do nothing and the form stays open.
            if (i < 0) {
                return;
            }
            IntPtr p = Marshal.StringToHGlobalAnsi(name_list[i]);
            WinAPI.SendMessage(index == 2 ? h_v : h_al, 3005, (int)id_list[i], p);
            // The name memory is freed once SendMessage returns, so the receiver must copy the
            // name while handling 3005.
            Marshal.FreeHGlobal(p);
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
