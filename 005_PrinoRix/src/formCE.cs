/*
 * Provides a test panel for collection events. It loads the CEID and report-ID lists from the
 * EngAPI engine into combo boxes, reads and toggles per-CEID settings, and sends S2F37, S6F15,
 * S2F35 and S6F11 through CYVADOR sender classes. fm.get_send_mode() decides whether a send is
 * asynchronous, reported to a static callback tagged with an upara number, or blocking through a
 * *_wait call. S2F35 link lists are built step by step in the static cee_list, gated by set_flag
 * in the order btnInit, btnInitLink, btnAddRpid, then btnS2F35. Continuous S6F11 sending is paced
 * by timer1 and static flags, and the worker thread and callbacks report counts to the UI thread
 * by SendMessage to the stored handle h_ce.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;

using CYVADOR;
using System.Security.Permissions;

namespace PrinoRix
{
    public partial class formCE : Form
    {
        /// <summary>
        /// Passed as the maximum count to the engine list calls, so it bounds how many IDs and
        /// names the buffers below can receive.
        /// </summary>
        const int MAX_ID = 4096;
        /// <summary>
        /// id_list and name_list are parallel to cbId's items: setup_list adds name_list[i] as item
        /// i, so cbId.SelectedIndex indexes both arrays directly.
        /// </summary>
        private UInt32[] id_list = new UInt32[MAX_ID];
        private String[] name_list = new String[MAX_ID];
        /// <summary>
        /// Cache for the CEID last picked through get_id, which clears and reloads it; handlers
        /// read its fields only after calling get_id.
        /// </summary>
        CYVADOR.TCE_INFO obj_info = new CYVADOR.TCE_INFO();
        private int rpid_count = 0;
        /// <summary>
        /// rpid_list and rpname_list are parallel to cbRpId's items in the same way.
        /// </summary>
        private UInt32[] rpid_list = new UInt32[MAX_ID];
        private string[] rpname_list = new string[MAX_ID];
        private int erack = 0;
        /// <summary>
        /// Link-building state: 1 after btnInit, 2 while an entry is waiting for its RPIDs, 3 once
        /// btnS2F35 may send; the initial 0 blocks every step until btnInit runs.
        /// </summary>
        private int set_flag = 0;
        /// <summary>
        /// Number of CEID entries the list should hold; r_count is the number of RPIDs wanted for
        /// the entry currently being built.
        /// </summary>
        private int ce_count = 0;
        private int r_count = 0;
        /// <summary>
        /// Open table form, or null; button re-enabled and field cleared when message 3009 arrives.
        /// </summary>
        private formDgv f_dgv = null;
        private CYVADOR.class_SendS2F35 class_s2f35;
        public int eqid;
        formMain fm;

        public static int disp_ce_mode = 1; // 1=use disp_ce_info class
        int id_count;



        public formCE()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Places the form at the top of the screen, directly to the right of the main form.
        /// </summary>
        private void formCE_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            // Kept in a static field because the static callbacks and the S6F11 worker thread have
            // no form instance and need this handle for SendMessage.
            h_ce = this.Handle;

            // When ck_equip() is true, the S2F35, S2F37 and S6F15 controls are disabled and S6F11
            // defaults are set: "ID順番", interval item 3 ("   40", so 40 ms) and limit 0, which the
            // label calls unlimited. Otherwise the S6F11 group is disabled.
            if (fm.ck_equip())
            {
                btnS2F35.Enabled = false;
                btnS2F37.Enabled = false;
                btnS6F15.Enabled = false;
                gbS2F35.Enabled = false;
                labS6F15.Enabled = false;
                cbFixed.SelectedIndex = 0;
                cbInterval.SelectedIndex = 3;
                txtLimit.Text = "0";
            }
            else
            {
                gbS6F11.Enabled = false;
            }

            // Index 1 is "ON(1)".
            cbOnOff.SelectedIndex = 1;
            cbOrder.SelectedIndex = 0;

            setup_list();
            // Index 0 is "個別", a single CEID, for S2F37.
            cbTarget.SelectedIndex = 0;
            cbOrderP.SelectedIndex = 0;

            CYVADOR.class_SendS2F35 send_dt35 = new CYVADOR.class_SendS2F35();
        }

        /// <summary>
        /// Stops the timer first so no tick sends on a closing form, then clears the global
        /// reference, re-enables the main form's button and flags the table form.
        /// </summary>
        private void formCE_FormClosing(object sender, FormClosingEventArgs e)
        {
            timer1.Enabled = false;
            class_formid.fCE = null;
            fm.btnCe.Enabled = true;
            post_closing();
            class_form_info.reset_form_info(class_form_info.FX_CE);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Reloads both ID lists from the engine and refills the combo boxes; when a list comes
        /// back with at least one entry, its first item is selected.
        /// </summary>
        private void setup_list()
        {
            id_count = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;
            }

            TRP_INFO obj_rp = new TRP_INFO();
            rpid_count = EngAPI.M_RP.get_id_name_list(rpid_list, rpname_list, MAX_ID);
            cbRpId.Items.Clear();
            if (rpid_count > 0)
            {
                for (int i = 0; i < rpid_count; i++)
                {
                    cbRpId.Items.Add(rpname_list[i]);
                }
                cbRpId.SelectedIndex = 0;
            }
            else
            {
                // With no RPIDs the combo has no items, so only its text is blanked.
                cbRpId.Text = "";
            }

        }
        //------------------------
        private UInt32 get_id()
        {
            // With no CEIDs the method returns 0 without touching obj_info, which keeps whatever
            // the previous call loaded.
            if (id_count == 0)
            {
                cbId.Text = "";
                return (0);
            }

            // The engine lookup refreshes obj_info so callers see current enabled state and links,
            // not values from an earlier selection.
            UInt32 ceid = id_list[cbId.SelectedIndex];

            obj_info.clear();
            EngAPI.M_CE.get(ceid, ref obj_info);
            OutLog("** ceid = " + ceid + " " + name_list[cbId.SelectedIndex]);

            return (ceid);
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- CEID List -----");
            UInt32 ceid = get_id();
            // Refills the arrays for logging only; cbId and id_count are refreshed only by
            // setup_list through the 更新 button.
            int id_count2 = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_ID);
            OutLog("      no. of CEID = " + id_count2);
            for (int i = 0; i < id_count2; i++)
            {
                OutLog("   " + i.ToString().PadLeft(3) + ". = " +
                       id_list[i].ToString().PadLeft(5) + " "
                       + name_list[i] + "\n");
            }
        }

        private void btnName_Click(object sender, EventArgs e)
        {
            UInt32 ceid = get_id();
            OutLog("    name = " + obj_info.name);
        }

        private void btnSetEnable_Click(object sender, EventArgs e)
        {
            OutLog("----- ceed set (on/off) -----");
            UInt32 ceid = get_id();
            // Index 0 ("OFF(0)") gives false; any other index gives true.
            bool en_dis = ((cbOnOff.SelectedIndex == 0) ? (false) : (true));
            // Updates the cache as well as the engine, so later reads agree without a reload.
            obj_info.enabled = en_dis;
            EngAPI.M_CE.set_ceed(ceid, en_dis);

            if (en_dis == true) OutLog("    ON");
            else OutLog("    OFF");
        }

        private void btnGetEnabled_Click(object sender, EventArgs e)
        {
            OutLog("----- ceed get (on/off) -----");

            UInt32 ceid = get_id();
            String msg;
            if (obj_info.enabled == true) msg = "    ON";
            else msg = "    OFF";
            OutLog(msg);
        }

        private void btnGetRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- Link RPID -----");
            // cbOrder's index 0 to 15 is the position in the CEID's linked-report list.
            int i = cbOrder.SelectedIndex;
            UInt32 ceid = get_id();

            // Positions at or beyond rp_count have no link, e.g. order 2 on a CEID with 2 links is
            // rejected.
            if (i >= obj_info.rp_count)
            {
                OutLog("  !! order " + i + " - rpid not exists");
                return;
            }

            OutLog("  order-" + i + " rpid = "
                + obj_info.rpid_list[i].ToString().PadLeft(5) + " " + obj_info.rpname_list[i]);

        }

        private void getAllRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- All Link RPID -----");
            UInt32 ceid = get_id();
            OutLog("   rpcount = " + obj_info.rp_count);
            for (int i = 0; i < obj_info.rp_count; i++)
            {
                OutLog("  " + i + ".  rpid=" + obj_info.rpid_list[i].ToString().PadLeft(5) + " " + obj_info.rpname_list[i]);
            }
        }

        private void btnCount_Click(object sender, EventArgs e)
        {
            UInt32 ceid = get_id();
            OutLog("  rp_count = " + obj_info.rp_count);
        }

        private void btnGetContent_Click(object sender, EventArgs e)
        {
            UInt32 ceid = get_id();
            CYVADOR.TCE_INFO obj_ce = new CYVADOR.TCE_INFO(ceid);
            CYVADOR.TCE_CONTENT rspinfo = new CYVADOR.TCE_CONTENT();
            // ei 0 means the content was read; only then is it displayed, and both objects are
            // disposed either way.
            int ei = rspinfo.get_content(obj_ce, ref rspinfo);
            OutLog("  get_content() ei=" + ei);
            if (ei == 0) disp_ce_info.disp_TCE_CONTENT(rspinfo);

            rspinfo.Dispose();
            obj_ce.Dispose();
        }

        private void btnS2F37_Click(object sender, EventArgs e)
        {
            Boolean enable = ((cbOnOff.SelectedIndex == 0) ? (false) : (true));
            int i = cbTarget.SelectedIndex;
            // Target index 0 ("個別") sends one CEID, the selected one; index 1 ("全部") sends count 0
            // with no id_list.
            int count = (i == 0) ? (1) : (0);
            CYVADOR.TEDER_INFO d_info = new TEDER_INFO();
            d_info.ceed = enable;
            d_info.count = count;
            if (count > 0)
            {
                d_info.id_list = new uint[1];
                d_info.id_list[0] = id_list[cbId.SelectedIndex];
            }

            CYVADOR.class_SendS2F37 send = new CYVADOR.class_SendS2F37();

            int ei;
            // Mode 0 sends asynchronously with tag 237, which the callback logs as upara; any
            // other mode blocks and returns erack by ref.
            if (fm.get_send_mode() == 0)
            {
                ei = send.SendS2F37(d_info, cback_s2f37, 237);
            }
            else
            {
                ei = send.SendS2F37_wait(d_info, ref erack);
                OutLog("  S2F37 send_wait() ei=" + ei);
                if (ei == 0)
                {
                    OutLog("    erack = " + erack);
                }
            }
        }
        /// <summary>
        /// Logs the result of an asynchronous S2F37; erack is logged only on end_status 0, and this
        /// parameter shadows the erack field.
        /// </summary>
        static int callback_S2F37(int end_status, int erack, UInt32 upara)
        {
            DshLog.log("  ! send_class send_S2F37 Callback() end_status = " + end_status + "\n");
            DshLog.log("    upara = " + upara + "\n");
            if (end_status == 0)
            {
                DshLog.log("    erack   = " + erack);
            }
            return (0);
        }
        /// <summary>
        /// Kept in a static field so one delegate instance is reused for every send and stays
        /// reachable while a reply is pending.
        /// </summary>
        static class_CALLBACK.callback_S2F38 cback_s2f37 = new CYVADOR.class_CALLBACK.callback_S2F38(callback_S2F37);

        /// <summary>
        /// S6F15
        /// </summary>
        TCE_CONTENT rspinfo;
        private void btnS6F15_Click(object sender, EventArgs e)
        {
            // In wait mode this object receives the reply and is disposed here; in callback mode
            // the callback disposes its own instance.
            rspinfo = new TCE_CONTENT();
            CYVADOR.class_SendS6F15 send = new class_SendS6F15();
            UInt32 ceid = id_list[cbId.SelectedIndex];
            int ei;

            if (fm.get_send_mode() == 0)
            {
                ei = send.SendS6F15(ceid, cback_s6f15, 615);
            }
            else
            {
                ei = send.SendS6F15_wait(ceid, ref rspinfo);
                OutLog("  S6F15 send_wait() ei = " + ei);
                if (ei == 0)
                {
                    disp_ce_info.disp_TCE_CONTENT(rspinfo);
                }
                rspinfo.Dispose();
            }
        }
        /// <summary>
        /// Displays the received content only on end_status 0 but disposes it in every case.
        /// </summary>
        static int callback_S6F15(int end_status, TCE_CONTENT rspinfo, UInt32 upara)
        {
            DshLog.log("  ! send_class send_S6F15 Callback() end_status = " + end_status + "\n");
            DshLog.log("    upara = " + upara + "\n");
            if (end_status == 0)
            {
                disp_ce_info.disp_TCE_CONTENT(rspinfo);
            }
            rspinfo.Dispose();
            return (0);
        }
        static class_CALLBACK.callback_S6F16 cback_s6f15 = new CYVADOR.class_CALLBACK.callback_S6F16(callback_S6F15);

        /// <summary>
        /// Starts a new link list: empties cee_list, reads the target CEID count and enters state
        /// 1. Convert.ToInt32 throws on non-numeric text.
        /// </summary>
        private void btnInit_Click(object sender, EventArgs e)
        {
            cee_list.ce_list = new CYVADOR.TCE_LINK[0];
            ce_count = Convert.ToInt32(txtCount.Text);
            cee_list.count = 0;
            r_count = 0;
            cbOrderP.SelectedIndex = 0;
            set_flag = 1;
        }

        /// <summary>
        /// Begins one entry for the selected CEID; needs state 1 and fewer finished entries than
        /// ce_count.
        /// </summary>
        private void btnInitLink_Click(object sender, EventArgs e)
        {
            if (set_flag != 1)
            {
                OutLog(" !! do ceid list reset");
                return;
            }
            if (cee_list.count >= ce_count)
            {
                OutLog(" RPをﾘﾝｸできません。");
                return;
            }

            r_count = Convert.ToInt32(txtRpidCount.Text);

            UInt32 ceid = id_list[cbId.SelectedIndex];
            // The entry is appended at index count, but count is increased only when the entry is
            // finished, so count always equals the number of finished entries.
            Array.Resize(ref cee_list.ce_list, cee_list.count + 1);
            cee_list.ce_list[cee_list.count] = new TCE_LINK();
            cee_list.ce_list[cee_list.count].ceid = ceid;

            if (r_count == 0)
            {
                // 送信ﾘﾝｸ情報数=0 でも OK
                cee_list.count++;
                set_flag = 3;
            }
            else
            {
                // Entry waits for r_count RPIDs with an empty list; btnAddRpid fills it.
                set_flag = 2;
                int n = cee_list.count;
                cee_list.ce_list[n].rp_list = new uint[0];
                cee_list.ce_list[n].rp_count = 0;
            }
            cbOrderP.SelectedIndex = 0;
            lstRpid.Items.Clear();
        }

        /// <summary>
        /// Applies the selected RPID to the entry being built (index count) and lists its name;
        /// needs state 2.
        /// </summary>
        private void btnAddRpid_Click(object sender, EventArgs e)
        {
            if (set_flag != 2)
            {
                OutLog("  !! do Link init");
                return;
            }

            int n = cee_list.count;
            UInt32 rpid = rpid_list[cbRpId.SelectedIndex];

            cee_list.ce_list[n].rpid += rpid;
            lstRpid.Items.Add(cbRpId.Text);

            // Example with ce_count 2 and r_count 1: once the first entry's rp_count reaches 1,
            // count becomes 1, below 2, so state returns to 1 for the next CEID; after the second
            // finishes, count 2 gives state 3.
            if (cee_list.ce_list[n].rp_count >= r_count)
            {
                cee_list.count++;
                if (cee_list.count >= ce_count)
                {
                    set_flag = 3;
                }
                else
                {
                    r_count = 0;
                    cbOrderP.SelectedIndex = 0;
                    set_flag = 1;
                }
            }
            else
            {
                cbOrderP.SelectedIndex = r_count;
            }
        }

        static class_CALLBACK.callback_ack cback_s2f35 = new CYVADOR.class_CALLBACK.callback_ack(callback_S2F35);
        /// <summary>
        /// Static because callback_S2F35 is static and must pass the same list to update_rp_link.
        /// </summary>
        static TCE_LIST cee_list = new TCE_LIST();   // Link Event Report 情報
        int lrack = 0;

        /// <summary>
        /// Sends the list built in cee_list; only state 3 is accepted.
        /// </summary>
        private void btnS2F35_Click(object sender, EventArgs e)
        {
            if (set_flag != 3)
            {
                OutLog("  !! not set all yet");
                return;
            }

            class_s2f35 = new CYVADOR.class_SendS2F35();

            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = class_s2f35.SendS2F35(cee_list, cback_s2f35, 235);
                OutLog("  send_class.send_S2F35() ei = " + ei);
            }
            else
            {
                // In wait mode the engine links are updated whenever ei is 0, whatever lrack
                // holds.
                ei = class_s2f35.SendS2F35_wait(cee_list, ref lrack);
                OutLog("  S2F35 send_wait() ei = " + ei);
                OutLog("    lrack = " + lrack);
                if (ei == 0)
                {
                    EngAPI.M_CE.update_rp_link(cee_list);
                }
            }
        }

        static int callback_S2F35(int end_status, int lrack, UInt32 upara)
        {
            DshLog.log("  ! send_class send_S2F35 Callback() end_status = " + end_status + "\n");
            DshLog.log("    upara = " + upara + "\n");
            if (end_status == 0)
            {
                DshLog.log("    lrack   = " + lrack);
                // In callback mode the local links are updated only when the send ended normally
                // and lrack is 0, and not after the send-all (upara 0), which resent the links held.
                if (lrack == 0 && upara == 235)
                {
                    EngAPI.M_CE.update_rp_link(cee_list);
                }
            }
            return (0);
        }

        /// <summary>
        /// Sends the links the engine already holds for every CEID in id_list, in one message with
        /// tag 0; cee_list and set_flag are left untouched.
        /// </summary>
        private void btnS2F35AllSend_Click(object sender, EventArgs e)
        {
            TCE_LIST c_list = new TCE_LIST();
            c_list.ce_list = new TCE_LINK[0];

            class_s2f35 = new class_SendS2F35();

            for (int i = 0; i < id_count; i++)
            {
                Array.Resize(ref c_list.ce_list, i + 1);
                c_list.ce_list[i] = new TCE_LINK();
                c_list.ce_list[i].ceid = id_list[i];

                TCE_INFO ce_info = new TCE_INFO(id_list[i]);
                // Copies each CEID's current rp_count and RPIDs, so a CEID with no links is sent
                // with an empty list.
                c_list.ce_list[i].rp_count = ce_info.rp_count;
                c_list.ce_list[i].rp_list = new uint[ce_info.rp_count];
                for (int n = 0; n < ce_info.rp_count; n++)
                {
                    c_list.ce_list[i].rp_list[n] = ce_info.rpid_list[n];
                }
                ce_info.Dispose();
            }

            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = class_s2f35.SendS2F35(c_list, cback_s2f35, 0);
                OutLog("  send_class.send_S2F35() ei = " + ei);
            }
            else
            {
                // The wait result is only logged; update_rp_link is not called, since the list
                // came from the engine.
                ei = class_s2f35.SendS2F35_wait(c_list, ref lrack);
                OutLog("  S2F35 send_wait() ei = " + ei);
                OutLog("    lrack = " + lrack);
            }
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }


        // S6F11

        private void btnNEvent_Click(object sender, EventArgs e)
        {
            UInt32 ceid = id_list[cbId.SelectedIndex];
            // Mode 1 runs the blocking send on a new thread so the UI stays responsive; any other
            // mode sends asynchronously with tag 611.
            if (fm.get_send_mode() == 1)
            {
                Thread thread1 = new Thread(new ParameterizedThreadStart(s6f11_thread));
                thread1.Start(ceid);
            }
            else
            {
                CYVADOR.class_SendS6F11 send = new class_SendS6F11();
                int ei = send.SendS6F11(ceid, cback_s6f11, 611);

                OutLog("  send_s6f11() ceid  = " + ceid + "  " + name_list[cbId.SelectedIndex]);
                OutLog("    ei = " + ei);
            }
        }

        static class_CALLBACK.callback_S6F12 cback_s6f11 = new CYVADOR.class_CALLBACK.callback_S6F12(callback_S6F11);
        /// <summary>
        /// s6f11_loop_flag is 1 while continuous sending runs; s6f11_end_flag is 1 when no send
        /// issued by the timer is still in progress; s6f11_count counts normally ended sends.
        /// </summary>
        static int s6f11_loop_flag = 0;
        static int s6f11_end_flag = 0;
        static int s6f11_count = 0;

        /// <summary>
        /// Runs off the UI thread; the boxed CEID comes from btnNEvent_Click.
        /// </summary>
        private void s6f11_thread(object para)
        {
            UInt32 ceid = Convert.ToUInt32(para);

            TCE_INFO obj_ce = new TCE_INFO(ceid);
            CYVADOR.class_SendS6F11 send = new class_SendS6F11();
            int rack = 0;
            int ei = send.SendS6F11_wait(ceid, ref rack);

            OutLog("  S6F11 send_wait() ceid =" + ceid + "  " + obj_ce.name);
            OutLog("    ei = " + ei);

            // 個数をメッセージで表示
            if (ei == 0)
            {
                s6f11_count++;
                // SendMessage blocks until WndProc on the UI thread has written the count into
                // txtS6F11Count.
                WinAPI.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0);
                // ｲﾍﾞﾝﾄ内容表示
                if (formMain.fm.get_ce_disp_mode() == 1)
                {
                    TCE_CONTENT ce_info = new TCE_CONTENT();
                    ei = ce_info.get_content(obj_ce, ref ce_info);
                    if (ei == 0) disp_ce_info.disp_TCE_CONTENT(ce_info);
                    ce_info.Dispose();
                }
            }
            // Set whether or not the send succeeded, so a failed send does not stop the timer from
            // issuing the next one.
            s6f11_end_flag = 1;
            obj_ce.Dispose();
        }

        //-------------------------------------
        static int callback_S6F11(int end_status, int ack, UInt32 ceid, UInt32 upara)
        {

            // Callback counterpart of s6f11_thread: counts and displays on end_status 0 and always
            // marks the send finished.
            DshLog.log("  ! SendS6F11 Callback() end_status = " + end_status + "\n");
            CYVADOR.TCE_INFO obj_ce = new CYVADOR.TCE_INFO(ceid);
            DshLog.log("    ceid = " + ceid + "  " + obj_ce.name + "\n");
            if (end_status == 0)
            {
                s6f11_count++;
                WinAPI.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0);
                // ｲﾍﾞﾝﾄ内容表示
                if (formMain.fm.get_ce_disp_mode() == 1)
                {
                    TCE_CONTENT ce_info = new TCE_CONTENT();
                    int ei = ce_info.get_content(obj_ce, ref ce_info);
                    if (ei == 0) disp_ce_info.disp_TCE_CONTENT(ce_info);
                    ce_info.Dispose();
                }
            }
            DshLog.log("\n");
            s6f11_end_flag = 1;
            obj_ce.Dispose();
            return (0);
        }

        // main からMSG受け
        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            //ハンドルされていないメッセージを受け取った時に呼び出される
            switch (m.Msg)
            {
                // Advances the selection on request from the main form and publishes the new CEID
                // and name through next_ceid and next_ce_name.
                case wm_msg.WM_bump_ceid_index:
                    bump_ceid_index();
                    next_ceid = id_list[cbId.SelectedIndex];
                    next_ce_name = name_list[cbId.SelectedIndex];
                    break;
                case wm_msg.WM_s6f11_count:
                    txtS6F11Count.Text = s6f11_count.ToString();
                    break;
                case 3009:      // the table form closed (formDgv)
                    btnShowDgv.Enabled = true; f_dgv = null;
                    break;
            }

            // Always passed on so every other message gets default handling.
            base.WndProc(ref m);
        }
        public UInt32 next_ceid;
        public string next_ce_name;

        /// <summary>
        /// Moves to the next CEID, wrapping: with id_count 3, index 2 goes to 0.
        /// </summary>
        public void bump_ceid_index()
        {
            if (cbId.SelectedIndex < (id_count - 1))
            {
                cbId.SelectedIndex++;
            }
            else cbId.SelectedIndex = 0;
        }

        static IntPtr h_ce;
        /// <summary>
        /// Toggles continuous S6F11: a second press stops the timer and restores the button text.
        /// </summary>
        private void btnContS6F11_Click(object sender, EventArgs e)
        {
            if (s6f11_loop_flag == 1)
            {     // 連続送信中 => stop
                timer1.Enabled = false;
                s6f11_loop_flag = 0;
                btnContS6F11.Text = "連続送信開始";
            }
            else
            {

                s6f11_count = 0;
                txtS6F11Count.Text = s6f11_count.ToString();

                btnContS6F11.Text = "連続送信停止";
                s6f11_loop_flag = 1;
                // Setting end_flag to 1 lets the first tick send at once instead of waiting for a
                // completion.
                s6f11_end_flag = 1;

                // The interval items carry leading spaces, e.g. "   40", so they are trimmed
                // before conversion to milliseconds.
                int interval = Convert.ToInt32(cbInterval.Text.Trim());
                timer1.Interval = interval;
                timer1.Enabled = true;
            }
        }        

        /// <summary>
        /// Sends the next S6F11 only when the previous one has finished, so at most one
        /// timer-driven send is in progress.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            if (s6f11_end_flag == 1 && s6f11_loop_flag == 1)
            {
                s6f11_end_flag = 0;

                // In "ID order" mode the index moves forward and wraps to 0 after the last CEID;
                // in "fixed ID" mode it stays where it is.
                if (cbFixed.SelectedIndex == 0 && cbId.SelectedIndex >= (id_count - 1))
                {
                    cbId.SelectedIndex = 0; 
                }
                else
                {
                    if (cbFixed.SelectedIndex == 0)
                    {
                        cbId.SelectedIndex++;   // id順送り
                    }
                }

                // リミットチェック
                int limit = Convert.ToInt32(txtLimit.Text.Trim());
                // Limit 0 means no limit; otherwise, when the count equals the limit, calling the
                // start/stop handler with loop_flag 1 stops sending. Example: limit 5 stops on the
                // tick after the fifth normal end.
                if (limit > 0 && limit == s6f11_count)
                {
                    btnContS6F11_Click(sender, e);
                }
                else
                {
                    UInt32 ceid = id_list[cbId.SelectedIndex];

                    // btnNEvent_Click chooses thread or callback by send mode, as for a manual
                    // press.
                    btnNEvent_Click(sender, e);
                }

            }            
        }

        /// <summary>
        /// Opens the table form for collection events and disables this button until that form
        /// reports closing with message 3009.
        /// </summary>
        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_CE);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        /// <summary>
        /// Sets close_flag on the table form if one is open.
        /// </summary>
        private void post_closing()
        {
            if (f_dgv != null) f_dgv.close_flag = 1;
        }
    }
}
