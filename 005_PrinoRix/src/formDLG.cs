/*
 * A small text-entry dialog: the caller sets the window caption, the label and the starting text
 * through the setters, shows the form, then reads result (0 after OK, 1 otherwise) and newmsg once
 * it has closed.
 */
namespace PrinoRix {
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// formDLG の概要の説明です。
    /// </summary>
    public class formDLG : System.Windows.Forms.Form {
        internal System.Windows.Forms.Label labCap;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnOk;
        internal System.Windows.Forms.TextBox txtMsg;

        public int result;
        public string newmsg;
        /// <summary>
        /// 必須のデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public formDLG() {
            //
            // Windows フォーム デザイナ サポートに必要です。
            //
            InitializeComponent();
        }

        private void formDLG_Load(object sender, System.EventArgs e) {
            this.Top = 200;
            this.Left= 400;

            // Defaults to 1 so that closing the window any way other than OK, such as the
            // title-bar close box, reports a cancel.
            result = 1;
        }
        private void btnOk_Click(object sender, System.EventArgs e) {
            result = 0;
            // Only OK copies the edited text back; after Cancel, newmsg keeps whatever setMsg
            // stored.
            newmsg = txtMsg.Text;
            Close();
        }

        private void btnCancel_Click(object sender, System.EventArgs e) {
            result = 1;
           Close();
        }

        public void setCaption(string str) {
            this.Text = str;
        }
        public void  setLabCap(string str) {
            labCap.Text = str;
        }
        public void  setMsg(string str) {
            txtMsg.Text = str;
            // Seeding newmsg here means a caller reading it after Cancel gets the original text
            // rather than null.
            newmsg = str;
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDLG));
            this.labCap = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.txtMsg = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            //
            // labCap
            //
            this.labCap.Location = new System.Drawing.Point(16, 106);
            this.labCap.Name = "labCap";
            this.labCap.Size = new System.Drawing.Size(320, 16);
            this.labCap.TabIndex = 17;
            //
            // btnCancel
            //
            this.btnCancel.Location = new System.Drawing.Point(240, 34);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(64, 24);
            this.btnCancel.TabIndex = 16;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            //
            // btnOk
            //
            this.btnOk.Location = new System.Drawing.Point(112, 34);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(64, 24);
            this.btnOk.TabIndex = 15;
            this.btnOk.Text = "OK";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            //
            // txtMsg
            //
            this.txtMsg.Location = new System.Drawing.Point(16, 10);
            this.txtMsg.Name = "txtMsg";
            this.txtMsg.Size = new System.Drawing.Size(320, 19);
            this.txtMsg.TabIndex = 14;
            this.txtMsg.Text = "textBox1";
            //
            // formDLG
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(352, 133);
            this.Controls.Add(this.labCap);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.txtMsg);
            this.Name = "formDLG";
            this.Text = "formDLG";
            this.Load += new System.EventHandler(this.formDLG_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
