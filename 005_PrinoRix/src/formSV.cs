/*
 * Lets the user inspect and change status variables held by the engine (EngAPI.M_SV), and send
 * S1F3 or S1F11 requests for a chosen list of ids. On load the id combo is filled from the
 * engine's id/name list. Most buttons call get_idx or get_id to reload sv_class for the selected
 * id, then log one attribute or write a value. btnAdd builds the static vid_list, and
 * make_vid_list copies it into each request. Responses are shown either inline in wait mode or
 * through static callbacks, which count them and post WM_s1fx_count to h_this. For repeated
 * sending, btnCont starts timer1 and WndProc re-arms ready_flag after each counted response.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// SV 装置状態変数: local SV access, and (host) S1F3 / S1F11 requests, once or repeated.
    /// </summary>
    public partial class formSV : Form
    {
        /// <summary>
        /// Taken from formMain.fm in formSV_Load. It is used to position this form and, on closing,
        /// to re-enable the main form's button.
        /// </summary>
        private formMain fm;

        /// <summary>
        /// The number of entries that get_id_name_list filled at load. MAX_ID is the capacity
        /// handed to the engine for both arrays.
        /// </summary>
        int id_count;
        const int MAX_ID = 4096;
        /// <summary>
        /// Parallel to name_list: entry i of each describes the same variable.
        /// </summary>
        uint[] id_list = new uint[MAX_ID];
        string[] name_list = new string[MAX_ID];
        /// <summary>
        /// The working copy of the variable being handled. get_id replaces it, and the list and
        /// array buttons re-read it in place with EngAPI.M_SV.get.
        /// </summary>
        TV_INFO sv_class = new TV_INFO();
        /// <summary>
        /// Sentinel returned by get_id when the engine marks the selected variable invalid.
        /// </summary>
        const uint UNDEFID = 0xFFFFFFFF;

        /// <summary>
        /// Shared selection list in the order the ids were added, which is the order they are sent.
        /// vid_count is the number of filled entries.
        /// </summary>
        private static int vid_count = 0;
        /// <summary>
        /// Static, like vid_count, so the selection belongs to the class rather than to one form
        /// instance.
        /// </summary>
        private static uint[] vid_list = new uint[4096];

        // callback fuction
        private static class_CALLBACK.callback_S1F4 cback_s1f3 = new class_CALLBACK.callback_S1F4(callback_S1F3);
        /// <summary>
        /// ready_flag 1 means the next repeated send may go. cont_flag 1 means repeated sending is on.
        /// send_count is the number of responses counted since the start.
        /// </summary>
        private static int ready_flag = 0;
        private static int cont_flag = 0;
        private static int send_count = 0;
        /// <summary>
        /// Both callback delegates live in static fields, so the delegate objects stay referenced
        /// while requests that use them are outstanding.
        /// </summary>
        private static class_CALLBACK.callback_S1F12 cback_s1f11 = new class_CALLBACK.callback_S1F12(callback_S1F11);

        /// <summary>
        /// Lets the static callbacks reach this form's window. formSV_Load sets it before anything
        /// can be sent.
        /// </summary>
        private static IntPtr h_this;

        public formSV()
        {
            InitializeComponent();
        }

        private void formSV_Load(object sender, EventArgs e)
        {
            // Must come before the Left calculation below, which reads the main form's position.
            fm = formMain.fm;
            // Set before any send can happen, because the static callbacks post their count
            // message to this handle.
            h_this = this.Handle;

            this.Top = 0;
            // Docks this form at the top of the screen, just right of the main form.
            this.Left = fm.Left + fm.Width;
            // When ck_equip() is true, the host-side request group is disabled.
            if (fm.ck_equip())
            {
                gbS1Fx.Enabled = false;
            }

            // Position i in cbId maps to id_list[i], which get_id and btnAdd rely on.
            id_count = EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_ID);
            // Cleared before filling, so that combo position i lines up with id_list[i].
            cbId.Items.Clear();
            if (0 < id_count)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                // Only done when ids exist. With an empty list nothing is selected, and get_id
                // would index id_list with -1.
                cbId.SelectedIndex = 0;
            }
            // Index 1 of cbInterval is "50", a 50 ms interval.
            cbSelMsg.SelectedIndex = 0;
            cbInterval.SelectedIndex = 1;

            // The same guard keeps refresh_val from running with no selection.
            if (0 < id_count) refresh_val();
        }

        private void formSV_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Releases the last TV_INFO read by get_id or by the list and array buttons.
            sv_class.Dispose();
            // Stops repeated sending so no tick fires against a closing form.
            timer1.Enabled = false;
            // Clearing the registry entry and re-enabling btnSv lets the main form open a new
            // instance.
            class_formid.fSV = null;
            fm.btnSv.Enabled = true;
            // Flags an open table form before this form goes away.
            post_closing();
            class_form_info.reset_form_info(class_form_info.FX_SV);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            // Appends the newline that DshLog.log lines need.
            DshLog.log(str + "\n");
        }

        private uint get_idx()
        {
            // Same as get_id, but it also logs the variable's name and id when it is valid.
            // UNDEFID is returned unchanged.
            uint idx = get_id();
            if (idx != UNDEFID)
            {
                OutLog("  vid : " + sv_class.name + " (" + sv_class.vid.ToString() + ")");
            }
            return idx;
        }

        /// <summary>
        /// Every button re-reads the selected variable, so sv_class always matches the current
        /// selection. The previous TV_INFO is disposed first.
        /// </summary>
        private uint get_id()
        {
            if (sv_class != null) sv_class.Dispose();
            sv_class = new TV_INFO();

            // The combo position selects the id, relying on the alignment made at load.
            uint id = id_list[cbId.SelectedIndex];
            // The engine fills the fresh TV_INFO by reference. Its valid field decides the result
            // below.
            EngAPI.M_SV.get(id, ref sv_class);
            if (sv_class.valid == false)
            {
                OutLog("!! svid invalid");
                return UNDEFID;
            }
            return id;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- SVID List -----");

            // Logs the currently selected variable first, then the full list.
            get_idx();
            // Re-reads into the same arrays that load filled, using its own count. The combo is
            // not rebuilt.
            int cnt = EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < cnt; i++)
            {
                // For example, i = 3, id 1001 and name X gives "     3. =  1001 X": the index is
                // padded to 3 characters and the id to 5.
                OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i].ToString().PadLeft(5) + " " + name_list[i] + "\r\n");
            }
        }

        private void btnGetAll_Click(object sender, EventArgs e)
        {
            get_idx();
            // Dumps every field of whatever get_idx left in sv_class.
            disp_v_info.disp_class_SV(sv_class);
        }

        private void btnGetName_Click(object sender, EventArgs e)
        {
            get_idx();
            // Stops here because an invalid read carries no usable name.
            if (sv_class.valid == false) return;
            OutLog("    vname = " + sv_class.name);
        }

        private void btnSetVal_Click(object sender, EventArgs e)
        {
            // Holds the selected id, or UNDEFID when the read failed. It is the id the engine
            // write below uses.
            uint idx_sts = get_idx();

            // The local copy checks the value first, and the engine is written only if that check
            // passes.
            IntPtr ptr = class_dsh_lib.StringToFormatData(txtVal.Text, sv_class.format);
            // Writing the local copy comes first. It returns a negative value when the converted
            // data is rejected.
            int sts = sv_class.set_value(ptr);
            if (sts < 0)
            {
                OutLog("  !! set error");
                // The buffer from StringToFormatData is CoTaskMem, so it is freed on this early
                // return as well as after the engine write.
                Marshal.FreeCoTaskMem(ptr);
                return;
            }
            // Reached only after the local copy accepted the same buffer.
            EngAPI.M_SV.set_value(idx_sts, ptr);
            OutLog("  set OK");
            Marshal.FreeCoTaskMem(ptr);
        }

        private void btnGetVal_Click(object sender, EventArgs e)
        {
            get_idx();

            string s = "";
            // Renders sv_class's value as text according to its format, into s.
            class_V_LIB.get_value_by_format(sv_class, ref s);
            OutLog(s);
            // A positive link_v_count means the value is a list made of other variables, whose ids
            // are in link_vid_list.
            if (0 < sv_class.link_v_count)
            {
                OutLog("      - LIST items - v count = " + sv_class.link_v_count.ToString());
                disp_v_info.disp_linked_var(sv_class.link_v_count, sv_class.link_vid_list, 0);
            }
        }

        private void btnGetNominal_Click(object sender, EventArgs e)
        {
            get_idx();
            // The nominal pointer is read using the variable's format and array size. The min and
            // max buttons below do the same.
            OutLog("    nominal = " + class_dsh_lib.ptr_to_string_by_format(sv_class.nominal, sv_class.format, sv_class.asize));
        }

        private void btnGetMin_Click(object sender, EventArgs e)
        {
            get_idx();
            OutLog("    min     = " + class_dsh_lib.ptr_to_string_by_format(sv_class.min, sv_class.format, sv_class.asize));
        }

        private void btnGetMax_Click(object sender, EventArgs e)
        {
            get_idx();
            OutLog("    max     = " + class_dsh_lib.ptr_to_string_by_format(sv_class.max, sv_class.format, sv_class.asize));
        }

        private void btnGetFormat_Click(object sender, EventArgs e)
        {
            get_idx();
            OutLog("    vname = " + sv_class.name);
            // HSMS.get_ic_name turns the numeric format code into its item-code name.
            OutLog("    fmt   = " + HSMS.get_ic_name(sv_class.format));
        }

        private void btnGetArraySize_Click(object sender, EventArgs e)
        {
            get_idx();
            OutLog("    size    = " + sv_class.asize.ToString());
        }

        private void btnCheckVal_Click(object sender, EventArgs e)
        {
            get_idx();

            // Text is converted with the selected variable's format, so the same text can compare
            // differently for different variables.
            IntPtr ptr = class_dsh_lib.StringToFormatData(txtVal.Text, sv_class.format);
            // check_value returns 0 for in range, -2 for below min and -3 for above max.
            int sts = sv_class.check_value(ptr);
            // Any other status falls to the id error message. The buffer is freed after every
            // branch.
            if (sts == 0) OutLog("        min >= val <= max");
            else if (sts == -2) OutLog("        min < val");
            else if (sts == -3) OutLog("        val > max");
            else OutLog("  !! id error");
            Marshal.FreeCoTaskMem(ptr);
        }

        private void btnGetUnits_Click(object sender, EventArgs e)
        {
            get_idx();
            OutLog("    units = " + sv_class.units);
        }

        private void btnReset_Click(object sender, EventArgs e)
        {
            // The list box and the count are reset together, so lstId rows keep matching vid_list
            // entries.
            lstId.Items.Clear();
            vid_count = 0;
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            // Adds a display row and an id in the same step. vid_count is the next free slot, so
            // the add order becomes the order the ids are sent.
            lstId.Items.Add(cbId.Text);
            vid_list[vid_count] = id_list[cbId.SelectedIndex];
            vid_count++;
        }

        /// <summary>
        /// Holds the wait-mode S1F3 response between the send and its display. It is disposed once
        /// shown.
        /// </summary>
        private TV_VALUE_LIST rsp_info103;

        /// <summary>
        /// The response callbacks send this message to h_this so the count is updated by WndProc
        /// on the form's own thread, never from inside the callback.
        /// </summary>
        private const int WM_s1fx_count = 3000;

        private TVID_LIST make_vid_list()
        {
            // Copies only the first vid_count ids into a new array, so later Add or Reset clicks
            // do not change a built message. With vid_count 0 the list is empty.
            TVID_LIST msg = new TVID_LIST();
            msg.count = vid_count;
            msg.id_list = new uint[vid_count];
            Array.Copy(vid_list, msg.id_list, vid_count);
            return msg;
        }

        private void btnS1f3_Click(object sender, EventArgs e)
        {
            int sts;
            TVID_LIST msg = make_vid_list();

            class_SendS1F3 send_class = new class_SendS1F3();
            // Mode 0 sends asynchronously and reports through cback_s1f3. The other mode waits and
            // shows the response here.
            if (formMain.fm.get_send_mode() == 0)
            {
                // In this mode the status only reports the send. Display and counting happen later
                // in callback_S1F3.
                sts = send_class.SendS1F3(msg, cback_s1f3, 13);
                OutLog("  send_class.send_S1F3() ei = " + sts.ToString());
            }
            else
            {
                rsp_info103 = new TV_VALUE_LIST();
                // The response is shown only when the status is 0.
                sts = send_class.SendS1F3_wait(msg, ref rsp_info103);
                OutLog("  S1F3 send_wait() ei = " + sts.ToString());
                if (sts == 0)
                {
                    disp_v_info.disp_TV_VALUE_LIST("----- SV value list -----", ref rsp_info103);
                    rsp_info103.Dispose();
                    // In wait mode the count is updated here, in the same way the callback does it
                    // in async mode. Any other status leaves ready_flag at 0, so timer ticks stop
                    // sending until repeated sending is stopped and restarted.
                    if (cont_flag == 1)
                    {
                        send_count++;
                        WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0);
                    }
                }
            }
        }

        /// <summary>
        /// Static because the static delegate points at it. It has no form instance, so it reaches
        /// the form only through h_this.
        /// </summary>
        private static int callback_S1F3(int end_status, TV_VALUE_LIST rsp_info, uint upara)
        {
            DshLog.log("  ! send_class send_S1F3 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            // rsp_info is displayed and disposed only on success.
            if (end_status == 0)
            {
                disp_v_info.disp_TV_VALUE_LIST("----- SV value list -----", ref rsp_info);
                rsp_info.Dispose();

                if (cont_flag == 1)
                {
                    send_count++;
                    WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0);
                }
            }
            // Returns 0 whatever end_status was.
            return 0;
        }

        private void btnS1F11_Click(object sender, EventArgs e)
        {
            int sts;
            TVID_LIST msg = make_vid_list();

            class_SendS1F11 send_class = new class_SendS1F11();
            // Created in both modes, but filled and disposed only in the wait branch.
            TSV_NAME_LIST v_list = new TSV_NAME_LIST();
            if (formMain.fm.get_send_mode() == 0)
            {
                sts = send_class.SendS1F11(msg, cback_s1f11, 111);
                OutLog("  send_class.send_S1F11() ei = " + sts.ToString());
            }
            else
            {
                // The wait-mode response lands in v_list and is shown only when the status is 0.
                sts = send_class.SendS1F11_wait(msg, ref v_list);
                OutLog("  S1F11 send_wait() ei = " + sts.ToString());
                if (sts == 0)
                {
                    disp_v_info.disp_TSV_NAME_LIST(v_list);
                    v_list.Dispose();
                    if (cont_flag == 1)
                    {
                        send_count++;
                        WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0);
                    }
                }
            }
        }

        /// <summary>
        /// Differs from callback_S1F3: v_list is disposed after every end_status, not only after
        /// success.
        /// </summary>
        private static int callback_S1F11(int end_status, TSV_NAME_LIST v_list, uint upara)
        {
            DshLog.log("  ! send_class send_S1F11 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_v_info.disp_TSV_NAME_LIST(v_list);
                if (cont_flag == 1)
                {
                    send_count++;
                    WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0);
                }
            }
            // Runs after the display, so the list is still alive while it is shown.
            v_list.Dispose();
            return 0;
        }

        /// <summary>
        /// Keeps at most one request in flight: ready_flag is cleared before sending and is set
        /// again only when a successful response is counted.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            // A tick while a response is pending does nothing, so a short interval does not pile
            // up requests.
            if (cont_flag == 1 && ready_flag == 1)
            {
                ready_flag = 0;
                // cbSelMsg index 0 chooses S1F3 and any other index chooses S1F11. The click
                // handlers are called directly with the timer's arguments.
                if (cbSelMsg.SelectedIndex == 0) btnS1f3_Click(sender, e);
                else btnS1F11_Click(sender, e);
            }
        }

        private void btnCont_Click(object sender, EventArgs e)
        {
            if (cont_flag == 0)
            {
                // The count restarts from 0 and is shown before the first request.
                send_count = 0;
                txtCount.Text = send_count.ToString();
                cont_flag = 1;
                // The combo text is taken as milliseconds. Convert.ToInt32 throws FormatException
                // if the text is not a number.
                timer1.Interval = Convert.ToInt32(cbInterval.Text.Trim());
                timer1.Enabled = true;
                btnCont.Text = "連続送信中 (停止で中断)";
                // Set last, so the first tick after one interval sends the first request.
                ready_flag = 1;
            }
            else
            {
                // With cont_flag back at 0, a response that arrives after stopping is shown but
                // not counted.
                cont_flag = 0;
                ready_flag = 0;
                timer1.Enabled = false;
                btnCont.Text = "連続送信開始";
            }
        }

        /// <summary>
        /// The override demands FullTrust from its callers.
        /// </summary>
        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // 3009: the table form closed (formDgv), so its button is enabled again.
            if (m.Msg == 3009)
            {
                // Clearing f_dgv means post_closing no longer flags a form that is already closed.
                btnShowDgv.Enabled = true;
                f_dgv = null;
            }
            else if (m.Msg == WM_s1fx_count)
            {
                // Runs on the form's thread. It shows the new count and sets ready_flag, so the
                // next tick may send.
                txtCount.Text = send_count.ToString();
                ready_flag = 1;
            }
            // Every message, including the two handled above, still goes to the base handler.
            base.WndProc(ref m);
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Each selection change reloads sv_class and the value box.
            refresh_val();
        }

        private void refresh_val()
        {
            // On an invalid read, txtVal keeps its previous text.
            if (get_id() == UNDEFID) return;
            // The scalar text conversion is given no array size, unlike the min, max and nominal
            // buttons.
            txtVal.Text = class_dsh_lib.ptr_to_string_by_format(sv_class.value, sv_class.format);
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            // A new table form opens in SV mode. Its button stays disabled until message 3009
            // reports that the form has closed.
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_SV);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            // close_flag is set only while a table form is still referenced.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }

        private void btnGetArrayVal_Click(object sender, EventArgs e)
        {
            get_idx();
            // Nothing further is tried on a variable whose read failed.
            if (sv_class.valid == false) return;
            // Formats 0 and 16 are rejected as list or ASCII, as the log text says.
            if (sv_class.format == HSMS.ICODE_L || sv_class.format == HSMS.ICODE_A)
            {
                OutLog("!! this variable : L or A , no operation");
                return;
            }
            // A zero value pointer means the variable holds no data yet.
            if (sv_class.value == IntPtr.Zero)
            {
                OutLog(" !! no data");
                return;
            }
            // Renders asize elements, unlike the scalar display in refresh_val.
            OutLog("    value = " + class_dsh_lib.FormatDataToString(sv_class.value, sv_class.asize, sv_class.format));
        }

        const int MAX_ARRAY_SIZE = 256;     // array max size
        /// <summary>
        /// Starts at 256 and becomes 100 after btnChangeSize. It sets how many elements
        /// btnSetArrayVal converts.
        /// </summary>
        int new_asize = MAX_ARRAY_SIZE;
        private formDgv f_dgv = null;
        int[] int4_list = new int[MAX_ARRAY_SIZE];

        private void btnSetArrayVal_Click(object sender, EventArgs e)
        {
            // Test data i + 5: int4_list[0] = 5 and int4_list[255] = 260.
            for (int i = 0; i < MAX_ARRAY_SIZE; i++) int4_list[i] = i + 5;
            // The test data is filled before the variable is read. Nothing is written if the read
            // is invalid.
            uint idx_sts = get_idx();
            if (sv_class.valid == false) return;

            // Each element is written in the variable's own format, a 0 byte after the last one.
            IntPtr ptr = class_dsh_lib.IntsToFormatData(int4_list, new_asize, sv_class.format);
            // As in btnSetVal, the engine is written only after the local copy accepts the buffer.
            // The buffer is freed on both paths.
            if (sv_class.set_value(ptr) < 0) OutLog("  !! set error");
            else
            {
                EngAPI.M_SV.set_value(idx_sts, ptr);
                OutLog("  set OK");
            }
            Marshal.FreeCoTaskMem(ptr);
        }

        private void btnChangeSize_Click(object sender, EventArgs e)
        {
            // Sets the size later used by the array-setting buttons.
            new_asize = 100;
            // Resizes whatever id is selected. new_asize was changed above regardless of the
            // result.
            uint idx_sts = get_idx();
            if (EngAPI.M_SV.resize_V_array(idx_sts, new_asize) < 0) OutLog("!! sv_class.resize_array() error");
        }

        private void btnChangeSizeZero_Click(object sender, EventArgs e)
        {
            uint idx_sts = get_idx();
            // Resizes the selected variable to zero elements. new_asize is left as it was.
            if (EngAPI.M_SV.resize_V_array(idx_sts, 0) < 0) OutLog("!! sv_class.resize_array_ZERO() error");
        }

        const int MAX_CEID = 512;
        /// <summary>
        /// An int array, because Marshal.Copy below copies from int[] into the unmanaged block.
        /// </summary>
        private int[] ceid_list = new int[MAX_CEID];
        private uint[] ceidx_list = new uint[MAX_CEID];
        private string[] ce_name_list = new string[MAX_CEID];

        private void btnSetupEventEnabled_Click(object sender, EventArgs e)
        {
            // Collects the enabled CEIDs in the order returned.
            int ceid_count = EngAPI.M_CE.get_id_name_list(ceidx_list, ce_name_list, MAX_CEID);
            int enabled_count = 0;
            for (int i = 0; i < ceid_count; i++)
            {
                // The enabled state is read one CEID at a time.
                TCE_INFO ce_info = EngAPI.M_CE.get_TCE_INFO(ceidx_list[i]);
                if (ce_info.enabled)
                {
                    // The uint id is cast to int to fit ceid_list. enabled_count is also the next
                    // free slot.
                    ceid_list[enabled_count] = (int)ceidx_list[i];
                    enabled_count++;
                }
            }

            // Uses sv_class.vid from the last read rather than the combo. Re-reading after the
            // resize makes sv_class match the new size before set_value.
            EngAPI.M_SV.resize_V_array(sv_class.vid, enabled_count);
            EngAPI.M_SV.get(sv_class.vid, ref sv_class);

            // Four bytes per int. For example, 3 enabled CEIDs give a 12-byte block, and
            // Marshal.Copy fills it with those 3 values.
            IntPtr ptr = Marshal.AllocCoTaskMem(enabled_count * 4);
            Marshal.Copy(ceid_list, 0, ptr, enabled_count);
            // Only the local TV_INFO is written here. No EngAPI.M_SV.set_value call follows.
            if (sv_class.set_value(ptr) < 0) OutLog("  !! set error");
            else OutLog("  set OK");
            Marshal.FreeCoTaskMem(ptr);
        }

        /// <summary>
        /// The requested linked-list size, taken from txtListSize by btnVidListSize.
        /// </summary>
        int max_list_size = 8;
        /// <summary>
        /// Capacity 8000, of which setup_vid_list fills only the first 5000.
        /// </summary>
        private uint[] list_vid = new uint[8000];

        /// <summary>
        /// Fills list_vid[0..4999] with 20000..24999. Entries 5000 and up stay 0.
        /// </summary>
        private void setup_vid_list()
        {
            for (int i = 0; i < 5000; i++) list_vid[i] = (uint)(20000 + i);
        }

        private void btnVidListSize_Click(object sender, EventArgs e)
        {
            // int.Parse throws on empty or non-numeric text.
            max_list_size = int.Parse(txtListSize.Text.Trim());

            setup_vid_list();
            // Resizes the linked list of the variable last read into sv_class. Only on success is
            // sv_class re-read to show the new size.
            if (EngAPI.M_SV.resize_V_Linklist(sv_class.vid, max_list_size) < 0)
            {
                OutLog("resize_L_VidList() error");
            }
            else
            {
                EngAPI.M_SV.get(sv_class.vid, ref sv_class);
                OutLog("resize_L_VidList() OK");
            }
        }

        private void btnVidListSizeZero_Click(object sender, EventArgs e)
        {
            max_list_size = 0;
            // A zero size empties the linked list. The text box is reset only if the call
            // succeeds.
            if (EngAPI.M_SV.resize_V_Linklist(sv_class.vid, max_list_size) < 0)
            {
                OutLog("resize_L_VidListZero() error");
            }
            else
            {
                EngAPI.M_SV.get(sv_class.vid, ref sv_class);
                txtListSize.Text = "0";
                OutLog("resize_V_Linklist() OK");
            }
        }

        private void btnSetListOne_Click(object sender, EventArgs e)
        {
            // Starts at 1 so a count of 0 leads to no refresh and no OK log.
            int sts = 1;

            setup_vid_list();
            // The number of positions to set, read from txtVidCount. int.Parse throws on
            // non-numeric text.
            int check_count = int.Parse(txtVidCount.Text.Trim());

            // Sets one position at a time and stops at the first failing position.
            for (int i = 0; i < check_count; i++)
            {
                // Position i receives list_vid[i]. For example, i = 2 gets 20002.
                sts = EngAPI.M_SV.set_V_Linklist(sv_class.vid, list_vid[i], i);
                if (sts < 0)
                {
                    OutLog("set_L_VidList() error  i=" + i.ToString());
                    break;
                }
            }
            // Only a final status of exactly 0 refreshes sv_class. A positive status from the last
            // call also skips the refresh.
            if (sts == 0)
            {
                EngAPI.M_SV.get(sv_class.vid, ref sv_class);
                OutLog("set_L_VidList() OK");
            }
        }

        private void btnSetListAll_Click(object sender, EventArgs e)
        {
            int check_count = int.Parse(txtVidCount.Text.Trim());

            setup_vid_list();
            // The whole 8000-entry array is passed with check_count, so the engine takes the first
            // check_count ids in one call.
            if (EngAPI.M_SV.set_V_Linklist_all(sv_class.vid, list_vid, check_count) < 0)
            {
                OutLog("set_L_VidList() error");
            }
            else
            {
                // On success, sv_class is re-read so the refreshed link list is shown.
                EngAPI.M_SV.get(sv_class.vid, ref sv_class);
                OutLog("set_V_Linklist_all() OK");
            }
        }

        /// <summary>
        /// A fixed id used by the last four buttons, whatever is selected in cbId.
        /// </summary>
        const uint SV_ControlState = 0x2002;

        private void btnSetArray_Click(object sender, EventArgs e)
        {
            // Fixed SV: the array is resized to 3, and only the first 2 elements are written.
            EngAPI.M_SV.resize_V_array(SV_ControlState, 3);
            // Three values are prepared, but the count of 2 passed below limits the write to the
            // first two.
            ushort[] send_data = { 2, 1, 0 };
            int sts = EngAPI.M_SV.set_value(SV_ControlState, send_data, 2);
            OutLog("SetArraySize-1  SV_ControlState 設定値=2, 1   ei =" + sts.ToString());
        }

        private void btnGetArray_Click(object sender, EventArgs e)
        {
            ushort[] recv_data = new ushort[3];
            // Reads two elements into a three-element buffer, so recv_data[2] stays 0.
            int sts = EngAPI.M_SV.get_value(SV_ControlState, recv_data, 2);
            OutLog("SetArraySize-1  SV_ControlState  ei =" + sts.ToString() + " val = " + recv_data[0].ToString() + "  " + recv_data[1].ToString());
        }

        private void btnSetArrayPos_Click(object sender, EventArgs e)
        {
            // Resizes to three elements before the element-by-element writes.
            EngAPI.M_SV.resize_V_array(SV_ControlState, 3);
            ushort[] send_data = { 2, 1, 0 };
            // The logged ei is only the second call's status.
            int sts = EngAPI.M_SV.set_value(SV_ControlState, send_data[0], 0);
            // Writes position 1 separately from position 0.
            sts = EngAPI.M_SV.set_value(SV_ControlState, send_data[1], 1);
            OutLog("SetArrayPos-1  SV_ControlState 設定値, 1   ei =" + sts.ToString());
        }

        private void btnGetArrayPos_Click(object sender, EventArgs e)
        {
            ushort[] recv_data = new ushort[3];
            // The variable is resized to 3 before reading too, so this read also changes its size.
            EngAPI.M_SV.resize_V_array(SV_ControlState, 3);
            int sts = EngAPI.M_SV.get_value(SV_ControlState, ref recv_data[0], 0);
            // Each call reads one element into the referenced array slot.
            sts = EngAPI.M_SV.get_value(SV_ControlState, ref recv_data[1], 1);
            OutLog("GetArraPos-1  SV_ControlState  ei =" + sts.ToString() + " val = " + recv_data[0].ToString() + ", " + recv_data[1].ToString());
        }
    }
}
