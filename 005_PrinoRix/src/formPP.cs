/*
 * Provides a window for working with process programs (PPIDs) held by the EngAPI.M_PP store and
 * for sending the stream 7 messages that concern them. The combo box of PPIDs is refilled by
 * setup_list after any change to the store, and get_id gates most buttons by returning an empty
 * string when the store holds no IDs. Each send button checks formMain's send mode and either
 * sends with a static callback delegate that logs the result later or waits and logs the reply at
 * once. The pp_class field is shared state: set, get, state and S7F5 wait all read or overwrite
 * the same object.
 */
using System;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
    public partial class formPP : Form
    {
        /// <summary>
        /// Capacity of id_list; get_id_list is told not to fill more than this many entries.
        /// </summary>
        private const int MAX_ID = 256;

        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        public int eqid;
        private int id_count;
        /// <summary>
        /// Single working record shared by the set, get, state, S7F3 and S7F5 handlers, so each
        /// sees what the previous one left in it; disposed when the form closes.
        /// </summary>
        private CYVADOR.TPP_INFO pp_class = new TPP_INFO();
        /// <summary>
        /// Receives the PPID list from an S7F19 send in wait mode.
        /// </summary>
        private CYVADOR.TPPID_LIST str_list = new CYVADOR.TPPID_LIST();    //  list of strings
        private formMain fm;    // form class

        public formPP()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Places the form at the top of the screen, just right of the main form, then enables only
        /// the buttons that apply to the result of fm.ck_equip().
        /// </summary>
        private void formPP_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            // When ck_equip() is true, the S7F19 button and the whole S7F17 group are disabled;
            // otherwise the S7F27 and S7F29 controls are disabled instead.
            if (fm.ck_equip())
            {
                btnSendS7F19.Enabled = false;
                gbS7F17.Enabled = false;
            }
            else
            {
                labS7F27.Enabled = false;
                labS7F29.Enabled = false;
                btnSendS7F27.Enabled = false;
                btnSendS7F29.Enabled = false;
            }
            this.setup_list();
            lstId.Items.Clear();
        }

        /// <summary>
        /// Clears the main form's reference to this window and re-enables its open button, so a new
        /// instance can be opened later; pp_class is disposed here and must not be used after this
        /// point.
        /// </summary>
        private void formPP_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fPP = null;
            formMain.fm.btnPp.Enabled = true;
            pp_class.Dispose();
            class_form_info.reset_form_info(class_form_info.FX_PP);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Refills cbId from the store; with zero IDs the combo is left showing "----" and nothing
        /// is selected, and get_id then refuses to return it.
        /// </summary>
        private void setup_list()
        {
            // id_count is the number of valid entries at the front of id_list; entries past it may
            // hold stale IDs from an earlier call.
            id_count = EngAPI.M_PP.get_id_list(id_list, MAX_ID); //  get list of id
            cbId.Items.Clear();
            cbId.Text = "----";
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
        }


        private void OutLog(String str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Returns an empty string, and logs a notice, when the last refresh found no PPIDs;
        /// callers test for "" and stop. Otherwise it returns the combo's text, which may be text
        /// the user typed rather than an item from the list.
        /// </summary>
        private String get_id()
        {
            if (id_count == 0)
            {
                OutLog("  !! no PPID");
                return "";
            }
            else
            {
                return cbId.Text;
            }
        }

        private void disp_pp_class()
        {
            disp_pp_info.disp_TPP_INFO(pp_class);
        }

        private void disp_pp_class(CYVADOR.TPP_INFO info)
        {
            disp_pp_info.disp_TPP_INFO(info);
        }


        /// <summary>
        /// Refreshes the list first so the log shows the current store, numbered from zero.
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e)
        {
            setup_list();
            OutLog("----- PPID list -----");
            OutLog("    count = " + id_count.ToString());
            for (int i = 0; i < id_count; i++)
            {
                OutLog("      " + i.ToString() + ". " + id_list[i]);
            }
            OutLog("");
        }

        /// <summary>
        /// Asks for a new PPID (default "PPID001"); only a dialog result of 0 goes on to allocate
        /// it.
        /// </summary>
        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string id = "";

            int ei = dlg_id.DlgBox("Allocate PPID ", "AllocateするRCPIDを入力してください。", "PPID001", ref id);
            if (ei == 0)
            {
                ei = CYVADOR.EngAPI.M_PP.allocate_id(id);
                OutLog("  pp_class.alloc_id() ei = " + ei.ToString());
                // After the list is rebuilt the new ID is searched for and selected; if it is not
                // found, the selection stays on the first item set by setup_list.
                this.setup_list();
                for (int i = 0; i < id_count; i++)
                {
                    if (id_list[i] == id)
                    {
                        cbId.SelectedIndex = i;
                        break;
                    }
                }
            }
        }



        /// <summary>
        /// Copies the ppbody text into pp_class and stores it under the selected ID; any state
        /// value set earlier with the State button is stored with it.
        /// </summary>
        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            pp_class.ppbody = txtPpbody.Text;

            int ei = CYVADOR.EngAPI.M_PP.set(id, pp_class);
            OutLog("  PP set()  ei=" + ei.ToString());
            this.disp_pp_class(pp_class);
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            // On success pp_class is overwritten with the stored record, replacing whatever the
            // other buttons had put in it.
            int ei = CYVADOR.EngAPI.M_PP.get(id, ref pp_class);
            OutLog("  PP get() ei = " + ei.ToString());
            if (ei == 0)
            {
                this.disp_pp_class(pp_class);
            }
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            // The delete result is not checked; the list is rebuilt afterwards so the removed ID
            // leaves the combo.
            CYVADOR.EngAPI.M_PP.delete(id);
            OutLog("  pp_class.delete() ");
            this.setup_list();
        }

        /// <summary>
        /// Changes only the local pp_class; nothing reaches the store until PP情報設定 calls set.
        /// Non-numeric text makes Convert.ToInt32 throw.
        /// </summary>
        private void btnSetState_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            pp_class.state = Convert.ToInt32(txtState.Text);
        }

        /// <summary>
        /// Shows pp_class.state as it is in memory, whether it came from the State box or from the
        /// last get or S7F5 wait.
        /// </summary>
        private void btnGetState_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            int val = pp_class.state;
            OutLog("                    state = " + val.ToString());
        }

        /// <summary>
        /// Sends S7F1 for the selected PPID with the length typed in txtLength (2000 by default).
        /// Mode 0 returns at once and the result arrives in callback_S7F1; other modes wait and put
        /// the reply code in the static ackc7.
        /// </summary>
        private void btnSendS7F1_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            uint val = Convert.ToUInt32(txtLength.Text);
            CYVADOR.class_SendS7F1 s7f1_class = new CYVADOR.class_SendS7F1();

            int ei;
            if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
            {
                ei = s7f1_class.SendS7F1(id, val, cback_s7f1, 701);
                OutLog("  s7f1 send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f1_class.SendS7F1_wait(id, val, ref ackc7);
                OutLog("  S7F1 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    ackc7 = " + ackc7.ToString());
                }
            }
        }

        /// <summary>
        /// Shared by the S7F1, S7F3 and S7F17 wait paths, so it holds whichever reply came last.
        /// </summary>
        private static int ackc7 = 0;
        /// <summary>
        /// Each callback delegate is created once when the class is initialised and reused for
        /// every send.
        /// </summary>
        private static CYVADOR.class_CALLBACK.callback_S7F2 cback_s7f1 = new CYVADOR.class_CALLBACK.callback_S7F2(callback_S7F1);
        /// <summary>
        /// The ackc7 parameter hides the static field of the same name, so this logs the reply
        /// passed in and leaves the field untouched; the value is logged only when end_status is 0.
        /// </summary>
        private static int callback_S7F1(int end_status, Int32 ackc7, UInt32 upara)
        {
            DshLog.log("  ! send s7f1 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("     ackc7 = " + ackc7.ToString() + "\n");
            }
            return (0);
        }


        /// <summary>
        /// Looks the PPID up in the store first and sends S7F3 only if get returns a non-negative
        /// code; the lookup also reloads pp_class as a side effect.
        /// </summary>
        private void btnSendS7F3_Click(object sender, EventArgs e)
        {
            String id = this.get_id();
            if (id == "") return;

            int ei = CYVADOR.EngAPI.M_PP.get(id, ref pp_class);
            if (ei < 0)
            {
                OutLog("  ?? " + id + " not found");
            }
            else
            {
                CYVADOR.class_SendS7F3 s7f3_class = new CYVADOR.class_SendS7F3();
                if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
                {
                    ei = s7f3_class.SendS7F3(id, cback_s7f3, 703);
                    OutLog("  s7f3_class.send() ei = " + ei.ToString());
                }
                else
                {
                    ei = s7f3_class.SendS7F3_wait(id, ref ackc7);
                    OutLog("  S7F3 send_wait() ei = " + ei.ToString());
                    if (ei == 0)
                    {
                        OutLog("    ackc7 = " + ackc7.ToString());
                    }
                }
            }
        }

        private static CYVADOR.class_CALLBACK.callback_S7F4 cback_s7f3 = new CYVADOR.class_CALLBACK.callback_S7F4(callback_S7F3);
        private static int callback_S7F3(int end_status, int ackc7, UInt32 upara)
        {
            DshLog.log("  ! send s7f3 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("     ackc7 = " + ackc7.ToString() + "\n");
            }
            return (0);
        }

        /// <summary>
        /// In wait mode the reply is written into pp_class and shown, replacing the working record;
        /// in callback mode the record arrives as the info argument instead.
        /// </summary>
        private void btnSendS7F5_Click(object sender, EventArgs e)
        {
            String id = get_id();
            if (id == "") return;

            CYVADOR.class_SendS7F5 s7f5_class = new CYVADOR.class_SendS7F5();
            int ei;
            if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
            {
                ei = s7f5_class.SendS7F5(id, cback_s7f5, 705);
                OutLog("  s7f5_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f5_class.SendS7F5_wait(id, ref pp_class);
                OutLog("  S7F5 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    disp_pp_info.disp_TPP_INFO(pp_class);
                }
            }
        }

        private static CYVADOR.class_CALLBACK.callback_S7F6 cback_s7f5 = new CYVADOR.class_CALLBACK.callback_S7F6(callback_S7F5);
        private static int callback_S7F5(int end_status, CYVADOR.TPP_INFO info, UInt32 upara)
        {
            DshLog.log("  ! s7f5_send callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_pp_info.disp_TPP_INFO(info);
            }
            return (0);
        }

        /// <summary>
        /// Empties the list of IDs gathered for an S7F17 send.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            lstId.Items.Clear();
        }

        /// <summary>
        /// Adds the selected ID to the S7F17 list; the same ID can be added more than once, since
        /// nothing checks for duplicates.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            String id = get_id();
            if (id == "") return;
            lstId.Items.Add(id);
        }

        /// <summary>
        /// Builds the message from every ID in lstId, in list order; the local id_list hides the
        /// field of the same name. No check stops an empty list from being sent.
        /// </summary>
        private void btnSendS7F17_Click(object sender, EventArgs e)
        {// delete ppid
            int n_id = lstId.Items.Count;
            CYVADOR.TPPID_LIST id_list = new TPPID_LIST();

            for (int i = 0; i < n_id; i++)
            {
                id_list.add(lstId.Items[i].ToString());
            }
            CYVADOR.class_SendS7F17 s7f17_class = new CYVADOR.class_SendS7F17();
            int ei;
            if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
            {
                ei = s7f17_class.SendS7F17(id_list, back_s7f17, 717);
                OutLog("  s3f17_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f17_class.SendS7F17_wait(id_list, ref ackc7);
                OutLog("  S7F17 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    ackc7 = " + ackc7.ToString());
                }
            }
        }

        private static CYVADOR.class_CALLBACK.callback_S7F18 back_s7f17 = new CYVADOR.class_CALLBACK.callback_S7F18(callback_S7F17);
        private static int callback_S7F17(int end_status, int ackc7, UInt32 upara)
        {
            DshLog.log("  ! send s7f17 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("     ackc7 = " + ackc7.ToString() + "\n");
            }
            return (0);
        }

        /// <summary>
        /// Needs no PPID, so it runs even when the store is empty; the wait path fills str_list and
        /// logs it.
        /// </summary>
        private void btnSendS7F19_Click(object sender, EventArgs e)
        {
            CYVADOR.class_SendS7F19 s7f19_class = new CYVADOR.class_SendS7F19();
            int ei;
            if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
            {
                ei = s7f19_class.SendS7F19(cback_s7f19, 719);
                OutLog("  s7f19_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f19_class.SendS7F19_wait(ref str_list);
                OutLog("  S7F19 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    disp_pp_info.disp_DshStrList(str_list);
                }
            }
        }

        private static CYVADOR.class_CALLBACK.callback_S7F20 cback_s7f19 = new CYVADOR.class_CALLBACK.callback_S7F20(callback_S7F19);
        private static int callback_S7F19(int end_status, CYVADOR.TPPID_LIST info, UInt32 upara)
        {
            DshLog.log("  ! s7f19_send callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_pp_info.disp_DshStrList(info);
            }
            return (0);
        }

        /// <summary>
        /// Sends S7F27 for the selected PPID with a fixed set of three entries, so the content does
        /// not depend on any input but the ID.
        /// </summary>
        private void btnSendS7F27_Click(object sender, EventArgs e)
    {
        String id = get_id();
        if (id == "") return;

        CYVADOR.TPP_PVS_LIST list01 = new TPP_PVS_LIST();
        list01.ppid = id;

        list01.err_count = 3;
        list01.err_list = new TPP_PVS_INFO[3];
        // Entry ii is set with (ii, ii + 1, ii as text), giving (0, 1, "0"), (1, 2, "1") and (2,
        // 3, "2").
        for (Int32 ii = 0; ii < 3; ii++)
        {
            list01.err_list[ii] = new TPP_PVS_INFO();
            list01.err_list[ii].set(ii, ii + 1, ii.ToString());
        }
        CYVADOR.class_SendS7F27 s7f27_class = new CYVADOR.class_SendS7F27();
        int ei;
        if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
        {
            ei = s7f27_class.SendS7F27(list01, cback_s7f27, 727);
            OutLog("  s7f27_class.send() ei = " + ei.ToString());
        }
        else
        {
            // The wait call returns only a status code, so nothing but ei is logged.
            ei = s7f27_class.SendS7F27_wait(list01);
            OutLog("  S7F27 send_wait() ei = " + ei.ToString());
        }
    }

        private static CYVADOR.class_CALLBACK.callback_S7F28 cback_s7f27 = new CYVADOR.class_CALLBACK.callback_S7F28(callback_S7F27);
        /// <summary>
        /// Only end_status is logged; the second argument is not read.
        /// </summary>
        private static int callback_S7F27(int end_status, int dummy, UInt32 upara)
        {
            DshLog.log("  ! send s7f27 Callback() end_status = " + end_status.ToString() + "\n");
            return (0);
        }




        /// <summary>
        /// Uses the txtLength value but no PPID, so unlike S7F1 it is not blocked when the store is
        /// empty.
        /// </summary>
        private void btnSendS7F29_Click(object sender, EventArgs e)
        {
            UInt32 val = Convert.ToUInt32(txtLength.Text);
            CYVADOR.class_SendS7F29 s7f29_class = new CYVADOR.class_SendS7F29();

            int ei;
            if (formMain.fm.get_send_mode() == 0) //  0: send and back , 1: send and wait
            {
                ei = s7f29_class.SendS7F29(val, cback_s7f29, 729);
                OutLog("  s7f29_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f29_class.SendS7F29_wait(val, ref ppgnt);
                OutLog("  S7F29 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    ppgnt = " + ppgnt.ToString());
                }
            }
        }

        /// <summary>
        /// Receives the reply code from an S7F29 send in wait mode; the callback's parameter of the
        /// same name hides this field.
        /// </summary>
        private static int ppgnt = 0;
        private static CYVADOR.class_CALLBACK.callback_S7F30 cback_s7f29 = new CYVADOR.class_CALLBACK.callback_S7F30(callback_S7F29);
        private static int callback_S7F29(int end_status, Int32 ppgnt, UInt32 upara)
        {
            DshLog.log("  ! send s7f29 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("     ppgnt = " + ppgnt.ToString() + "\n");
            }
            return (0);
        }
    }
}
