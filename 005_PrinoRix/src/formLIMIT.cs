/*
 * Edits the limit definitions of one variable, controls the limit event monitor and, from the host
 * side, sends S2F45 and S2F47. Load fills cbId from class_V.get_id_name_list, and every selection
 * runs refresh_val, which reloads obj_info through get_id and fills three rows of text boxes built
 * at load time. btnSetVLimit checks the variable's current value, builds obj_info from the rows in
 * set_limit_info and stores it with class_V.set_limit_info. VIDs collected in vid_list are sent
 * either with a static callback or by waiting for the reply, chosen by fm.get_send_mode. Closing
 * clears class_formid.fLIMIT, re-enables fm.btnLimit and resets the FX_LIMIT slot.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// 変数ﾘﾐｯﾄ: local limit definitions of a variable, the limit event monitor, and (host) S2F45 /
    /// S2F47.
    /// </summary>
    public partial class formLIMIT : Form
    {
        /// <summary>
        /// Copied from formMain.fm on Load; used for the position, the equipment check, the send
        /// mode and btnLimit.
        /// </summary>
        private formMain fm;

        /// <summary>
        /// The VID last chosen by get_id.
        /// </summary>
        private uint id = 0;
        /// <summary>
        /// Number of valid entries in id_list and name_list, at most MAX_ID; cbId holds the same
        /// count of items.
        /// </summary>
        private int id_count;           // well secsifed id count
        const int MAX_ID = 512;
        /// <summary>
        /// Parallel to name_list: entry i of both belongs to cbId item i.
        /// </summary>
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        /// <summary>
        /// Limit info of the selected variable; get_id clears and reloads it, set_limit_info
        /// rebuilds it from the rows, and closing clears it.
        /// </summary>
        private TLIMIT_INFO obj_info = new TLIMIT_INFO();
        /// <summary>
        /// The click handlers and refresh_val leave without doing anything when get_id returns this
        /// value.
        /// </summary>
        private const uint UNDEFID = uint.MaxValue;

        /// <summary>
        /// index and vid_list hold the VIDs lstId shows. btnReset clears both.
        /// </summary>
        private int index;
        /// <summary>
        /// Holds at most 256 VIDs; btnAdd_Click refuses more.
        /// </summary>
        private uint[] vid_list = new uint[256];
        /// <summary>
        /// Reply of S2F45 in waiting send mode.
        /// </summary>
        private TLIMIT_ERR_LIST rsp_list;
        /// <summary>
        /// The limit definitions that S2F45 sends.
        /// </summary>
        private TLIMIT_LIST list;
        /// <summary>
        /// Reply of S2F47 in waiting send mode.
        /// </summary>
        private TLIMIT_RSP_LIST rsp_s2f48_list;

        /// <summary>
        /// Three rows of LimitID / Lowerdb / Upperdb boxes, so at most three limit ids are shown or
        /// read.
        /// </summary>
        const int MAX_LMTID = 3;
        const int W_TEXT_LMT = 40;
        const int H_TEXT_LMT = 19;
        const int W_TEXT2_LMT = 64;
        /// <summary>
        /// X positions match label3, label4 and label5 (25, 89, 177) inside grpSet.
        /// </summary>
        const int LX_ID = 25;
        const int LX_LOW = 89;
        const int LX_UPP = 177;
        const int LY_ID = 54;
        const int DY_TEXT_LMT = 24;

        /// <summary>
        /// Row i of the three arrays is one limit id entry; init_limit_control creates them.
        /// </summary>
        private TextBox[] txtIdList = new TextBox[MAX_LMTID];
        private TextBox[] txtLowList = new TextBox[MAX_LMTID];
        private TextBox[] txtUppList = new TextBox[MAX_LMTID];

        public formLIMIT()
        {
            InitializeComponent();
        }

        private void formLIMIT_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            // When fm.ck_equip returns true, the S2F45 / S2F47 group is disabled.
            if (fm.ck_equip()) gbS2Fx.Enabled = false;
            obj_info = new TLIMIT_INFO();

            id_count = class_V.get_id_name_list(id_list, name_list, MAX_ID);

            // The text boxes must exist before cbId gets a selection, because setting
            // SelectedIndex raises cbId_SelectedIndexChanged, and refresh_val writes into them.
            init_limit_control();

            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++) cbId.Items.Add(name_list[i]);
                // This raises cbId_SelectedIndexChanged, so the first variable's limits are shown
                // at once; with no ids nothing is selected and the rows stay empty.
                cbId.SelectedIndex = 0;
            }

            // The monitor state is shared and outlives this form, so the buttons are set from it.
            bool on = class_LimitMonitor.event_monitor_state == 1;
            btnEnable.Enabled = !on;
            btnDisable.Enabled = on;

            OutLog("");
        }

        private void formLIMIT_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fLIMIT = null;
            fm.btnLimit.Enabled = true;
            if (obj_info != null) obj_info.clear();
            class_form_info.reset_form_info(class_form_info.FX_LIMIT);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Adds the line end and writes to DshLog.
        /// </summary>
        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Needs an item selected in cbId. Clears obj_info, sets its vid and loads the stored
        /// limits; when get_limit_info fails, vid is set again so obj_info still names the
        /// variable, with no limits.
        /// </summary>
        private uint get_id()
        {
            // cbId items were added in id_list order, so the combo index is also the list index.
            id = id_list[cbId.SelectedIndex];
            if (obj_info == null) obj_info = new TLIMIT_INFO();
            else obj_info.clear();

            obj_info.set_vid(id);
            if (class_V.get_limit_info(id, ref obj_info) < 0) obj_info.vid = id;

            OutLog("** vid = " + id.ToString() + " " + name_list[cbId.SelectedIndex]);
            return id;
        }

        private void disp_info()
        {
            disp_limit_info.disp_TLIMIT_INFO(obj_info);
            OutLog("");
        }

        /// <summary>
        /// Reads the row count from cbCount, then each row's decimal LimitID and its upper and
        /// lower text converted to the variable's format. Example: count "2" reads rows 0 and 1.
        /// Non-numeric text throws FormatException from Convert.ToInt32. Returns -1 for a count of
        /// zero or less, or when the variable can't be read, else the last check result.
        /// </summary>
        private int set_limit_info()
        {
            int ret = 0;
            // Zero or a negative count means nothing to set.
            int sel = Convert.ToInt32(cbCount.Text, 10);
            if (sel <= 0) return -1;

            uint vid = get_id();
            TV_INFO vinfo = new TV_INFO();
            if (class_V.get(vid, ref vinfo) < 0) return -1;
            int format = vinfo.format;
            obj_info.clear();
            obj_info.vid = vid;
            for (int i = 0; i < sel; i++)
            {
                int limitid = Convert.ToInt32(txtIdList[i].Text, 10);
                IntPtr upp = class_dsh_lib.StringToFormatData(txtUppList[i].Text, format);
                IntPtr low = class_dsh_lib.StringToFormatData(txtLowList[i].Text, format);
                // Only the upper value is checked against the variable's min and max; a negative
                // result stops the loop and is returned.
                ret = class_data_lib.dsh_check_min_max(format, upp, vinfo.min, vinfo.max, 1);
                if (ret < 0) break;

                obj_info.add_limitid(limitid, upp, low);
                // The converted buffers are freed after add_limitid.
                Marshal.FreeCoTaskMem(upp);
                Marshal.FreeCoTaskMem(low);
            }
            vinfo.Dispose();
            return ret;
        }

        /// <summary>
        /// First checks the variable's current value against its min and max, and stops with a
        /// message if it is outside; only then builds and stores the limits, showing them when the
        /// store returns 0.
        /// </summary>
        private void btnSetVLimit_Click(object sender, EventArgs e)
        {
            uint id1 = get_id();
            TV_INFO vinfo = new TV_INFO();
            int ei = class_V.get(id1, ref vinfo);
            if (ei >= 0) ei = class_data_lib.dsh_check_min_max(vinfo.format, vinfo.value, vinfo.min, vinfo.max, 1);
            vinfo.Dispose();
            if (ei < 0)
            {
                OutLog("!!! 変数値が最小値、最大値の範囲外です。変数値を確認してください");
                return;
            }
            if (set_limit_info() < 0)
            {
                OutLog("  !! set error");
                return;
            }
            ei = class_V.set_limit_info(obj_info.vid, obj_info);
            OutLog(" obj_info.set() ei = " + ei.ToString());
            if (ei == 0) disp_info();
        }

        /// <summary>
        /// Kept in a static field so the same delegate stays referenced while the monitor holds it.
        /// </summary>
        private static class_CALLBACK.LimitEventHandler limit_event = new class_CALLBACK.LimitEventHandler(limit_event_handler);

        /// <summary>
        /// Logs through formMain.fm, so events are still reported after this form has closed.
        /// </summary>
        private static void limit_event_handler(uint vid, string str, int direction)
        {
            // Used only to get the variable's name for the log.
            TV_INFO vinfo = new TV_INFO(vid);
            formMain.fm.OutLog("!!!!! Limit Event received vid=" + vinfo.name + "(" + vid.ToString() + ")");
            formMain.fm.OutLog("      value=" + str + " direction=" + direction.ToString());
            vinfo.Dispose();
        }

        /// <summary>
        /// get_id has already loaded obj_info; this loads it again to log the return code, and
        /// shows it on 0.
        /// </summary>
        private void btnGetVLimt_Click(object sender, EventArgs e)
        {
            uint vid = get_id();
            if (vid == UNDEFID) return;
            int ei = class_V.get_limit_info(vid, ref obj_info);
            OutLog("  ojb_info.get() ei = " + ei.ToString());
            if (ei == 0) disp_info();
        }

        private void btnDeVLimit_Click(object sender, EventArgs e)
        {
            uint vid = get_id();
            if (vid == UNDEFID) return;
            class_V.del_limit_info(vid);
            OutLog("  obj_info.delete()");
            OutLog("    vid = " + cbId.Text + " limit data deleted");
            OutLog("");
        }

        #region S2F45
        /// <summary>
        /// Only index is reset; old vid_list entries stay but lie beyond index and are not read.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            index = 0;
            lstId.Items.Clear();
        }

        /// <summary>
        /// Appends the selected VID; duplicates are not checked. After three adds index is 3 and
        /// entries 0 to 2 are used.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            if (index >= vid_list.Length)
            {
                OutLog("  ! vid list overflow");
                return;
            }
            vid_list[index] = id_list[cbId.SelectedIndex];
            lstId.Items.Add(cbId.Text);
            index++;
        }

        /// <summary>
        /// Collects the stored limit definition of every added VID; if any has none, it logs and
        /// returns without sending. ei after the loop is the result of the last class_V.get. With
        /// no VIDs added the loop does not run and an empty list goes on.
        /// </summary>
        private void btnS2F45_Click(object sender, EventArgs e)
        {
            int ei = 0;
            rsp_list = new TLIMIT_ERR_LIST();
            list = new TLIMIT_LIST();
            TV_INFO vinfo = new TV_INFO();
            for (int i = 0; i < index; i++)
            {
                vinfo = new TV_INFO();
                ei = class_V.get(vid_list[i], ref vinfo);
                if (vinfo.limit == null)
                {
                    OutLog("  !! vid = " + vinfo.name + " has no limit definition");
                    vinfo.Dispose();
                    return;
                }
                list.add(vinfo.limit);
                vinfo.Dispose();
            }
            if (ei < 0)
            {
                list.Dispose();
                OutLog("  !! set error");
                return;
            }
            OutLog("list.add_limit OK");
            disp_limit_info.disp_TLIMIT_LIST(list);

            class_SendS2F45 sendobj = new class_SendS2F45();
            // Send mode 0 returns at once and the reply arrives through the static callback.
            if (fm.get_send_mode() == 0)
            {
                // 245 is passed as the third argument; callback_S2F45 logs the upara it receives.
                ei = sendobj.SendS2F45(list, cback_s2f45, 245);
                OutLog("  send_class.send_S2f45() ei = " + ei.ToString());
            }
            else
            {
                ei = sendobj.SendS2F45_wait(list, ref rsp_list);
                OutLog("  S2F45 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_limit_info.disp_TLIMIT_ERR_LIST(rsp_list);
            }
        }

        /// <summary>
        /// Static so the delegate stays referenced after this form closes; the callback shows the
        /// reply on status 0 and clears it in every case.
        /// </summary>
        private static class_CALLBACK.callback_S2F46 cback_s2f45 = new class_CALLBACK.callback_S2F46(callback_S2F45);
        private static int callback_S2F45(int end_status, TLIMIT_ERR_LIST rspinfo, uint upara)
        {
            DshLog.log("  ! send_class send_S2F45 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0) disp_limit_info.disp_TLIMIT_ERR_LIST(rspinfo);
            rspinfo.clear();
            return 0;
        }
        #endregion

        #region S2F47
        /// <summary>
        /// Copies the first index VIDs into the request, so count ends equal to index.
        /// </summary>
        private void btnS2F47_Click(object sender, EventArgs e)
        {
            int ei;
            rsp_s2f48_list = new TLIMIT_RSP_LIST();
            TVID_LIST s2f47_list = new TVID_LIST();
            class_SendS2F47 s2f47_sender = new class_SendS2F47();

            s2f47_list.id_list = new uint[index];
            for (int i = 0; i < index; i++)
            {
                s2f47_list.id_list[i] = vid_list[i];
                s2f47_list.count++;
            }

            if (fm.get_send_mode() == 0)
            {
                ei = s2f47_sender.SendS2F47(s2f47_list, cback_s2f47, 247);
                OutLog("  send_class.send_S2f47() ei = " + ei.ToString());
            }
            else
            {
                ei = s2f47_sender.SendS2F47_wait(s2f47_list, ref rsp_s2f48_list);
                OutLog("  S2F47 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_limit_info.disp_TLIMIT_RSP_LIST(rsp_s2f48_list);
            }
        }

        /// <summary>
        /// Static like cback_s2f45; the callback shows the reply on status 0 and disposes it in
        /// every case.
        /// </summary>
        private static class_CALLBACK.callback_S2F48 cback_s2f47 = new class_CALLBACK.callback_S2F48(callback_S2F47);
        private static int callback_S2F47(int end_status, TLIMIT_RSP_LIST rspinfo, uint upara)
        {
            DshLog.log("  ! send_class send_S2F47 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0) disp_limit_info.disp_TLIMIT_RSP_LIST(rspinfo);
            rspinfo.Dispose();
            return 0;
        }
        #endregion

        /// <summary>
        /// The monitor state lives in class_LimitMonitor and stays after the form closes; Load
        /// reads it to set these buttons again.
        /// </summary>
        private void btnEnable_Click(object sender, EventArgs e)
        {
            class_LimitMonitor.start_event_monitor(limit_event);
            btnEnable.Enabled = false;
            btnDisable.Enabled = true;
        }

        private void btnDisable_Click(object sender, EventArgs e)
        {
            class_LimitMonitor.stop_event_monitor();
            btnEnable.Enabled = true;
            btnDisable.Enabled = false;
        }

        private void init_limit_control()
        {
            // Rows sit at Y = 54, 78 and 102, lined up with the LimitID, Lowerdb and Upperdb labels.
            for (int i = 0; i < MAX_LMTID; i++)
            {
                int y = LY_ID + i * DY_TEXT_LMT;
                // LimitID and Upperdb boxes are 40 pixels wide, Lowerdb 64.
                txtIdList[i] = new_limit_text("txtId", i, W_TEXT_LMT, LX_ID, y);
                txtLowList[i] = new_limit_text("txtLow", i, W_TEXT2_LMT, LX_LOW, y);
                txtUppList[i] = new_limit_text("txtUpp", i, W_TEXT_LMT, LX_UPP, y);
            }
        }

        /// <summary>
        /// Names the box, for example txtLow2 for i = 1, and adds it to grpSet, so x and y are
        /// relative to the group.
        /// </summary>
        private TextBox new_limit_text(string name, int i, int width, int x, int y)
        {
            TextBox t = new TextBox();
            t.Name = name + (i + 1).ToString();
            t.Width = width;
            t.Height = H_TEXT_LMT;
            t.TextAlign = HorizontalAlignment.Center;
            t.Location = new Point(x, y);
            grpSet.Controls.Add(t);
            return t;
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }

        /// <summary>
        /// Resets cbCount to 0 before loading, then sets it to the stored limit count and fills at
        /// most three rows. Example: two limit ids give count "2", rows 0 and 1 filled and row 2
        /// empty. Upper and lower values are shown as text in the variable's format.
        /// </summary>
        private void refresh_val()
        {
            cbCount.SelectedIndex = 0;

            uint vid = get_id();
            if (vid == UNDEFID) return;

            class_V.get_limit_info(vid, ref obj_info);
            int limitid_cnt = obj_info.limitid_count;
            cbCount.SelectedIndex = limitid_cnt;
            clear_limit_text();

            for (int i = 0; i < limitid_cnt && i < MAX_LMTID; i++)
            {
                txtIdList[i].Text = obj_info.limitid_list[i].limit_id.ToString();
                txtUppList[i].Text = class_dsh_lib.ptr_to_string_by_format(obj_info.limitid_list[i].upperdb, obj_info.format, 1);
                txtLowList[i].Text = class_dsh_lib.ptr_to_string_by_format(obj_info.limitid_list[i].lowerdb, obj_info.format, 1);
            }
        }

        /// <summary>
        /// Empties all three rows, so rows beyond the new count show nothing from the previous
        /// variable.
        /// </summary>
        private void clear_limit_text()
        {
            for (int i = 0; i < MAX_LMTID; i++)
            {
                txtIdList[i].Text = "";
                txtLowList[i].Text = "";
                txtUppList[i].Text = "";
            }
        }
    }
}
