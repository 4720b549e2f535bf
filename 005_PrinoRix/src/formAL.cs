/*
 * A Windows Forms panel for alarm data: it loads alarm IDs and names from EngAPI.M_AL, shows or
 * changes the selected alarm's attributes, and sends the SECS-II Stream 5 messages S5F1, S5F3 and
 * S5F5. get_id rebuilds obj_info for the cbId selection, and the attribute handlers and disp_info
 * read that object afterwards, so get_id must run first. Each send is either asynchronous, with a
 * static callback (send mode 0), or blocking through a _wait call. A successful S5F1, from its
 * callback or from the worker thread, updates static flags and a counter and sends a window
 * message to h_alarm so WndProc refreshes the count on the UI thread. timer1 uses those flags to
 * chain S5F1 sends through the ID list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using CYVADOR;
using ElriVan;

namespace PrinoRix
{
    public class formAL : Form
    {
        
        /// <summary>
        /// Static delegate instances passed to the asynchronous send calls, each wrapping one of
        /// the static handlers below.
        /// </summary>
        static class_CALLBACK.callback_S5F4 cback_s5f3 = new class_CALLBACK.callback_S5F4(callback_S5F3);
        static class_CALLBACK.callback_S5F6 cback_s5f5 = new class_CALLBACK.callback_S5F6(callback_S5F5);
        /// <summary>
        /// Set to 1 after a successful S5F1 and when continuous mode starts; timer1_Tick sends the
        /// next S5F1 only while it is 1 and clears it first, so it waits for each send to finish.
        /// </summary>
        static int s5f1_end_flag = 0;
        /// <summary>
        /// Successful S5F1 sends since continuous mode was last started; WndProc shows it in
        /// txtS5F1Count.
        /// </summary>
        static int s5f1_count = 0;
        static int s5f1_loop_flag = 0;            // 1:s5f1 cont mode
        /// <summary>
        /// Static so the worker thread reads the same value; btnNAlarm_Click copies it from
        /// cbAlFlag on every send.
        /// </summary>
        static int al_flag = 0;

        static class_CALLBACK.callback_S5F2 cback_s5f1 = new class_CALLBACK.callback_S5F2(callback_s5f1);

        /// <summary>
        /// Capacity of id_list and name_list, which are passed to get_id_name_list; id_count holds
        /// how many entries were filled.
        /// </summary>
        const int MAX_ID = 256;
        public int eqid;
        formMain fm;

        uint[] id_list = new uint[MAX_ID];
        string[] name_list = new string[MAX_ID];
        int id_count;
        /// <summary>
        /// Number of IDs queued in alid_list for S5F5, parallel to the lstAlid items; btnReset sets
        /// it back to 0.
        /// </summary>
        int index = 0;

        /// <summary>
        /// Attributes of the ID selected at the last get_id call; replaced on every call.
        /// </summary>
        TAL_INFO obj_info;
        uint[] alid_list = new uint[128];

        /// <summary>
        /// Window handle stored at Load so the static callback and the worker thread can reach this
        /// form through SendMessage.
        /// </summary>
        static IntPtr h_alarm;
        static TAL_S5F6_LIST rsp_class;
        formDgv f_dgv = null;

        internal System.Windows.Forms.Button btnCeOff;
        internal System.Windows.Forms.Button btnCeOn;
        internal System.Windows.Forms.Button btnAltx;
        internal System.Windows.Forms.Button btnAlcd;
        internal System.Windows.Forms.ComboBox cbOnOff;
        internal System.Windows.Forms.Button btnGetEnabled;
        internal System.Windows.Forms.Button btnSetEnable;
        internal System.Windows.Forms.Button btnName;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox gbS5F5;
        private System.Windows.Forms.ListBox lstAlid;
        internal System.Windows.Forms.Button btnS5F5;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.GroupBox gbS5F3;
        internal System.Windows.Forms.Button btnS5F3;
        internal System.Windows.Forms.ComboBox cbTarget;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.GroupBox gbS5F1;
        private System.Windows.Forms.TextBox txtS5F1Count;
        internal System.Windows.Forms.Button btnContS5F1;
        internal System.Windows.Forms.Button btnNAlarm;
        internal System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.TextBox txtAltx;
        private System.Windows.Forms.TextBox txtAlcd;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbAlFlag;
        internal System.Windows.Forms.Button btnShowDgv;
        private System.ComponentModel.IContainer components = null;

        public formAL()
        {
            InitializeComponent();
        }

        private void formAL_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            fm = formMain.fm;
            // Taken before any send can run, because the completion paths post WM_s5f1_count to
            // this handle.
            h_alarm = this.Handle;
            this.Left = fm.Left + fm.Width;

            // When ck_equip is true, only the S5F1 group stays usable; otherwise only the S5F3 and
            // S5F5 groups do.
            if (fm.ck_equip() == true) {
                gbS5F5.Enabled = false;
                gbS5F3.Enabled = false;
            } else {
                gbS5F1.Enabled = false;
            }

            cbTarget.SelectedIndex = 0;
            cbOnOff.SelectedIndex = 1;
            cbAlFlag.SelectedIndex = 1;

            // Combo items are added in the same order as id_list, so cbId.SelectedIndex indexes
            // both arrays.
            id_count = EngAPI.M_AL.get_id_name_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                // Setting the index raises cbId_SelectedIndexChanged, which loads obj_info and
                // fills the ALCD and ALTX boxes.
                cbId.SelectedIndex = 0;
            }
        }

        private void formAL_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The timer is stopped first so no tick fires while the form is being torn down.
            timer1.Enabled = false;
            class_formid.fAL = null;
            fm.btnAl.Enabled = true;
            // Asks an open grid window to close through its flag.
            post_closing();
            class_form_info.reset_form_info(class_form_info.FX_AL);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Returns the selected ID and, as a side effect, rebuilds obj_info from it.
        /// </summary>
        private uint get_id()
        {
            uint pid;

            pid = id_list[cbId.SelectedIndex];
            obj_info = new TAL_INFO(pid);
            return(pid);
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            uint id;
            int count;
            int i;

            id = get_id();

            // Re-reads the list into the shared arrays and logs each entry; for i=3 and ID 1001
            // the line is "     3. =  1001 name", because PadLeft(3) and PadLeft(5) right-align
            // the numbers.
            count = EngAPI.M_AL.get_id_name_list(id_list, name_list, MAX_ID);
            OutLog("----- ALID List -----");
            for (i = 0; i < count; i++)
            {
                OutLog("   " + i.ToString().PadLeft(3) + ". = " +
                       id_list[i].ToString().PadLeft(5) + " " + name_list[i] + "\n");
            }
        }

        private void btnName_Click(object sender, EventArgs e)
        {
            uint id;

            id = get_id();
            OutLog(" id=" + id.ToString().PadLeft(5) + "  name = " + obj_info.name);
        }

        private void btnSetEnable_Click(object sender, EventArgs e)
        {
            uint id;
            int val;

            OutLog("----- aled set (on/off) -----");
            id = get_id();
            // The combo index is the value sent: 0 for the first item and 1 for the second; only 1
            // is logged as ON.
            val = cbOnOff.SelectedIndex;
            EngAPI.M_AL.set_enabled(id, val);
            if (val == 1) OutLog("    ON");
            else OutLog("    OFF");
        }

        private void btnGetEnabled_Click(object sender, EventArgs e)
        {
            uint id;
            string str;

            OutLog("----- aled get (on/off) -----");
            id = get_id(); 
            // The flag comes from the TAL_INFO that get_id just built, so it is read fresh on each
            // click.
            if (obj_info.enabled == 1) str = "    ON";
            else str = "    OFF"; 
            OutLog(str);
        }

        private void btnAlcd_Click(object sender, EventArgs e)
        {
            uint id;

            id = get_id(); 
            OutLog("    alcd = " + obj_info.alcd.ToString()); 
        }

        private void btnAltx_Click(object sender, EventArgs e)
        {
            uint id;

            id = get_id(); 
            OutLog("   altx = " + obj_info.altx);
        }

        private void btnCeOn_Click(object sender, EventArgs e)
        {
            uint id;
            id = get_id(); 
            // 0xffffffff is treated as no CEID linked to the alarm.
            if (obj_info.ceid_on == 0xffffffff)
            {
                OutLog("    ceon = (none)");
            } else
            {
                OutLog("    ceon  = " + obj_info.ceid_on.ToString().PadLeft(5));
            }
        }

        private void btnCeOff_Click(object sender, EventArgs e)
        {
            uint id;

            id = get_id(); 
            if (obj_info.ceid_off == 0xffffffff)
            {
                OutLog("    ceoff = (none)");
            }
            else
            {
                OutLog("    ceoff = " + obj_info.ceid_off.ToString().PadLeft(5));
            }
        }

/******************************************************/
/*  S5F3                                              */
/******************************************************/
        private void btnS5F3_Click(object sender, EventArgs e)
        {
            int ei;
            class_SendS5F3 s5f3_class = new class_SendS5F3();
            TAL_S5F3_INFO s5f3_info = new TAL_S5F3_INFO();

            // The enable value is always set; the selected ID is added to s5f3_info.id only when
            // cbTarget index 0 is chosen, so other targets send no ID.
            s5f3_info.enabled = cbOnOff.SelectedIndex;
            if (cbTarget.SelectedIndex == 0)
            {
                s5f3_info.id += id_list[cbId.SelectedIndex];
                s5f3_info.enabled = cbOnOff.SelectedIndex;
            }
            // Mode 0 returns at once and reports through callback_S5F3 with 503 as the user
            // parameter; other modes block until ackc5 comes back by ref.
            if (fm.get_send_mode() == 0)
            {
                ei = s5f3_class.SendS5F3(s5f3_info, cback_s5f3, 503);
                OutLog("  s5f3_class.send_s5f3() ei = " + ei.ToString());
            } else
            {
                int ackc5 = 0;
                ei = s5f3_class.SendS5F3_wait(s5f3_info, ref ackc5);
                OutLog("  s5f3 send_wait() ei = " + ei.ToString());
                if (ei == 0) OutLog("     ackc5 = " + ackc5.ToString());
            }
        }

        static int callback_S5F3(int end_status, int ackc5, uint upara)
        {
            DshLog.log("  ! send s5f3 Callback() end_status = " + end_status.ToString() + "\n");
            // ackc5 is logged only on end_status 0.
            if (end_status == 0)
            {
                DshLog.log("     ackc5 = " + ackc5.ToString() + "\n");
            }
            return 0;
        }

        // ---- S5F5 -----
        private void btnReset_Click(object sender, EventArgs e)
        {
            lstAlid.Items.Clear();
            index = 0;
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            uint id;

            id = get_id(); 
            lstAlid.Items.Add(name_list[cbId.SelectedIndex]);
            // Queues the ID at position index; the list box shows its name at the same position.
            alid_list[index++] = id;
        }

        private void btnS5F5_Click(object sender, EventArgs e)
        {
            int ei;
            int i;

            TAL_S5F5_INFO s5f5_info = new TAL_S5F5_INFO();
            // A new reply list on each send; the wait path fills it by ref, and it is cleared
            // after display.
            rsp_class = new TAL_S5F6_LIST();
            class_SendS5F5 s5f5_class = new class_SendS5F5();

            // Copies only the first index queued IDs; with none queued, s5f5_info goes without
            // IDs.
            for (i = 0; i < index; i++)
            {
                s5f5_info.id += alid_list[i];
            }

            if (fm.get_send_mode() == 0)
            {
                ei = s5f5_class.SendS5F5(s5f5_info, cback_s5f5, 505);
            } else
            {
                ei = s5f5_class.SendS5F5_wait(s5f5_info, ref rsp_class);
                if (ei == 0)
                {
                    OutLog("  S5F5 send_wait() ei = " + ei.ToString() + "\n");
                    if (ei == 0)
                    {
                        disp_alarm.disp_DshAlarmList(rsp_class);
                    }
                }
                rsp_class.clear();
            }
        }

        /// <summary>
        /// Completion handler for the asynchronous S5F5: it shows the reply list only on end_status
        /// 0 and clears it in every case.
        /// </summary>
        static int callback_S5F5(int end_status, TAL_S5F6_LIST rsp_info, uint upara)
        {
            DshLog.log("  ! send_class send_S5F5 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_alarm.disp_DshAlarmList(rsp_info);
            }
            rsp_info.clear();
            return 0;
        }

/******************************************************/
/*  ｱﾗｰﾑ通知                                          */
/******************************************************/
        private void btnNAlarm_Click(object sender, EventArgs e)
        {
            uint id;
            int val;

            // Reads the ID directly, without get_id, so obj_info and the ALCD/ALTX boxes are not
            // refreshed here.
            id = id_list[cbId.SelectedIndex];
            al_flag = cbAlFlag.SelectedIndex; // 0:ﾌｸｷｭ, 1:ﾊｯｾｲ

            // Mode 1 runs the blocking send on a worker thread so the UI keeps pumping messages;
            // in the else branch only mode 0 sends, through the inner check.
            if (fm.get_send_mode() == 1)
            {
                Thread thread = new Thread(new ParameterizedThreadStart(s5f1_thread));
                thread.Start(id);
            }
            else
            {
                string sVal;

                if (al_flag == 0) sVal = "alarm OFF";
                else sVal = "alarm ON";

                class_SendS5F1 s5f1_class = new class_SendS5F1();
                if (fm.get_send_mode() == 0)
                {
                    val = s5f1_class.SendS5F1(id, al_flag, cback_s5f1, 501);
                    OutLog("  send_s5f1() alid=" + id.ToString() + "  " + sVal + "\n");
                    OutLog("    " + name_list[cbId.SelectedIndex]);
                    OutLog("  ei = " + val.ToString());
                }
            }
        }

        /// <summary>
        /// Runs on the worker thread. The local obj_info hides the field and is used only to
        /// confirm that the ID exists and to log its name. A negative get result logs the ID and
        /// stops without sending.
        /// </summary>
        void s5f1_thread(Object para)
        {
            uint id;
            int val;
            int upara;
            TAL_INFO obj_info = new TAL_INFO();

            id = Convert.ToUInt32(para);

            val = EngAPI.M_AL.get(id, ref obj_info);
            if (val < 0)
            {
                OutLog("alid =" + id.ToString() + " not found");
                return;
            } else
            {
                upara = 0;

                class_SendS5F1 s5f1_class = new class_SendS5F1();
                val = s5f1_class.SendS5F1_wait(id, al_flag, ref upara);
                OutLog("  S5F1 send_wait() alid=" + id.ToString() + "  " + obj_info.name);
                if (al_flag == 0) OutLog("    alarm OFF");
                else OutLog("    alarm ON");
                OutLog("    ei = " + val.ToString());
                // On success it does the same bookkeeping as callback_s5f1. SendMessage hands the
                // textbox update to WndProc on the UI thread.
                if (val == 0)
                {
                    s5f1_end_flag = 1;
                    s5f1_count++;
                    WinAPI.SendMessage(h_alarm, wm_msg.WM_s5f1_count, 0, 0);
                }
                obj_info.Dispose();
            }
        }


        /// <summary>
        /// Completion handler for the asynchronous S5F1; only end_status 0 counts as a finished
        /// send and releases the next timer step.
        /// </summary>
        static int callback_s5f1(int end_status, uint alid, uint upara)
        {
            DshLog.log("  ! send_s5f1 callback() end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {
                s5f1_end_flag = 1;
                s5f1_count++;
                WinAPI.SendMessage(h_alarm, wm_msg.WM_s5f1_count, 0, 0);
            } else
            {
            }
            return 0;
        }

        private void btnContS5F1_Click(object sender, EventArgs e)
        {
            // Toggles continuous mode; stopping disables the timer and leaves the counter
            // unchanged.
            if (s5f1_loop_flag == 1)
            {
                timer1.Enabled = false;
                s5f1_loop_flag = 0;
                btnContS5F1.Text = "連続送信開始";
            }
            else
            {
                s5f1_count = 0;
                txtS5F1Count.Text = s5f1_count.ToString();
                btnContS5F1.Text = "連続送信停止";
                s5f1_loop_flag = 1;
                // Preset to 1 so the first tick, 100 ms later, sends at once.
                s5f1_end_flag = 1;
                timer1.Interval = 100;
                timer1.Enabled = true;
            }
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            uint id;

            // Sends only when the previous S5F1 has completed and the loop is still on.
            if (s5f1_end_flag == 1 && s5f1_loop_flag == 1)
            {
                s5f1_end_flag = 0;
                // Steps cyclically through the IDs: with id_count 4, index 3 wraps to 0 and index
                // 1 goes to 2.
                if (cbId.SelectedIndex >= (id_count-1))
                {
                    cbId.SelectedIndex = 0;
                } else
                {
                    // Changing the index raises cbId_SelectedIndexChanged, which refreshes
                    // obj_info and the display before the send.
                    cbId.SelectedIndex++;
                }
                id = id_list[cbId.SelectedIndex];
                // Reuses the button handler, so the current send mode and cbAlFlag apply to each
                // step.
                btnNAlarm_Click(sender, e);
             }
         }
        
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            switch (m.Msg)
            {
                // Re-enables the alarm and grid buttons and drops the grid window reference.
                case 3009:
                    btnNAlarm.Enabled = true;
                    btnShowDgv.Enabled = true;
                    f_dgv = null;
                    break;
                case wm_msg.WM_s5f1_count:
                    // Runs on the UI thread, so the count set by the callback or the worker thread
                    // can be shown safely here.
                    txtS5F1Count.Text = s5f1_count.ToString();
                    break;
            }
            // Every message, handled or not, still goes to the base window procedure.
            base.WndProc(ref m);
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            uint id;

            id = get_id(); 
            disp_info();
        }

        /// <summary>
        /// Depends on obj_info, so it must follow get_id; the ALTX text is wrapped in double
        /// quotes.
        /// </summary>
        private void disp_info()
        {
            txtAlcd.Text = obj_info.alcd.ToString();
            txtAltx.Text = '"' + obj_info.altx + '"';
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_AL);
            // Stays disabled until WndProc receives message 3009, which also clears f_dgv.
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            // Sets the grid window's close flag when one is open; with no grid window, nothing
            // happens.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }

        private void button1_Click(object sender, EventArgs e)
        {
            TAL_S5F6_LIST al_s5f6_list = new TAL_S5F6_LIST();
            TAL_S5F6_INFO s5f6_info = new TAL_S5F6_INFO();
            s5f6_info.alcd = 10;
            s5f6_info.altx = "12345678901234567890";
            s5f6_info.alid = 100;
            al_s5f6_list.list += s5f6_info;
            s5f6_info.alcd = 19;
            s5f6_info.altx = "22345678901234567890";
            s5f6_info.alid = 101;
            al_s5f6_list.list += s5f6_info;
        }

        protected override void Dispose(bool disposing)
        {
            // components owns timer1, so disposing it also releases the timer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls, sets their layout and text, and wires the Click,
        /// SelectedIndexChanged, Tick, Load and FormClosing handlers above; timer1 is created with
        /// components as its container.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnCeOff = new System.Windows.Forms.Button();
            this.btnCeOn = new System.Windows.Forms.Button();
            this.btnAltx = new System.Windows.Forms.Button();
            this.btnAlcd = new System.Windows.Forms.Button();
            this.cbOnOff = new System.Windows.Forms.ComboBox();
            this.btnGetEnabled = new System.Windows.Forms.Button();
            this.btnSetEnable = new System.Windows.Forms.Button();
            this.btnName = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbS5F5 = new System.Windows.Forms.GroupBox();
            this.lstAlid = new System.Windows.Forms.ListBox();
            this.btnS5F5 = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.gbS5F3 = new System.Windows.Forms.GroupBox();
            this.btnS5F3 = new System.Windows.Forms.Button();
            this.cbTarget = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.gbS5F1 = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbAlFlag = new System.Windows.Forms.ComboBox();
            this.txtS5F1Count = new System.Windows.Forms.TextBox();
            this.btnContS5F1 = new System.Windows.Forms.Button();
            this.btnNAlarm = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.txtAltx = new System.Windows.Forms.TextBox();
            this.txtAlcd = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.gbS5F5.SuspendLayout();
            this.gbS5F3.SuspendLayout();
            this.gbS5F1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCeOff
            // 
            this.btnCeOff.Location = new System.Drawing.Point(10, 326);
            this.btnCeOff.Name = "btnCeOff";
            this.btnCeOff.Size = new System.Drawing.Size(104, 23);
            this.btnCeOff.TabIndex = 73;
            this.btnCeOff.Text = "OFF時CEID取得";
            this.btnCeOff.Click += new System.EventHandler(this.btnCeOff_Click);
            // 
            // btnCeOn
            // 
            this.btnCeOn.Location = new System.Drawing.Point(10, 297);
            this.btnCeOn.Name = "btnCeOn";
            this.btnCeOn.Size = new System.Drawing.Size(104, 23);
            this.btnCeOn.TabIndex = 72;
            this.btnCeOn.Text = "ON時CEID取得";
            this.btnCeOn.Click += new System.EventHandler(this.btnCeOn_Click);
            // 
            // btnAltx
            // 
            this.btnAltx.Location = new System.Drawing.Point(189, 108);
            this.btnAltx.Name = "btnAltx";
            this.btnAltx.Size = new System.Drawing.Size(104, 23);
            this.btnAltx.TabIndex = 71;
            this.btnAltx.Text = "ALTX 取得";
            this.btnAltx.Click += new System.EventHandler(this.btnAltx_Click);
            // 
            // btnAlcd
            // 
            this.btnAlcd.Location = new System.Drawing.Point(10, 109);
            this.btnAlcd.Name = "btnAlcd";
            this.btnAlcd.Size = new System.Drawing.Size(104, 23);
            this.btnAlcd.TabIndex = 70;
            this.btnAlcd.Text = "ALCD 取得";
            this.btnAlcd.Click += new System.EventHandler(this.btnAlcd_Click);
            // 
            // cbOnOff
            // 
            this.cbOnOff.Items.AddRange(new object[] {
            "無効(0)",
            "有効(1)"});
            this.cbOnOff.Location = new System.Drawing.Point(126, 241);
            this.cbOnOff.Name = "cbOnOff";
            this.cbOnOff.Size = new System.Drawing.Size(80, 20);
            this.cbOnOff.TabIndex = 69;
            this.cbOnOff.Text = "無効(0)";
            // 
            // btnGetEnabled
            // 
            this.btnGetEnabled.Location = new System.Drawing.Point(10, 268);
            this.btnGetEnabled.Name = "btnGetEnabled";
            this.btnGetEnabled.Size = new System.Drawing.Size(104, 23);
            this.btnGetEnabled.TabIndex = 68;
            this.btnGetEnabled.Text = "有効/無効取得";
            this.btnGetEnabled.Click += new System.EventHandler(this.btnGetEnabled_Click);
            // 
            // btnSetEnable
            // 
            this.btnSetEnable.Location = new System.Drawing.Point(10, 239);
            this.btnSetEnable.Name = "btnSetEnable";
            this.btnSetEnable.Size = new System.Drawing.Size(104, 23);
            this.btnSetEnable.TabIndex = 67;
            this.btnSetEnable.Text = "有効/無効設定";
            this.btnSetEnable.Click += new System.EventHandler(this.btnSetEnable_Click);
            // 
            // btnName
            // 
            this.btnName.Location = new System.Drawing.Point(189, 83);
            this.btnName.Name = "btnName";
            this.btnName.Size = new System.Drawing.Size(104, 23);
            this.btnName.TabIndex = 66;
            this.btnName.Text = "ｱﾗｰﾑ名取得";
            this.btnName.Click += new System.EventHandler(this.btnName_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(236, 497);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(57, 23);
            this.btnQuit.TabIndex = 65;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(10, 82);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 64;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(63, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 63;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 62;
            this.label1.Text = "ALID選択";
            // 
            // gbS5F5
            // 
            this.gbS5F5.Controls.Add(this.lstAlid);
            this.gbS5F5.Controls.Add(this.btnS5F5);
            this.gbS5F5.Controls.Add(this.btnAdd);
            this.gbS5F5.Controls.Add(this.btnReset);
            this.gbS5F5.Location = new System.Drawing.Point(10, 360);
            this.gbS5F5.Name = "gbS5F5";
            this.gbS5F5.Size = new System.Drawing.Size(283, 131);
            this.gbS5F5.TabIndex = 83;
            this.gbS5F5.TabStop = false;
            this.gbS5F5.Text = "S5F5 Alarm List取得";
            // 
            // lstAlid
            // 
            this.lstAlid.FormattingEnabled = true;
            this.lstAlid.ItemHeight = 12;
            this.lstAlid.Location = new System.Drawing.Point(116, 23);
            this.lstAlid.Name = "lstAlid";
            this.lstAlid.Size = new System.Drawing.Size(158, 100);
            this.lstAlid.TabIndex = 74;
            // 
            // btnS5F5
            // 
            this.btnS5F5.Location = new System.Drawing.Point(6, 88);
            this.btnS5F5.Name = "btnS5F5";
            this.btnS5F5.Size = new System.Drawing.Size(104, 23);
            this.btnS5F5.TabIndex = 73;
            this.btnS5F5.Text = "S5F5送信";
            this.btnS5F5.Click += new System.EventHandler(this.btnS5F5_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(6, 55);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(104, 23);
            this.btnAdd.TabIndex = 72;
            this.btnAdd.Text = "要求ALID追加";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(6, 23);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(104, 23);
            this.btnReset.TabIndex = 71;
            this.btnReset.Text = "要求ALIDﾘｾｯﾄ";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // gbS5F3
            // 
            this.gbS5F3.Controls.Add(this.btnS5F3);
            this.gbS5F3.Controls.Add(this.cbTarget);
            this.gbS5F3.Controls.Add(this.label3);
            this.gbS5F3.Location = new System.Drawing.Point(126, 261);
            this.gbS5F3.Name = "gbS5F3";
            this.gbS5F3.Size = new System.Drawing.Size(167, 97);
            this.gbS5F3.TabIndex = 84;
            this.gbS5F3.TabStop = false;
            this.gbS5F3.Text = "S5F3 有効/無効";
            // 
            // btnS5F3
            // 
            this.btnS5F3.Location = new System.Drawing.Point(22, 65);
            this.btnS5F3.Name = "btnS5F3";
            this.btnS5F3.Size = new System.Drawing.Size(104, 23);
            this.btnS5F3.TabIndex = 85;
            this.btnS5F3.Text = "S5F3送信";
            this.btnS5F3.Click += new System.EventHandler(this.btnS5F3_Click);
            // 
            // cbTarget
            // 
            this.cbTarget.Items.AddRange(new object[] {
            "個別ALID",
            "全ALID"});
            this.cbTarget.Location = new System.Drawing.Point(22, 39);
            this.cbTarget.Name = "cbTarget";
            this.cbTarget.Size = new System.Drawing.Size(89, 20);
            this.cbTarget.TabIndex = 84;
            this.cbTarget.Text = "comboBox1";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(15, 20);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(119, 20);
            this.label3.TabIndex = 83;
            this.label3.Text = "対象ALID(個別/全部)";
            // 
            // gbS5F1
            // 
            this.gbS5F1.Controls.Add(this.label2);
            this.gbS5F1.Controls.Add(this.cbAlFlag);
            this.gbS5F1.Controls.Add(this.txtS5F1Count);
            this.gbS5F1.Controls.Add(this.btnContS5F1);
            this.gbS5F1.Controls.Add(this.btnNAlarm);
            this.gbS5F1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 128);
            this.gbS5F1.Location = new System.Drawing.Point(10, 171);
            this.gbS5F1.Name = "gbS5F1";
            this.gbS5F1.Size = new System.Drawing.Size(283, 64);
            this.gbS5F1.TabIndex = 85;
            this.gbS5F1.TabStop = false;
            this.gbS5F1.Text = "ｱﾗｰﾑ通知";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(129, 19);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(64, 16);
            this.label2.TabIndex = 21;
            this.label2.Text = "復旧/発生";
            // 
            // cbAlFlag
            // 
            this.cbAlFlag.Items.AddRange(new object[] {
            "復旧(0)",
            "発生(1)"});
            this.cbAlFlag.Location = new System.Drawing.Point(196, 16);
            this.cbAlFlag.Name = "cbAlFlag";
            this.cbAlFlag.Size = new System.Drawing.Size(72, 20);
            this.cbAlFlag.TabIndex = 20;
            // 
            // txtS5F1Count
            // 
            this.txtS5F1Count.Location = new System.Drawing.Point(128, 40);
            this.txtS5F1Count.Name = "txtS5F1Count";
            this.txtS5F1Count.Size = new System.Drawing.Size(62, 19);
            this.txtS5F1Count.TabIndex = 19;
            this.txtS5F1Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnContS5F1
            // 
            this.btnContS5F1.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 128);
            this.btnContS5F1.Location = new System.Drawing.Point(8, 38);
            this.btnContS5F1.Name = "btnContS5F1";
            this.btnContS5F1.Size = new System.Drawing.Size(114, 23);
            this.btnContS5F1.TabIndex = 8;
            this.btnContS5F1.Text = "連続送信開始";
            this.btnContS5F1.Click += new System.EventHandler(this.btnContS5F1_Click);
            // 
            // btnNAlarm
            // 
            this.btnNAlarm.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 128);
            this.btnNAlarm.Location = new System.Drawing.Point(8, 14);
            this.btnNAlarm.Name = "btnNAlarm";
            this.btnNAlarm.Size = new System.Drawing.Size(114, 23);
            this.btnNAlarm.TabIndex = 0;
            this.btnNAlarm.Text = "ｱﾗｰﾑ通知(S5F1)";
            this.btnNAlarm.Click += new System.EventHandler(this.btnNAlarm_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // txtAltx
            // 
            this.txtAltx.BackColor = System.Drawing.Color.Silver;
            this.txtAltx.Location = new System.Drawing.Point(46, 58);
            this.txtAltx.Name = "txtAltx";
            this.txtAltx.ReadOnly = true;
            this.txtAltx.Size = new System.Drawing.Size(257, 19);
            this.txtAltx.TabIndex = 97;
            this.txtAltx.Text = "1234567890123456789012345678901234567890";
            // 
            // txtAlcd
            // 
            this.txtAlcd.BackColor = System.Drawing.Color.Silver;
            this.txtAlcd.Location = new System.Drawing.Point(46, 33);
            this.txtAlcd.Name = "txtAlcd";
            this.txtAlcd.ReadOnly = true;
            this.txtAlcd.Size = new System.Drawing.Size(49, 19);
            this.txtAlcd.TabIndex = 96;
            this.txtAlcd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(3, 60);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(36, 14);
            this.label8.TabIndex = 95;
            this.label8.Text = "ALTX";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(3, 35);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(45, 17);
            this.label6.TabIndex = 94;
            this.label6.Text = "ＡＬＣD";
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
            this.btnShowDgv.Location = new System.Drawing.Point(10, 137);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 107;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            // 
            // formAL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(305, 521);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.txtAltx);
            this.Controls.Add(this.txtAlcd);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.gbS5F1);
            this.Controls.Add(this.gbS5F3);
            this.Controls.Add(this.gbS5F5);
            this.Controls.Add(this.btnCeOff);
            this.Controls.Add(this.btnCeOn);
            this.Controls.Add(this.btnAltx);
            this.Controls.Add(this.btnAlcd);
            this.Controls.Add(this.cbOnOff);
            this.Controls.Add(this.btnGetEnabled);
            this.Controls.Add(this.btnSetEnable);
            this.Controls.Add(this.btnName);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formAL";
            this.Text = "formAL";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formAL_FormClosing);
            this.Load += new System.EventHandler(this.formAL_Load);
            this.gbS5F5.ResumeLayout(false);
            this.gbS5F3.ResumeLayout(false);
            this.gbS5F1.ResumeLayout(false);
            this.gbS5F1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
