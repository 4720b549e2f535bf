/*
 * Lets an operator look at the report definitions held by the CYVADOR engine and build and send
 * S2F33 report definitions and S6F19 requests. setup_list loads the RPID and VID id/name lists
 * into cbId and cbVid, and the inspection buttons go through get_id, which fills obj_info for the
 * selected report before logging from it. Building an S2F33 list is a small state machine on
 * set_flag: btnInit or btnNewRpid starts it, btnInitLink opens a link, btnAddVid fills it, and
 * btnS2F33 sends only once every link is complete. A send either goes asynchronously to a static
 * callback or waits for the reply, depending on formMain's send mode. When the reply's drack is 0,
 * the static rp_list is passed to M_RP.update_v_link.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace PrinoRix
{
    public partial class formRP : Form
    {
  
        /// <summary>
        /// Sets the capacity of every id/name array and is passed as the maximum to the list calls.
        /// </summary>
        const int MAX_ID = 4096;
        public int eqid = 0;

        private formMain fm;
        /// <summary>
        /// Parallel to name_list and to cbId's items, which are added in the same order, so
        /// cbId.SelectedIndex indexes straight into id_list.
        /// </summary>
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];

        private int id_count = 0;

        /// <summary>
        /// Holds whatever M_RP.get wrote during the last get_id call; the name and link-VID buttons
        /// read it right after calling get_id.
        /// </summary>
        private CYVADOR.TRP_INFO obj_info = new CYVADOR.TRP_INFO();

        /// <summary>
        /// Parallel to vname_list and to cbVid's items, so cbVid.SelectedIndex picks the VID to
        /// link.
        /// </summary>
        private uint[] vid_list = new uint[MAX_ID];
        private string[] vname_list = new string[MAX_ID];

        private int vid_count = 0;

        /// <summary>
        /// RPID that btnInitLink stamps on each new link; set from the cbId selection by btnInit or
        /// from txtNewRpid by btnNewRpid.
        /// </summary>
        uint cur_rpid = 0;
        /// <summary>
        /// 1 after btnNewRpid; after a send it makes btnS2F33 select the last cbId entry instead of
        /// the previously selected one.
        /// </summary>
        int newid_flag = 0;
        /// <summary>
        /// Build state: 0 means nothing started, 1 means ready for a new link, 2 means collecting
        /// VIDs for the open link, and 3 means all rp_count links are complete and sending is
        /// allowed.
        /// </summary>
        int set_flag = 0;
        /// <summary>
        /// Number of links the list must reach, read from txtCount; v_count is the VID count for
        /// the open link.
        /// </summary>
        int rp_count = 0;
        int v_count = 0;
        int drack = 0;
        formDgv f_dgv = null;
        CYVADOR.TRP_CONTENT rspinfo;

        /// <summary>
        /// Static fields keep these delegates referenced while the type is loaded; rp_list is
        /// static because the static callback_S2F33 reads it.
        /// </summary>
        static CYVADOR.class_CALLBACK.callback_S6F20 cback_s6f19 = callback_S6F19;
        static CYVADOR.TRP_LIST rp_list = new CYVADOR.TRP_LIST();
        static CYVADOR.class_CALLBACK.callback_ack cback_s2f33 = callback_S2F33;

        public formRP()
        {
            InitializeComponent();
        }

        private void formRP_Load(object sender, EventArgs e)
        {

            fm = formMain.fm;
            this.Top = 0;
            // Places the form at the top of the screen, directly to the right of the main form.
            this.Left = formMain.fm.Left + formMain.fm.Width; // sbrvdat の上に重ならないように右側に表示

            // When ck_equip returns true, the S6F19 controls and the whole S2F33 group are
            // disabled, leaving only the read-only buttons.
            if (fm.ck_equip())
            {
                btnS6F19.Enabled = false;
                label3.Enabled = false;
                gbS2F33.Enabled = false;
            }

            this.cbOrder.SelectedIndex = 0;
            obj_info = new CYVADOR.TRP_INFO();
            setup_list();

            this.cbOrderP.SelectedIndex = 0;
        }

        private void formRP_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Clears the form registration, re-enables the main form's button and tells an open
            // grid form to close.
            class_formid.fRP = null;
            formMain.fm.btnRp.Enabled = true;
            post_closing();
            class_form_info.reset_form_info (class_form_info.FX_RP);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\r\n");
        }

        /// <summary>
        /// Rebuilds both combo boxes from fresh lists and selects the first entry of any list that
        /// is not empty, so any earlier selection is lost.
        /// </summary>
        private void setup_list()
        {
            id_count = CYVADOR.EngAPI.M_RP.get_id_name_list(id_list, name_list, MAX_ID);

            this.cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    this.cbId.Items.Add(name_list[i]);
                }
                this.cbId.SelectedIndex = 0;
            }

            vid_count = CYVADOR.class_V.get_id_name_list(vid_list, vname_list, MAX_ID);

            this.cbVid.Items.Clear();
            if (vid_count > 0)
            {
                for (int i = 0; i < vid_count; i++)
                {
                    this.cbVid.Items.Add(vname_list[i]);
                }
                this.cbVid.SelectedIndex = 0;
            }
            else
            {
                this.cbId.Text = "";;
            }
        }
        
        /// <summary>
        /// Returns 0 and blanks cbId when there are no reports; otherwise it clears obj_info and
        /// refills it for the selected RPID. The return code of M_RP.get is not checked, so
        /// obj_info holds whatever the call left.
        /// </summary>
        private uint get_id()
        {
            if (id_count == 0)
            {
                this.cbId.Text = "";
                return 0;
            }

            obj_info.clear();
            uint rpid = id_list[cbId.SelectedIndex];
            int res = CYVADOR.EngAPI.M_RP.get(rpid, ref obj_info);
 
            OutLog("** rpid = " + rpid + " " + name_list[cbId.SelectedIndex]);
            return rpid;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- RPID List -----");
            // Called only for its log line about the current selection; the list is then re-read
            // into the same arrays, and the local rp_count hides the field.
            uint rpid = get_id();

            int rp_count = CYVADOR.EngAPI.M_RP.get_id_name_list(id_list, name_list, MAX_ID);
            OutLog("      no. of Report = " + rp_count);
            for (int i = 0; i < rp_count; i++)
            {
                OutLog("   " + i.ToString().PadLeft(3) + ". = " +
                    id_list[i].ToString().PadLeft(5) + " " + name_list[i] + "\n");
            }
        }

        private void btnGetContent_Click(object sender, EventArgs e)
        {
            uint rpid = get_id();
            CYVADOR.TRP_CONTENT rspinfo = new CYVADOR.TRP_CONTENT(rpid);
            int ei = CYVADOR.EngAPI.M_RP.get_TRP_CONTENT (rpid, ref rspinfo);
            // A negative return code is treated as failure; zero or positive values display the
            // content.
            if (ei >= 0)
                disp_ce_info.disp_TRP_CONTENT(rspinfo);
            else
                OutLog("  !! get_content error");
        }
        
        private void btnName_Click(object sender, EventArgs e)
        {
            uint rpid = get_id();
            OutLog("    name = " + obj_info.name);
        }

        private void btnGetRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- Link VID -----");
            int order = this.cbOrder.SelectedIndex;
            uint rpid = get_id();

            // Order is a zero-based index into the report's linked VIDs; for example, order 3 with
            // v_count 2 is rejected.
            if (order >= obj_info.v_count)
            {
                OutLog("  !! order " + order + " - vid not exists");
                return;
            }

            OutLog("  order-" + order + " vid = " + obj_info.vid_list[order].ToString().PadLeft(5) + " " + obj_info.vname_list[order]);
        }

        private void getAllRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- All Link VID -----");
            uint rpid = get_id();

            OutLog("   vcount = " + obj_info.v_count);
            for (int i = 0; i < obj_info.v_count; i++)
            {
                OutLog("  " + i + ".  vid=" + obj_info.vid_list[i].ToString().PadLeft(5) + " " + obj_info.vname_list[i]);
            }
        }

        private void btnS6F19_Click(object sender, EventArgs e)
        {
            rspinfo = new CYVADOR.TRP_CONTENT();
            CYVADOR.class_SendS6F19 ss = new CYVADOR.class_SendS6F19();
            if (cbId.SelectedIndex < 0)
            {
                OutLog("  !! rpid not exists");
                return;
            }
            uint rpid = id_list[cbId.SelectedIndex];
            int ei;
            // Mode 0 sends asynchronously and the reply goes to callback_S6F19 with 619 as upara;
            // any other mode waits and shows the content only when ei is 0.
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = ss.SendS6F19(rpid, cback_s6f19, 619);
                OutLog("  s6f19_info.send() ei = " + ei);
            }
            else
            {
                ei = ss.SendS6F19_wait(rpid, ref rspinfo);
                OutLog("  S6F19 send_wait() ei = " + ei);
                if (ei == 0)
                {
                    disp_ce_info.disp_TRP_CONTENT(rspinfo);
                    rspinfo.Dispose();
                }
            }
        }

        /// <summary>
        /// Runs when the asynchronous S6F19 completes; rspinfo is disposed whatever end_status is,
        /// and is displayed only on status 0.
        /// </summary>
        static int callback_S6F19 (int end_status, CYVADOR.TRP_CONTENT rspinfo, uint upara)
        {
            DshLog.log("  ! send_class send_S6F19 Callback() end_status = " + end_status + "\n");
            DshLog.log("    upara = " + upara + "\n");
            if (end_status == 0)
            {
                disp_ce_info.disp_TRP_CONTENT(rspinfo);
            }
            rspinfo.Dispose();

            return (0);
        }

        private void btnNewRpid_Click(object sender, EventArgs e)
        {
            newid_flag = 1;
            cur_rpid = Convert.ToUInt32(this.txtNewRpid.Text);

            rp_count = Convert.ToInt32(txtCount.Text);

            // Keeps the same static TRP_LIST object but empties it, unlike btnInit, which replaces
            // the object.
            rp_list.count = 0;
            rp_list.rp_list = new CYVADOR.TRP_LINK[0];

            set_flag = 1;
            this.cbOrderP.SelectedIndex = 0;
        }

        private void btnInit_Click(object sender, EventArgs e)
        {
            newid_flag = 0;
            rp_count = Convert.ToInt32(txtCount.Text);
            
            set_flag = 1;

            rp_list = new CYVADOR.TRP_LIST();

            rp_list.rp_list = new CYVADOR.TRP_LINK[0];

            this.cbOrderP.SelectedIndex = 0;

            // Ties the list being built to the RPID chosen in cbId.
            cur_rpid = id_list[cbId.SelectedIndex];
        }

        private void btnInitLink_Click(object sender, EventArgs e)
        {
            if (set_flag == 0)
            {
                OutLog(" !! do rpid list reset");
                return;
            }

            v_count = Convert.ToInt32(txtVidCount.Text);

            // The new link goes at index rp_list.count, but count is raised only when the link is
            // full, so btnAddVid uses that same index to reach the open link.
            int rp_no = rp_list.count;
            System.Array.Resize(ref rp_list.rp_list, rp_no + 1);
            rp_list.rp_list[rp_no] = new CYVADOR.TRP_LINK();
            rp_list.rp_list[rp_no].rpid = cur_rpid;
            rp_list.rp_list[rp_no].count = 0;
            rp_list.rp_list[rp_no].vid_list = new uint[0];

            set_flag = 2;

            this.cbOrderP.SelectedIndex = 0;

            this.lstVid.Items.Clear();

            // A link with zero VIDs is complete at once. For example, with rp_count 2 and v_count
            // 0, two clicks take count to 2 and set_flag to 3.
            if (v_count == 0)
            {
                rp_list.count++;
                if (rp_list.count >= rp_count)
                {
                    set_flag = 3;
                }
                else
                {
                    set_flag = 1;
                    this.cbOrderP.SelectedIndex = 0;
                }
            }
        }

        private void btnAddVid_Click(object sender, EventArgs e)
        {
            if (set_flag != 2)
            {
                OutLog("  !! do Link init");
                return;
            }

            // Each click grows the open link's vid_list by one element. For example, with v_count
            // 2 the second click completes the link, raises rp_list.count, and moves to state 1,
            // or to state 3 once rp_count links exist.
            uint vid = vid_list[this.cbVid.SelectedIndex];
            int order = this.cbOrderP.SelectedIndex;
            int rp_no = rp_list.count;
            int v_no = rp_list.rp_list[rp_no].count;


            System.Array.Resize(ref rp_list.rp_list[rp_no].vid_list, v_no + 1);
            rp_list.rp_list[rp_no].vid_list[v_no] = vid;
            this.lstVid.Items.Add(this.cbVid.Text);
            rp_list.rp_list[rp_no].count++;

            if (rp_list.rp_list[rp_no].count >= v_count)
            {
                rp_list.count++;
                if (rp_list.count >= rp_count)
                {
                    set_flag = 3;
                }
                else
                {
                    this.cbOrderP.SelectedIndex = 0;
                    set_flag = 1;
                }
            }
            else
            {
            }
        }

        private void btnS2F33_Click(object sender, EventArgs e)
        {
            CYVADOR.class_SendS2F33 send_info = new CYVADOR.class_SendS2F33();

            int ei;
            // The index is saved before setup_list resets cbId to entry 0, so the selection can be
            // restored afterwards.
            int i = this.cbId.SelectedIndex;

            if (set_flag != 3)
            {
                OutLog("  !! not set all yet");
                return;
            }

            if (formMain.fm.get_send_mode() == 0)
            {
                ei = send_info.SendS2F33(rp_list, cback_s2f33, 233);

                OutLog("  send_class.send_S2F33() ei = " + ei);
            }
            else
            {
                // In wait mode the reply code arrives in drack, and only drack 0 passes rp_list to
                // M_RP.update_v_link; in mode 0 callback_S2F33 does the same.
                ei = send_info.SendS2F33_wait(rp_list, ref drack);
                OutLog("  S2F33 send_wait() ei = " + ei);
                if (ei == 0)
                {
                    OutLog("    drack = " + drack);
                    if (drack == 0)
                    {
                        CYVADOR.EngAPI.M_RP.update_v_link(rp_list);
                    }
                }
            }

            setup_list();
            if (newid_flag == 0)
            {
                cbId.SelectedIndex = i;
            }
            else
            {
                cbId.SelectedIndex = this.id_count - 1;
            }
        }

        /// <summary>
        /// Uses the static rp_list as it stands when the reply arrives, so a list rebuilt in the
        /// meantime is what gets passed to update_v_link.
        /// </summary>
        static int callback_S2F33(int end_status, int drack, uint upara)
        {
            DshLog.log("  ! send_class send_S2F33 Callback() end_status = " + end_status + "\n");
            DshLog.log("    upara = " + upara + "\n");

            if (end_status == 0)
            {
                DshLog.log("    drack   = " + drack);
                if (drack == 0)
                {
                    CYVADOR.EngAPI.M_RP.update_v_link(rp_list);
                }
            }

            return (0);
        }

        private void btnS2F33AllSend_Click(object sender, EventArgs e)
        {
            // RP_LISTをここで設定
            rp_list.clear ();
            // Rebuilds rp_list from the engine's current link data for every known RPID, copying
            // each VID list element by element. This path always sends asynchronously, whatever
            // the send mode.
            rp_list.count = this.id_count;
            rp_list.rp_list = new CYVADOR.TRP_LINK[id_count];
            for (int i = 0; i < id_count; i++)
            {
                CYVADOR.TRP_INFO rp_info = new CYVADOR.TRP_INFO(id_list[i]);
                
                rp_list.rp_list[i] = new CYVADOR.TRP_LINK();
                rp_list.rp_list[i].rpid = rp_info.rpid;
                rp_list.rp_list[i].count = rp_info.v_count;
                rp_list.rp_list[i].vid_list = new uint[rp_info.v_count];
                for (int j = 0; j < rp_info.v_count; j++)
                {
                    rp_list.rp_list[i].vid_list[j] = rp_info.vid_list[j];
                }
                
            }

            CYVADOR.class_SendS2F33 send_info = new CYVADOR.class_SendS2F33();
            int ei = send_info.SendS2F33(rp_list, cback_s2f33, 233);

            OutLog("  send_class.send_S2F33() ei = " + ei);
        }

        private void btnS2F33AllDel_Click(object sender, EventArgs e)
        {
            CYVADOR.class_SendS2F33 send_info = new CYVADOR.class_SendS2F33();
            // Sends an empty TRP_LIST and also makes it the static rp_list, so a drack-0 callback
            // passes the empty list to update_v_link.
            CYVADOR.TRP_LIST null_rp_list = new CYVADOR.TRP_LIST();
            rp_list = null_rp_list;

            int ei = send_info.SendS2F33(null_rp_list, cback_s2f33, 233);

            OutLog("  send_class.send_S2F33() ei = " + ei);
        }
        
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            int wparam = m.Msg;

            // When message number 3009 arrives, the grid button is re-enabled and the form's
            // reference to the grid form is dropped.
            if (wparam == 3009)
            {
                this.btnShowDgv.Enabled = true;
                f_dgv = null;
            }

            base.WndProc(ref m);
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            // The button stays disabled while the grid form is open, until message 3009 re-enables
            // it.
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_RP); // RP
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            // Only sets a flag on the grid form; the grid form is not closed directly here.
            if (f_dgv != null)
                f_dgv.close_flag = 1;
        }
    }
}
