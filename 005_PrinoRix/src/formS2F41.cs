/*
 * Windows Forms dialog that builds an S2F41 host command from a command name, a carrier ID, a
 * parameter name and a LIST1 link parameter, then sends it. Load fills the carrier combo from
 * EngAPI.M_CAR.get_id_list, and a send is refused while no carrier is registered.
 * formMain.fm.get_send_mode() chooses between the callback send (mode 0) and the wait send. In
 * both paths, the reply is shown by disp_rc_info.disp_TRCMD_ERR_INFO and then disposed. Closing
 * clears class_formid.fS2F41 and re-enables the main form's btnS2F41.
 */
using System;
using System.Windows;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// S2F41送信用フォーム
    /// </summary>
    public class formS2F41 : System.Windows.Forms.Form
    {
        public int eqid = 0;

        /// <summary>
        /// Size of carid_list and the maximum count passed to get_id_list.
        /// </summary>
        const int MAX_ID = 256;

        string[] carid_list = new String[MAX_ID];       // キャリアＩＤリスト
        string[] carname_list = new String[MAX_ID];     // キャリア名リスト
        /// <summary>
        /// Number of IDs returned by get_id_list; btnSend_Click refuses to send while it is below
        /// 1.
        /// </summary>
        int carid_count;

        TRCMD_ERR_INFO rsp_info;
        TRCMD_INFO cmd_info;

        private System.ComponentModel.IContainer components = null;

        #region Controls
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button btnQuit;
        private System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.ComboBox cbCmd;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbPara;
        private System.Windows.Forms.ComboBox cbCarid;
        #endregion

        public formS2F41()
        {
            InitializeComponent();
        }

        private void formS2F41_Load(object sender, System.EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;
            cbCmd.SelectedIndex = 0;

            // キャリアＩＤの登録と現在のキャリアＩＤの表示
            TCAR_INFO ti = new TCAR_INFO();
            // get_id_list fills carid_list with up to MAX_ID IDs and returns how many it wrote.
            carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID);

            // Clearing removes the "PP-Select"/"PP-Start" items the designer put in cbCarid;
            // "----" stays shown when no IDs were returned.
            cbCarid.Items.Clear();
            cbCarid.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; (i < carid_count); i++)
                {
                    cbCarid.Items.Add(carid_list[i]);
                }
                cbCarid.SelectedIndex = 0;
            }
            cbPara.SelectedIndex = 0;

        }

        private void formS2F41_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            class_formid.fS2F41 = null;
            formMain.fm.btnS2F41.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_S2F41);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private static void OutLog(string str)
        {
            // Each log line is followed by the main form's CrLf().
            DshLog.log(str);
            formMain.fm.CrLf();
        }

        // S2F41 送信
        private void btnSend_Click(object sender, EventArgs e)
        {
            if (carid_count < 1)
            {
                MessageBox.Show("!! ｷｬﾘｱが登録されていません。", "No Carrier ID",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // cmd_info is rebuilt on every click from the current combo texts before it is
            // displayed and sent.
            setup_cmd_info();

            class_SendS2F41 ssv = new class_SendS2F41();
            disp_rc_info.disp_TRCMD_INFO(cmd_info);
            rsp_info = new TRCMD_ERR_INFO();

            int ei;				//	Ｓ送信情報戻り値格納用
            if (formMain.fm.get_send_mode() == 0)
            {	// callback型送信
                // 241 is the user parameter the callback receives as upara.
                ei = ssv.SendS2F41(cmd_info, cback_s2f41, 241);
                OutLog("  s2f41_info.sends2f41() ei = " + ei.ToString());
            }
            else
            {	// wait型送信
                ei = ssv.SendS2F41_wait(cmd_info, ref rsp_info);
                OutLog("  S2F41 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {		// 正常受信
                    disp_rc_info.disp_TRCMD_ERR_INFO(rsp_info);
                    // The reply is disposed only when ei is 0, after it has been displayed.
                    rsp_info.Dispose();
                }
            }
            // cmd_info is disposed in both modes once the send call has returned.
            cmd_info.Dispose();
        }

        /// <summary>
        /// Static delegate field, so one delegate instance is reused and kept referenced across
        /// sends.
        /// </summary>
        static class_CALLBACK.callback_S2F42 cback_s2f41 = callback_s2f41;

        // S2F42受信コールバック
        private static int callback_s2f41(int end_status, TRCMD_ERR_INFO rspinfo, uint upara)
        {
            DshLog.log("  ! s2f41_info.send_S2f41 end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {		// 正常受信
                disp_rc_info.disp_TRCMD_ERR_INFO(rspinfo);
            }
            // rspinfo is disposed whatever the end status, after it has been displayed on success.
            rspinfo.Dispose();
            return 0;
        }

        private void setup_cmd_info()
        {
            int i = 0;

            // H-Command設定
            cmd_info = new TRCMD_INFO(cbCmd.Text);

            string carid = cbCarid.Text;
            cmd_info.add_para("CARRIERID", carid);
            i++;
            cmd_info.add_para("PPNAME", cbPara.Text);
            i++;

            // link parameter 
            cmd_info.add_para("LIST1", 0, 2, System.IntPtr.Zero);  // 空のLINK-Parameterを追加（LINKパラメータでpInt代わり）
            // These link values are added right after LIST1, the last parameter added.
            cmd_info.add_link_data("A12345");
            cmd_info.add_link_data("X12345");
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only components is released here; cmd_info and rsp_info are disposed by the send and
            // callback code.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbPara = new System.Windows.Forms.ComboBox();
            this.cbCarid = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSend = new System.Windows.Forms.Button();
            this.cbCmd = new System.Windows.Forms.ComboBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(13, 19);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "ﾎｽﾄｺﾏﾝﾄﾞ";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cbPara);
            this.groupBox1.Controls.Add(this.cbCarid);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(12, 56);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(262, 110);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "ﾊﾟﾗﾒｰﾀ名と値";
            // 
            // cbPara
            // 
            this.cbPara.FormattingEnabled = true;
            this.cbPara.Items.AddRange(new object[] {
            "param1",
            "param2",
            "param3"});
            this.cbPara.Location = new System.Drawing.Point(86, 64);
            this.cbPara.Name = "cbPara";
            this.cbPara.Size = new System.Drawing.Size(163, 20);
            this.cbPara.TabIndex = 12;
            // 
            // cbCarid
            // 
            this.cbCarid.FormattingEnabled = true;
            this.cbCarid.Items.AddRange(new object[] {
            "PP-Select",
            "PP-Start"});
            this.cbCarid.Location = new System.Drawing.Point(86, 26);
            this.cbCarid.Name = "cbCarid";
            this.cbCarid.Size = new System.Drawing.Size(163, 20);
            this.cbCarid.TabIndex = 11;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(25, 67);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(55, 12);
            this.label3.TabIndex = 2;
            this.label3.Text = "ﾊﾟﾗﾒｰﾀ名";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(25, 29);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(50, 12);
            this.label2.TabIndex = 1;
            this.label2.Text = "キャリアID";
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(200, 172);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(61, 21);
            this.btnQuit.TabIndex = 9;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSend
            // 
            this.btnSend.Location = new System.Drawing.Point(39, 172);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(78, 21);
            this.btnSend.TabIndex = 8;
            this.btnSend.Text = "S2F41送信";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // cbCmd
            // 
            this.cbCmd.FormattingEnabled = true;
            this.cbCmd.Items.AddRange(new object[] {
            "PP-Select",
            "PP-Start"});
            this.cbCmd.Location = new System.Drawing.Point(96, 15);
            this.cbCmd.Name = "cbCmd";
            this.cbCmd.Size = new System.Drawing.Size(147, 20);
            this.cbCmd.TabIndex = 10;
            // 
            // formS2F41
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 196);
            this.Controls.Add(this.cbCmd);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.label1);
            this.Name = "formS2F41";
            this.Text = "formS2F41";
            this.Load += new System.EventHandler(this.formS2F41_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formS2F41_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
