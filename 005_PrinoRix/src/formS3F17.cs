/*
 * Builds a carrier action request from an action name, a carrier ID and a port, plus a chosen
 * number of attributes added one at a time, and sends it either with a completion callback or by
 * waiting for the reply, as the main form's send mode selects. Init must run first: it creates the
 * info object and sets how many attributes Add will accept, and Send refuses to run until Init has
 * set cact_info_flag. Continuous sending runs on the timer, which calls Send only while ready_flag
 * is 1. Each completed send sets ready_flag back to 1, whether it succeeded or failed and whether
 * it waited or used the callback. Static fields are shared between the instance and the static
 * callback, which has no form instance and reaches the window through h_this and a window message.
 */
using System;
using System.Windows.Forms;
using System.Security.Permissions;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// S3F17 Carrier Action Request (host): build the action and its attributes, send once or
    /// repeatedly.
    /// </summary>
    public partial class formS3F17 : Form
    {
        /// <summary>
        /// Upper bound for carrier IDs fetched by setup_list; carid_list is sized to it.
        /// </summary>
        const int MAX_ID = 256;

        /// <summary>
        /// Number of valid entries at the front of carid_list, as returned by get_id_list.
        /// </summary>
        int carid_count;
        string[] carid_list = new string[MAX_ID];

        TCACT_INFO obj_info = new TCACT_INFO();     // 開始指示
        /// <summary>
        /// Starts at 0, so Send only logs until Init has run at least once.
        /// </summary>
        int cact_info_flag;

        /// <summary>
        /// Static so the static callback, which has no form instance, can post WM_s3f17count to
        /// this window.
        /// </summary>
        private static IntPtr h_this;
        /// <summary>
        /// next_attr counts attributes added since the last Init; attr_count is the target taken
        /// from cbAttrCount at Init.
        /// </summary>
        int next_attr = 0;
        int attr_count = 0;

        private static class_CALLBACK.callback_S3F18 cback_s3f17 = new class_CALLBACK.callback_S3F18(callback_s3f17);

        public formS3F17()
        {
            InitializeComponent();
        }

        private static void OutLog(string str)
        {
            DshLog.log(str);
            formMain.fm.CrLf();
        }

        private void formS3F17_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            // Places this form at the top of the screen, just to the right of the main form.
            this.Left = formMain.fm.Left + formMain.fm.Width;
            h_this = this.Handle;

            // コンボボックス初期化
            setup_list();
            cbAction.Items.Clear();
            cbAction.Items.AddRange(new object[] { "Bind", "CancelBind", "CancelCarrier", "CancelCarrierAtPort",
                "CancelCarrierNotification", "CancelCarrierOu", "CarrierIn", "CarrierNotification", "CarrierOut",
                "CarrierReCreate", "CarrierRelease", "ProceedWithCarrier" });
            cbAction.SelectedIndex = 0;
            cbAttrId.Items.Clear();
            cbAttrId.Items.AddRange(new object[] { "ObjType", "ObjId", "Capacity", "CarrierAccessingStatus",
                "CarrierIDStatus", "ContentMap", "LocationID", "SlotMap", "SlotMapStatus", "SubStrateCount", "Usage" });
            cbAttrId.SelectedIndex = 0;
            lstAttr.Items.Clear();

            // ---- Content 設定用 ---- (25 entries each; the last one twice)
            cbMid.Items.Clear();
            cbSubstId.Items.Clear();
            // For i = 25, n is 24, so both index 23 and index 24 hold "MID-0024" and "SUBST-0024".
            for (int i = 1; i <= 25; i++)
            {
                int n = i < 25 ? i : 24;
                cbMid.Items.Add("MID-" + n.ToString("D4"));
                cbSubstId.Items.Add("SUBST-" + n.ToString("D4"));
            }
            cbMid.SelectedIndex = 0;
            cbSubstId.SelectedIndex = 0;

            // Index 2 gives attr_count = 3 when Init runs.
            cbAttrCount.SelectedIndex = 2;      // Capacity,Objtype2個を自動クリア
            cbPort.SelectedIndex = 0;
            cbInterval.SelectedIndex = 4;       // 連続送信間隔 1000 ms
        }

        private void formS3F17_FormClosing(object sender, FormClosingEventArgs e)
        {
            obj_info.Dispose();
            // Releases the form's entry in class_formid and re-enables the main form's S3F17
            // button.
            class_formid.fS3F17 = null;
            formMain.fm.btnS3F17.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_S3F17);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        // Carrier info 更新
        private void setup_list()
        {
            // get_id_list fills carid_list up to MAX_ID entries and returns how many it wrote.
            carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID);
            cbCarId.Items.Clear();
            // With no carriers the text stays "----", and Init then uses that text as the carrier ID.
            cbCarId.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++) cbCarId.Items.Add(carid_list[i]);
                cbCarId.SelectedIndex = 0;
            }
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }

        // CARRIER ACTION INFO 作成
        private void btnInit_Click(object sender, EventArgs e)
        {
            // Ports are numbered from 1: "Port-1" at index 0 becomes 1.
            int port = cbPort.SelectedIndex + 1;
            // Index 0 means one attribute, so Add accepts SelectedIndex + 1 attributes.
            attr_count = cbAttrCount.SelectedIndex + 1;
            next_attr = 0;

            // A fresh info object replaces the old one, dropping all attributes added so far.
            obj_info.Dispose();
            // Action and carrier ID come from the combo text, so typed text is used as it is.
            obj_info = new TCACT_INFO(cbAction.Text, cbCarId.Text, port);
            lstAttr.Items.Clear();
            cact_info_flag = 1;

            OutLog("BtnInit - next_attr=" + next_attr.ToString() + " attr_count=" + attr_count.ToString());
        }

        // #### Attr 追加
        private void btnAdd_Click(object sender, EventArgs e)
        {
            OutLog("BtnAdd - next_attr=" + next_attr.ToString() + " attr_count=" + attr_count.ToString());
            // Once the target count is reached, further Adds only log, and a new Init is needed to
            // start over.
            if (next_attr >= attr_count)
            {
                OutLog("  !! all attr set already");
                return;
            }

            int index = cbAttrId.SelectedIndex;
            // Both count boxes are parsed on every Add, whatever attribute is chosen;
            // Convert.ToInt32 throws on text that is not a number.
            int cap = Convert.ToInt32(txtSlotCount.Text);
            int slot_count = cap;
            int subst_count = Convert.ToInt32(txtSubstCount.Text);

            TCACT_ATTR attr = new TCACT_ATTR();
            attr.attrid = cbAttrId.Text;
            attr.attr_index = index;

            // Case numbers follow the order of the cbAttrId items.
            switch (index)
            {
                // ObjType always gets the fixed string "Objtype".
                case class_CACT_TAB.CA_ObjType: attr.objtype = "Objtype"; break;
                case class_CACT_TAB.CA_ObjId: attr.objid = cbCarId.Text; break;
                case class_CACT_TAB.CA_Capacity: attr.capacity = cap; break;
                case class_CACT_TAB.CA_CarrierAccessingStatus: attr.car_access_status = Convert.ToInt32(txtAccStatus.Text); break;
                case class_CACT_TAB.CA_CarrierIDStatus: attr.id_status = Convert.ToInt32(txtIdStatus.Text); break;
                case class_CACT_TAB.CA_ContentMap:
                    attr.content_map = new TCACT_CONTENT();
                    // A SubstCount above 25 throws ArgumentOutOfRangeException.
                    for (int i = 0; i < subst_count; i++)
                        attr.content_map.add_content(cbMid.Items[i].ToString(), cbSubstId.Items[i].ToString());
                    break;
                case class_CACT_TAB.CA_LocationID: attr.location = txtLocation.Text; break;
                case class_CACT_TAB.CA_SlotMap:
                    attr.slot_map = new TCACT_SLOT_INFO();
                    // Adds 1 through slot_count to slot in turn; with a slot count of 3, the
                    // values 1, 2 and 3 are added.
                    for (int i = 0; i < slot_count; i++) attr.slot_map.slot += i + 1;
                    break;
                case class_CACT_TAB.CA_SlotMapStatus: attr.map_status = Convert.ToInt32(txtMapStatus.Text); break;
                case class_CACT_TAB.CA_SubStrateCount: attr.subst_count = Convert.ToInt32(txtSubstCount.Text); break;
                case class_CACT_TAB.CA_Usage: attr.usage = txtUsage.Text; break;
                // An index that matches no case logs and adds nothing, so next_attr is not
                // advanced.
                default:
                    OutLog(" !! attr error ");
                    return;
            }

            // next_attr is advanced only after the attribute has reached both obj_info and the
            // display list.
            obj_info.add_attr(attr);
            lstAttr.Items.Add(cbAttrId.Text);
            next_attr++;
        }

        private void btnSetAll_Click(object sender, EventArgs e)
        {
            // 11 attributes, one of each attribute ID in list order.
            cbAttrCount.SelectedIndex = 10;
            btnInit_Click(sender, e);
            for (int i = 0; i <= 10; i++)
            {
                // Each Add reads the current text boxes, so all attributes share the values shown
                // on screen.
                cbAttrId.SelectedIndex = i;
                btnAdd_Click(sender, e);
            }
        }

        /// <summary>
        /// Reply holder for wait mode; replaced on every Send.
        /// </summary>
        private TCACT_ERR_INFO rsp_info;

        private void btnSend_Click(object sender, EventArgs e)
        {
            int ei;
            if (cact_info_flag != 1)
            {
                OutLog(" !! no data setting");
                // In continuous mode this re-arms the flag, so the next tick tries again.
                if (cont_flag == 1) ready_flag = 1;
                return;
            }
            rsp_info = new TCACT_ERR_INFO();

            // 内容表示
            disp_car_act_info.disp_class_CARdAction(obj_info);

            class_SendS3F17 s3f17_info = new class_SendS3F17();
            // Mode 0 sends with the callback; on success ready_flag is re-armed by the callback,
            // not here.
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s3f17_info.SendS3F17(obj_info, cback_s3f17, 317);
                OutLog("  s3f17_info.send_s3f17() ei = " + ei.ToString());
                if (ei != 0 && cont_flag == 1) ready_flag = 1;
            }
            else
            {
                // Wait mode returns with the reply filled in, so the flag can be re-armed right
                // away.
                ei = s3f17_info.SendS3F17_wait(obj_info, ref rsp_info);
                OutLog("  S3F17 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    disp_port.disp_TCACT_ERR_INFO(rsp_info);
                }
                // Disposed whether or not the send succeeded.
                rsp_info.Dispose();
                if (cont_flag == 1) ready_flag = 1;
            }
            // Only the display list is cleared; obj_info keeps its attributes for the next send.
            lstAttr.Items.Clear();
        }

        // s3f17 送信後CALLBACK
        private static int callback_s3f17(int end_status, TCACT_ERR_INFO rsp_info, uint upara)
        {
            DshLog.log("  ! class_SendS3F17 Callback() end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {
                disp_port.disp_TCACT_ERR_INFO(rsp_info);
                // Only sends started while continuous mode is on are counted and re-armed.
                if (cont_flag == 1)
                {
                    send_count++;
                    // SendMessage runs WndProc on the form's window, which shows send_count in
                    // txtCount.
                    WinAPI.SendMessage(h_this, WM_s3f17count, 0, 0);
                    ready_flag = 1;
                }
            }
            // A failed send still re-arms continuous mode, so one error does not stop the loop.
            if (end_status != 0 && cont_flag == 1) ready_flag = 1;
            // The callback disposes the reply object it was given.
            rsp_info.Dispose();
            return 0;
        }

        #region s3f17 cont
        /// <summary>
        /// Window message number compared in WndProc; only the callback sends it, through h_this.
        /// </summary>
        private const int WM_s3f17count = 3000;
        /// <summary>
        /// Static so the static callback can read and set them.
        /// </summary>
        private static int ready_flag, cont_flag;
        private static int send_count;

        // s3f17連続送信
        private void btnCont_Click(object sender, EventArgs e)
        {
            // The button toggles continuous sending on and off.
            if (cont_flag == 0)
            {
                send_count = 0;
                txtCount.Text = send_count.ToString();
                cont_flag = 1;
                // The interval is read in milliseconds from the combo text; non-numeric text
                // throws.
                timer1.Interval = Convert.ToInt32(cbInterval.Text.Trim());
                timer1.Enabled = true;
                btnCont.Text = "S3F17送信停止";
                // Armed so that the first tick sends right away.
                ready_flag = 1;
            }
            else
            {
                // Clearing both flags stops further sends even if a reply arrives later.
                cont_flag = 0;
                ready_flag = 0;
                timer1.Enabled = false;
                btnCont.Text = "S3F17連続送信";
            }
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            // ready_flag is cleared before sending, so ticks that fire while a reply is still
            // outstanding send nothing.
            if (cont_flag == 1 && ready_flag == 1)
            {
                ready_flag = 0;
                btnSend_Click(sender, e);
            }
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_s3f17count)
            {
                // Runs on the UI thread, so the text box can be updated here.
                txtCount.Text = send_count.ToString();
                ready_flag = 1;
            }
            // All messages, including this one, still go to the base handler.
            base.WndProc(ref m);
        }
        #endregion
    }
}
