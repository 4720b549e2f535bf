/*
 * Window for controlling and watching S9Fx collection in the HSMS library. Its buttons enable or
 * disable collection, query the collection status, and start or stop a background thread. That
 * thread calls EngAPI.get_S9Fx_info about every 100 ms and writes each result to the main form's
 * log. The UI and the thread share the static stop_flag: Stop and closing set it to 1, the thread
 * exits, and the thread then sets it back to 0. The static fm is assigned in Load, and OutLog and
 * FormClosing rely on it.
 */
namespace PrinoRix
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Threading;
	using System.Text;

	public class form_S9Fx : System.Windows.Forms.Form
	{
        private Thread th_poll;
        /// <summary>
        /// Written by the UI thread and read by the polling thread. The thread's reset to 0 on exit
        /// lets a later Start run again.
        /// </summary>
        private static int stop_flag;
        private static form_S9Fx f_s9fx;
        /// <summary>
        /// Assigned in Load; OutLog and FormClosing use it, so they depend on Load having run.
        /// </summary>
        private static formMain fm;

        private System.Windows.Forms.Button btnEnable;
        private System.Windows.Forms.Button btnDiisable;
        private System.Windows.Forms.Button btnMonStart;
        private System.Windows.Forms.Button btnMonStop;
        private System.Windows.Forms.Button btnGetStatus;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public form_S9Fx()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		private void form_S9Fx_Load(object sender, System.EventArgs e)
		{
            f_s9fx = this;
            stop_flag = 0;
            btnMonStop.Enabled = false;
            fm = formMain.fm;
            this.Top = 0;
            // Places the window at the top of the screen, just right of the main form.
            this.Left = fm.Left + fm.Width;
        }

		private void form_S9Fx_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
            // The polling thread checks stop_flag between 10 ms sleeps, and the 20 ms pause gives
            // it a chance to see the flag. The thread is not joined.
            stop_flag = 1;
            System.Threading.Thread.Sleep(20);
            // Clears the global reference, re-enables the main form's S9Fx button, and removes
            // this form's registration.
            class_formid.f_s9fx = null;
            fm.btnS9FxBtn.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_S9Fx);
        }
        #region Method Buttons
        private void btnEnable_Click(object sender, System.EventArgs e)
        {
            CYVADOR.HSMS.enable_s9fx_collection();
            OutLog("-- S9Fx polling enabled");
        }

        private void btnDisable_Click(object sender, System.EventArgs e)
        {
            CYVADOR.HSMS.disable_s9fx_collection();
            OutLog("-- S9Fx polling disabled");
        }

        private void btnGetStatus_Click(object sender, System.EventArgs e)
        {
            // Single-element arrays are used so their [0] slots can be passed by ref. A value of 0
            // reads as off or inactive, and any other value as on or active.
            int[] poll_on = { 0 };
            int[] poll_state = { 0 };
            int[] poll_info_count = { 0 };

            CYVADOR.HSMS.get_s9fx_status(ref poll_on[0], ref poll_state[0], ref poll_info_count[0]);
            OutLog("----- S9Fx_polling status --------");

            string pon = "on";
            if (0 == poll_on[0]) pon = "off";

            string psts = "active";
            if (0 == poll_state[0]) psts = "inactive";

            OutLog("    poll on/off : = " + pon);
            OutLog("    state       : = " + psts);
            OutLog("    info count  : = " + poll_info_count[0].ToString());
        }

        private void btnMonStart_Click(object sender, System.EventArgs e)
        {
            // A new thread is made on each Start. Start stays disabled until Stop is clicked, so
            // these buttons never run two pollers at once.
            th_poll = new Thread(poll_s9fx_thread);
            th_poll.Start();
            this.btnMonStop.Enabled = true;
            this.btnMonStart.Enabled = false;
        }

        private void btnMonStop_Click(object sender, System.EventArgs e)
        {
            // The thread finishes its current do_monitoring call and exits within about one 10 ms
            // sleep after that.
            stop_flag = 1;
            this.btnMonStop.Enabled = false;
            this.btnMonStart.Enabled = true;
            fm.btnS9FxBtn.Enabled = true;
        }
        #endregion Method Buttons

        /// <summary>
        /// Also called from the polling thread, through the main form's OutLog.
        /// </summary>
        private static void OutLog(string str)
        {
            fm.OutLog(str + Environment.NewLine);
        }
        #region Monitioring S9Fx
        private static void poll_s9fx_thread()
        {
            int i;

            // Each cycle polls once and then sleeps up to ten times 10 ms, about 100 ms, breaking
            // out early once the stop flag is set.
            while (stop_flag == 0)
            {
                do_monitoring();

                for (i = 0; i < 10; i++)
                {
                    if (stop_flag != 0)
                    {
                        break;
                    }
                    System.Threading.Thread.Sleep(10);
                }
            }
            // Resets the flag so a later Start runs its loop.
            stop_flag = 0;
        }
        private static void do_monitoring()
        {
            CYVADOR.class_S9Fx_poll.TS9Fx_INFO info = new CYVADOR.class_S9Fx_poll.TS9Fx_INFO();
            int rs_code;

            rs_code = CYVADOR.EngAPI.get_S9Fx_info(ref info);
            // A nonzero result logs nothing for this cycle.
            if (0 != rs_code) return;

            string dtime = "";
            string sr = "";
            string sf = "";
            string smsg = "";
            string sybt = "";

            OutLog("----- S9Fx Information --------");
            dtime = Encoding.ASCII.GetString(info.datetime);
            // rs_code 0 logs "received"; any other value logs "send".
            if (0 == info.rs_code)
                sr = "received";
            else
                sr = "send";

            // For example, stream 9 and function 7 give "S9F7". The p_ fields fill in the related
            // message in the same form.
            sf = "S"; sf += info.stream.ToString(); sf += "F"; sf += info.function.ToString();
            smsg = "S"; smsg += info.p_stream.ToString(); smsg += "F"; smsg += info.p_function.ToString();

            // Logs the first four bytes of p_sybt as two-digit hex, each followed by a space, so
            // 0x0A becomes "0A ".
            for (int i = 0; i < 4; i++)
            {
                sybt += info.p_sybt[i].ToString("X2");
                sybt += " ";
            }

            OutLog("    dtime : " + dtime);
            OutLog("    s/r   : " + sr);
            OutLog("    S9Fx  : " + sf);
            OutLog("    msg   : " + smsg);
            OutLog("    sybt  : " + sybt);
            OutLog("");
        }
        #endregion Monitioring S9Fx

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDiisable = new System.Windows.Forms.Button();
            this.btnMonStart = new System.Windows.Forms.Button();
            this.btnMonStop = new System.Windows.Forms.Button();
            this.btnGetStatus = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(12, 12);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(84, 23);
            this.btnEnable.TabIndex = 1;
            this.btnEnable.Text = "Enable";
            this.btnEnable.UseVisualStyleBackColor = true;
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDiisable
            // 
            this.btnDiisable.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnDiisable.Location = new System.Drawing.Point(116, 12);
            this.btnDiisable.Name = "btnDiisable";
            this.btnDiisable.Size = new System.Drawing.Size(84, 23);
            this.btnDiisable.TabIndex = 2;
            this.btnDiisable.Text = "Disable";
            this.btnDiisable.UseVisualStyleBackColor = true;
            this.btnDiisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // btnMonStart
            // 
            this.btnMonStart.Location = new System.Drawing.Point(12, 47);
            this.btnMonStart.Name = "btnMonStart";
            this.btnMonStart.Size = new System.Drawing.Size(84, 23);
            this.btnMonStart.TabIndex = 3;
            this.btnMonStart.Text = "Start monitor";
            this.btnMonStart.UseVisualStyleBackColor = true;
            this.btnMonStart.Click += new System.EventHandler(this.btnMonStart_Click);
            // 
            // btnMonStop
            // 
            this.btnMonStop.Location = new System.Drawing.Point(116, 47);
            this.btnMonStop.Name = "btnMonStop";
            this.btnMonStop.Size = new System.Drawing.Size(84, 23);
            this.btnMonStop.TabIndex = 4;
            this.btnMonStop.Text = "Stop monitor";
            this.btnMonStop.UseVisualStyleBackColor = true;
            this.btnMonStop.Click += new System.EventHandler(this.btnMonStop_Click);
            // 
            // btnGetStatus
            // 
            this.btnGetStatus.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnGetStatus.Location = new System.Drawing.Point(231, 12);
            this.btnGetStatus.Name = "btnGetStatus";
            this.btnGetStatus.Size = new System.Drawing.Size(84, 23);
            this.btnGetStatus.TabIndex = 5;
            this.btnGetStatus.Text = "Get status";
            this.btnGetStatus.UseVisualStyleBackColor = true;
            this.btnGetStatus.Click += new System.EventHandler(this.btnGetStatus_Click);
            // 
            // form_S9Fx
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(341, 106);
            this.Controls.Add(this.btnGetStatus);
            this.Controls.Add(this.btnMonStop);
            this.Controls.Add(this.btnMonStart);
            this.Controls.Add(this.btnDiisable);
            this.Controls.Add(this.btnEnable);
            this.Name = "form_S9Fx";
            this.Text = "S9Fx発生監視";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.form_S9Fx_FormClosing);
            this.Load += new System.EventHandler(this.form_S9Fx_Load);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
