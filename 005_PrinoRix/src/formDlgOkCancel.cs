/*
 * Lays out a code-built confirmation dialog of one label and two buttons; each button handler
 * writes the choice to a static flag and closes the window. Callers set caption and message, show
 * the dialog, then read result after it closes.
 */
namespace PrinoRix {
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// OK / Cancel confirmation for dlg_id.DlgConfirm: caption is the title, message the question.
    /// result is true after OK; Cancel or any other close leaves it false.
    /// </summary>
    public class formDlgOkCancel : System.Windows.Forms.Form {
        /// <summary>
        /// Static, so every instance shares one flag, and constructing another dialog clears the
        /// previous answer.
        /// </summary>
        public static bool result;
        internal System.Windows.Forms.Label labMsg = new Label();
        internal System.Windows.Forms.Button btnOk = new Button();
        internal System.Windows.Forms.Button btnCancel = new Button();

        public string caption { get { return Text; } set { Text = value; } }
        public string message { get { return labMsg.Text; } set { labMsg.Text = value; } }

        public formDlgOkCancel() {
            // Cleared here so that closing from the title bar, which runs neither handler, reads
            // as Cancel.
            result = false;
            this.Name = "formDlgOkCancel";
            btnOk.Name = "btnOk";
            btnCancel.Name = "btnCancel";
            labMsg.SetBounds(12, 12, 316, 44);
            btnOk.SetBounds(150, 64, 84, 26);
            btnOk.Text = "OK";
            btnOk.Click += new System.EventHandler(btnOk_Click);
            btnCancel.SetBounds(244, 64, 84, 26);
            btnCancel.Text = "ｷｬﾝｾﾙ";
            btnCancel.Click += new System.EventHandler(btnCancel_Click);
            // Enter clicks OK and Escape clicks Cancel, so keyboard closes also set result through
            // the handlers.
            this.AcceptButton = btnOk;
            this.CancelButton = btnCancel;
            this.ClientSize = new Size(340, 100);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Controls.AddRange(new Control[] { labMsg, btnOk, btnCancel });
        }

        private void btnOk_Click(object sender, System.EventArgs e) {
            result = true;
            Close();
        }

        private void btnCancel_Click(object sender, System.EventArgs e) {
            result = false;
            Close();
        }
    }
}
