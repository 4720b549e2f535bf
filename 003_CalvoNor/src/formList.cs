/*
 * Lets the user pick one entry from a list of recent file names and reports the answer to the
 * window h_caller through message 3000: the chosen row index, or -1. OK, double-click and Enter
 * send the selected index and then close. Cancel, Esc or closing the window send -1 from
 * FormClosing. The sent flag stops FormClosing from sending a second answer after OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    /// <summary>
    /// 最近開いたﾌｧｲﾙの一覧：選んだ番号 (取消しは -1) をﾒｯｾｰｼﾞ 3000 の WParam で h_caller に返す
    /// </summary>
    public class formList : Form
    {
        public IntPtr h_caller;

        private ListBox lbList;
        private bool sent = false;

        public formList()
        {
            lbList = new ListBox();
            lbList.Name = "lbList";
            lbList.SetBounds(8, 8, 456, 212);
            lbList.DoubleClick += new EventHandler(btnOK_Click);
            Button btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "選択";
            btnOK.SetBounds(300, 228, 78, 24);
            btnOK.Click += new EventHandler(btnOK_Click);
            Button btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "取消";
            btnCancel.SetBounds(386, 228, 78, 24);
            btnCancel.Click += new EventHandler(btnCancel_Click);
            Controls.Add(lbList);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(472, 260);
            Text = "最近開いたﾌｧｲﾙ";
            FormClosing += new FormClosingEventHandler(formList_FormClosing);
        }

        /// <summary>
        /// Shows the first no entries of list, which must hold at least that many. When there is
        /// any entry it preselects row 0, so OK works without a click.
        /// </summary>
        public void set_list(int no, string[] list)
        {
            lbList.Items.Clear();
            for (int i = 0; i < no; i++) {
                lbList.Items.Add(list[i]);
            }
            if (no > 0) {
                lbList.SelectedIndex = 0;
            }
        }

        private void send_index(int index)
        {
            // The flag is set before sending, so the FormClosing raised by the Close that follows
            // sees it.
            sent = true;
            WinAPI.SendMessage(h_caller, 3000, index, 0);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // On an empty list SelectedIndex is -1, so OK then sends the same value as Cancel.
            send_index(lbList.SelectedIndex);
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void formList_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!sent) {
                send_index(-1);
            }
        }
    }
}
