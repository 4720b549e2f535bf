/*
 * Windows Forms dialog that sends the terminal display messages S10F1, S10F3 and the multi-line
 * S10F5 through the CYVADOR send classes. Each click checks formMain.fm.get_send_mode() and either
 * sends asynchronously, with the reply arriving in a static callback, or sends and waits for the
 * reply. On load, the equipment side (ck_equip true) keeps only the S10F1 button enabled, and the
 * host side gets every button except S10F1. Lines collected with the add button are buffered in
 * txt_list for S10F5. A timer repeats S10F3 once per tick and stops when the static send_result
 * flag, set by the S10F4 callback, turns nonzero.
 */
using System.Windows;
using System;
using System.Threading;
using System.Drawing;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// formS10F1 - Send Stream-S10-Function-1 & S10F3
    /// </summary>
    public class formS10F1 : System.Windows.Forms.Form
    {
        public int eqid;		// 選択されている装置番号
        TTERM_INFO t_info = new TTERM_INFO();
        TTERM_MULTI_INFO tm_info = new TTERM_MULTI_INFO();
        /// <summary>
        /// Number of filled entries in txt_list; btnAdd_Click increments it, Load and
        /// btnErase_Click reset it, and the S10F5 send loops stop at it.
        /// </summary>
        int txt_count = 0;				// 複文字列数
        /// <summary>
        /// Holds at most 32 lines; btnAdd_Click ignores adds once all 32 are filled.
        /// </summary>
        string[] txt_list = new String[32];		// 複文字列

        private formMain fm;			// formMain instance
        /// <summary>
        /// Static, so the synchronous S10F1, S10F5 and the S10F3 worker thread all write the same
        /// field through ref; the callbacks' ackc10 parameter shadows it.
        /// </summary>
        private static int ackc10;		// ACKC10

        private System.ComponentModel.IContainer components = null;

        #region Controls
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.TextBox txtMsg;
        internal System.Windows.Forms.Button btnSendS10F1;
        private System.Windows.Forms.ComboBox cbTid;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnSendS10F3;
        internal System.Windows.Forms.Button btnSendS10F5;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.TextBox txtMsgs;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Button btnDisable;
        private System.Windows.Forms.TextBox txtInterval;
        private Label label3;
        #endregion


        public formS10F1()
        {
            InitializeComponent();
        }

        private void formS10F1_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            // Places the dialog at the top of the screen, just to the right of the main form.
            this.Left = fm.Left + fm.Width;
            if (fm.ck_equip())
            {		//  EQ.のみ
                btnAdd.Enabled = false;
                btnErase.Enabled = false;
                btnSendS10F3.Enabled = false;
                btnSendS10F5.Enabled = false;
                btnDisable.Enabled = false;
                btnEnable.Enabled = false;
            }
            else
            {				//  HOST のみ
                btnSendS10F1.Enabled = false;
            }
            // Index 0 selects terminal ID 1, because every send adds 1 to the selected index.
            cbTid.SelectedIndex = 0;
            // Replaces the text set in InitializeComponent.
            txtMsg.Text = "This is a sample text.";
            txt_count = 0;
            txtMsgs.Clear();
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        private void formS10F1_FormClosing(object sender, FormClosingEventArgs e)
        {
            t_info.clear();
            tm_info.clear();
            // Clearing the registration and re-enabling btnTermMsg lets the main form open a new
            // instance after this one closes.
            class_formid.fS10F1 = null;
            formMain.fm.btnTermMsg.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_TERM_MSG);
        }

        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        #region S10F1

        private void btnSend_Click(object sender, System.EventArgs e)
        {
            // Terminal ID is SelectedIndex + 1, so the combo items "1".."10" map to IDs 1..10.
            t_info.set_msg(cbTid.SelectedIndex + 1, txtMsg.Text);
            class_SendS10F1 ssv = new class_SendS10F1();
            int ei;				//	Ｓ送信情報戻り値格納用
            if (formMain.fm.get_send_mode() == 0)
            {	// Application="0"-->非同期型
                // 1001 is passed as the user parameter; callback_s10f1 receives it as upara but
                // does not read it.
                ei = ssv.SendS10F1(t_info.tid, t_info.text, cback_s10f1, 1001);
                OutLog("  s10f1_info.send_s10f1() ei = " + ei.ToString());
                OutLog("    [text] = " + txtMsg.Text);
                formMain.fm.CrLf();
            }
            else
            {	// Application="1"-->同期型sendWait
                // Blocks the UI thread until the reply arrives; ackc10 is logged only when ei is
                // 0.
                ei = ssv.SendS10F1_wait(t_info.tid, t_info.text, ref ackc10);
                OutLog("  S10F1 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    ackc10 = " + ackc10.ToString());
                    OutLog("    [text] = " + txtMsg.Text);
                }
            }
        }

        /// <summary>
        /// Held in a static field so the same delegate instance is passed on every send and stays
        /// referenced after the send call returns.
        /// </summary>
        static class_CALLBACK.callback_S10F2 cback_s10f1 = callback_s10f1;

        // S10F2受信コールバック
        private static int callback_s10f1(int end_status, int ackc10, uint upara)
        {
            OutLog("  ! callback_s10f1()  end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {		// 正常受信
                OutLog("                      ackc10     = " + ackc10.ToString() + "\n");
            }
            return 0;
        }
        #endregion

        #region S10F3

        private void btnSendS10F3_Click(object sender, System.EventArgs e)
        {
            t_info.set_msg(cbTid.SelectedIndex + 1, txtMsg.Text);
            class_SendS10F3 ssv = new class_SendS10F3();
            // Clears the failure flag that callback_s10f3 sets; timer1_Tick reads it as soon as
            // this method returns.
            send_result = 0;

            // Only mode 1 takes the threaded wait path; any other mode value sends asynchronously,
            // whereas S10F1 and S10F5 wait for every mode except 0.
            if (formMain.fm.get_send_mode() == 1)
            {	// 同期型送信（ 送信発行スレッド作成で実現.accept完了は待たない ）
                // A separate TTERM_INFO is built for the thread so it does not read t_info, which
                // the next click sets again.
                TTERM_INFO info = new TTERM_INFO();
                info.set_msg(cbTid.SelectedIndex + 1, txtMsg.Text);
                // The wait runs on a new thread, so the click returns at once; the thread is never
                // joined.
                System.Threading.Thread th = new System.Threading.Thread(() => s10f3_thread(info));
                th.Start();
            }
            else
            {		// 非同期型送信
                int ei = ssv.SendS10F3(t_info.tid, t_info.text, cback_s10f3, 1003);
                OutLog("  s10f3_class.send_s10f3() ei = " + ei.ToString());
                OutLog("    [text] = " + txtMsg.Text);
                formMain.fm.CrLf();
            }
        }

        /// <summary>
        /// 同期型による送信と完了待ちスレッド
        /// </summary>
        private void s10f3_thread(TTERM_INFO info)
        {
            class_SendS10F3 ssv = new class_SendS10F3();

            // Runs off the UI thread and writes the static ackc10; the log line uses info.text,
            // not txtMsg.
            int ei = ssv.SendS10F3_wait(info.tid, info.text, ref ackc10);
            OutLog("  S10F3 send_wait() ei = " + ei.ToString());
            if (ei == 0)
            {
                OutLog("    ackc10 = " + ackc10.ToString());
                OutLog("    [text] = " + info.text);
            }

        }

        static class_CALLBACK.callback_S10F4 cback_s10f3 = callback_s10f3;

        // S10F4受信コールバック
        private static int callback_s10f3(int end_status, int ackc10, uint upara)
        {
            OutLog("  ! callback_s10f3()  end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {		// 正常受信
                OutLog("                      ackc10     = " + ackc10.ToString() + "\n");
            }
            else
            {
                // A nonzero end status marks the send as failed so timer1_Tick stops repeating.
                send_result = 1;
            }
            return 0;
        }

        #endregion

        #region S10F5

        private void btnAdd_Click(object sender, EventArgs e)
        {
            if (txt_count >= txt_list.Length)
                return;
            txt_list[txt_count++] = txtMsg.Text;
            // txtMsgs only displays the buffer; S10F5 sends from txt_list, so editing txtMsgs by
            // hand changes nothing that is sent.
            txtMsgs.Text = txtMsgs.Text + txtMsg.Text + "\r\n";

        }

        private void btnErase_Click(object sender, EventArgs e)
        {
            // Only the count is reset; old strings stay in txt_list but are never read past
            // txt_count and are overwritten by later adds.
            txt_count = 0;
            txtMsgs.Clear();
        }

        private void btnSendS10F5_Click(object sender, EventArgs e)
        {
            // tm_info is cleared and refilled on every send; with txt_count 0 no lines are added
            // and the send still goes out.
            tm_info.clear();

            tm_info.tid = cbTid.SelectedIndex + 1;
            int i;
            // Lines are added to tm_info.msg in the order they were buffered.
            for (i = 0; i < txt_count; i++)
                tm_info.msg += txt_list[i];

            class_SendS10F5 ssv = new class_SendS10F5();
            int ei;				//	Ｓ送信情報戻り値格納用
            if (formMain.fm.get_send_mode() == 0)
            {	// Application="0"-->非同期型
                // 1005 is the user parameter passed through to the callback as upara.
                ei = ssv.SendS10F5(tm_info, cback_s10f5, 1005);
                OutLog("  s10f5_info.send_s10f5() ei = " + ei.ToString());
                OutLog("    [text] = ");
                for (i = 0; i < txt_count; i++)
                    OutLog("      " + txt_list[i]);
                formMain.fm.CrLf();
            }
            else
            {	// Application="1"-->同期型sendWait
                ei = ssv.SendS10F5_wait(tm_info, ref ackc10);
                OutLog("  S10F5 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    ackc10 = " + ackc10.ToString());
                    OutLog("    [text] = ");
                    for (i = 0; i < txt_count; i++)
                        OutLog("      " + txt_list[i]);
                    formMain.fm.CrLf();
                }
            }
        }

        static class_CALLBACK.callback_S10F6 cback_s10f5 = callback_s10f5;

        // S10F6受信コールバック
        private static int callback_s10f5(int end_status, int ackc10, uint upara)
        {
            OutLog("  ! callback_s10f5()  end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {		// 正常受信
                OutLog("                      ackc10     = " + ackc10.ToString() + "\n");
            }
            return 0;
        }

        #endregion
        /// <summary>
        /// Ticks since the last btnEnable_Click, shown in txtCount.
        /// </summary>
        static int t_count = 0;
        /// <summary>
        /// 0 while sends succeed; callback_s10f3 sets it to 1 on a failed reply and
        /// btnSendS10F3_Click resets it to 0.
        /// </summary>
        static int send_result = 0;

        private void btnDisable_Click(object sender, EventArgs e)
        {
            timer1.Enabled = false;
            btnEnable.Enabled = true;
            btnDisable.Enabled = false;
        }

        private void btnEnable_Click(object sender, EventArgs e)
        {
            t_count = 0;
            // Convert.ToInt32 throws on non-numeric text, and Timer.Interval rejects values below
            // 1; the designer default is 300 ms.
            timer1.Interval = Convert.ToInt32(txtInterval.Text.Trim());
            timer1.Enabled = true;
            btnEnable.Enabled = false;
            btnDisable.Enabled = true;
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            // Stopping the timer before sending keeps ticks from piling up during a send; it
            // restarts only while send_result stays 0.
            timer1.Enabled = false;		// 一度の送信完了までｺｰﾙﾊﾞｯｸを待つためにTrueは逐一同調。
            t_count++;
            txtCount.Text = t_count.ToString();
            btnSendS10F3_Click(sender, e);
            if (send_result == 0)
            {
                timer1.Enabled = true;
            }
            else
            {
                // On failure, S10F3 is sent once more and the timer is left off.
                btnSendS10F3_Click(sender, e);
                timer1.Enabled = false;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components owns timer1, so disposing it also stops and releases the timer.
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
            this.components = new System.ComponentModel.Container();
            this.label1 = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.txtMsg = new System.Windows.Forms.TextBox();
            this.btnSendS10F1 = new System.Windows.Forms.Button();
            this.cbTid = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnSendS10F3 = new System.Windows.Forms.Button();
            this.btnSendS10F5 = new System.Windows.Forms.Button();
            this.btnErase = new System.Windows.Forms.Button();
            this.txtMsgs = new System.Windows.Forms.TextBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.txtCount = new System.Windows.Forms.TextBox();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.txtInterval = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(17, 63);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 15;
            this.label1.Text = "ﾒｯｾ-ｼﾞ";
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(333, 259);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(64, 24);
            this.btnCancel.TabIndex = 14;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // txtMsg
            // 
            this.txtMsg.Location = new System.Drawing.Point(69, 60);
            this.txtMsg.Name = "txtMsg";
            this.txtMsg.Size = new System.Drawing.Size(328, 19);
            this.txtMsg.TabIndex = 13;
            this.txtMsg.Text = "This is a test message.";
            // 
            // btnSendS10F1
            // 
            this.btnSendS10F1.Location = new System.Drawing.Point(19, 259);
            this.btnSendS10F1.Name = "btnSendS10F1";
            this.btnSendS10F1.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F1.TabIndex = 12;
            this.btnSendS10F1.Text = "S10F1送信";
            this.btnSendS10F1.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // cbTid
            // 
            this.cbTid.FormattingEnabled = true;
            this.cbTid.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "10"});
            this.cbTid.Location = new System.Drawing.Point(69, 12);
            this.cbTid.Name = "cbTid";
            this.cbTid.Size = new System.Drawing.Size(71, 20);
            this.cbTid.TabIndex = 16;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(15, 12);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 16);
            this.label2.TabIndex = 17;
            this.label2.Text = "端末ID";
            // 
            // btnSendS10F3
            // 
            this.btnSendS10F3.Location = new System.Drawing.Point(118, 259);
            this.btnSendS10F3.Name = "btnSendS10F3";
            this.btnSendS10F3.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F3.TabIndex = 18;
            this.btnSendS10F3.Text = "S10F3送信";
            this.btnSendS10F3.Click += new System.EventHandler(this.btnSendS10F3_Click);
            // 
            // btnSendS10F5
            // 
            this.btnSendS10F5.Location = new System.Drawing.Point(217, 259);
            this.btnSendS10F5.Name = "btnSendS10F5";
            this.btnSendS10F5.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F5.TabIndex = 19;
            this.btnSendS10F5.Text = "S10F5送信";
            this.btnSendS10F5.Click += new System.EventHandler(this.btnSendS10F5_Click);
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(4, 137);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(61, 21);
            this.btnErase.TabIndex = 22;
            this.btnErase.Text = "消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // txtMsgs
            // 
            this.txtMsgs.Location = new System.Drawing.Point(69, 87);
            this.txtMsgs.Multiline = true;
            this.txtMsgs.Name = "txtMsgs";
            this.txtMsgs.Size = new System.Drawing.Size(328, 155);
            this.txtMsgs.TabIndex = 21;
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(4, 86);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(61, 21);
            this.btnAdd.TabIndex = 20;
            this.btnAdd.Text = "Msg追加";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(352, 16);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(44, 19);
            this.txtCount.TabIndex = 104;
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(250, 14);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(96, 23);
            this.btnEnable.TabIndex = 103;
            this.btnEnable.Text = "S10F3連続送信";
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point(146, 14);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(98, 23);
            this.btnDisable.TabIndex = 102;
            this.btnDisable.Text = "S10F3送信停止";
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // txtInterval
            // 
            this.txtInterval.Location = new System.Drawing.Point(283, 38);
            this.txtInterval.Name = "txtInterval";
            this.txtInterval.Size = new System.Drawing.Size(62, 19);
            this.txtInterval.TabIndex = 105;
            this.txtInterval.Text = "300";
            this.txtInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(225, 41);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(52, 12);
            this.label3.TabIndex = 106;
            this.label3.Text = "間隔(ms)";
            // 
            // formS10F1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(401, 286);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txtInterval);
            this.Controls.Add(this.txtCount);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.btnDisable);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.txtMsgs);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.btnSendS10F5);
            this.Controls.Add(this.btnSendS10F3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbTid);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.txtMsg);
            this.Controls.Add(this.btnSendS10F1);
            this.Name = "formS10F1";
            this.Text = "formS10Fx";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formS10F1_FormClosing);
            this.Load += new System.EventHandler(this.formS10F1_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
