/*
 * A Windows Forms tool that defines trace ids through EngAPI.M_TRACE and sends them as S2F23
 * messages. setup_list reloads the engine's trace ids into cbId and id_list, and its SV ids and
 * names into cbSvId and the parallel svid_list and svname_list arrays. The user builds a pending
 * SV list (n_svid_list, n_svid) with btnAddSvid or btn_AllSet. set_trinfo checks the text fields
 * and fills the shared trace_class, and btnSet stores it in the engine. btnEnable and btnS2F23 act
 * on whatever trace_class last held, so a set or get should come before them.
 */
using System;
using System.Windows.Forms;
using CYVADOR ;

namespace PrinoRix
{
    public partial class formTRACE : Form
    {
        /// <summary>
        /// Capacity of every id and SV array; it is also passed to the engine's list calls as their
        /// maximum count.
        /// </summary>
        private const int MAX_ID = 4096;
		/// <summary>
		/// Main form, taken from formMain.fm at load and used for placement, the ck_equip check and
		/// re-enabling its trace button on close.
		/// </summary>
		private formMain fm ;

        /// <summary>
        /// Number of valid entries at the start of id_list; cbId holds the same ids in the same
        /// order, so cbId.SelectedIndex indexes id_list.
        /// </summary>
        private int id_count = 0;
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];

        /// <summary>
        /// Parallel with svname_list and filled by setup_list; a cbSvId index j refers to
        /// svid_list[j] and svname_list[j].
        /// </summary>
        private uint[] svid_list = new uint[MAX_ID];
        private string[] svname_list = new string[MAX_ID];

        /// <summary>
        /// Shared across handlers: set_trinfo fills it, M_TRACE.get replaces it, and btnSet,
        /// btnEnable and btnS2F23 read it.
        /// </summary>
        private TTRACE_INFO trace_class;

        private class_SV sv_info;
        /// <summary>
        /// Count of valid entries in svid_list and svname_list from the last setup_list.
        /// </summary>
        private int svid_count;

        /// <summary>
        /// Only the first n_svid entries of n_svid_list are read by set_trinfo; btnReset and
        /// btn_AllSet set it back to 0.
        /// </summary>
        private int n_svid = 0;

        private uint[] n_svid_list = new uint[MAX_ID];
        private string[] n_svname_list = new string[MAX_ID];

        /// <summary>
        /// Hold the text of four fields across setup_list in btnSet (see backup and restore).
        /// </summary>
        private string dsp = "", tsmp = "", repz = "", scount = "";

        public formTRACE()
        {
            InitializeComponent();
        }

        private void formTRACE_Load(object sender, EventArgs e)
        {
			fm = formMain.fm ;
			// Places this form at the top of the screen, directly to the right of the main form.
			this.Top = 0 ;
			this.Left = fm.Left + fm.Width ;

            // When ck_equip returns true, the whole S2F23 group is disabled, so none of its send
            // buttons can be used from this form.
            if ( fm.ck_equip() )
            {
                gbS2F23.Enabled = false;
            }

            sv_info = new class_SV();

            trace_class = new TTRACE_INFO();

            // With f = 0, setup_list already selects the first id when there is one.
            setup_list( 0 );
            if (id_count > 0)
                cbId.SelectedIndex = 0;

            // Start-up defaults; initial_set applies a different TOTSMP (20) and SV count (0)
            // after a new id is allocated.
            txtDsper.Text = "1000";
            txtDsper_time.Text = "10";
            txtRepgsz.Text = "3";
            txtSvCount.Text = "1";
            txtTotSmp.Text = "9";
        }

        private void formTRACE_FormClosing(object sender, FormClosingEventArgs e)
        {
			// Clears the form's registry entry and re-enables the main form's trace button, so the
			// form can be opened again.
			class_formid.fTRACE = null ;
			fm.btnTrace.Enabled = true ;
			class_form_info.reset_form_info(class_form_info.FX_TRACE);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// f = 0 selects the first id after the reload; any other f keeps the earlier index, capped
        /// to the new list: index 3 before a reload that returns 2 ids becomes index 1. The SV
        /// combo is always refilled with its first entry selected.
        /// </summary>
        private void setup_list(int f)
        {
            int i;
            int ptr;

            // Read before Items.Clear, because clearing the items resets the selection to -1.
            ptr = cbId.SelectedIndex;
            if (ptr == -1) ptr = 0;
            id_count = EngAPI.M_TRACE.get_id_list(id_list, MAX_ID);
            cbId.Items.Clear();
			    
            if (id_count > 0)
            {
                for (i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(id_list[i]);
                }
                if (f == 0)
                    cbId.SelectedIndex = 0;
                else
                {
                    // ptr is the index from before the reload; if the reloaded list is shorter,
                    // the last id is selected instead.
                    cbId.SelectedIndex = Math.Min(ptr, id_count - 1);
                }
            }
            else
            {
                cbId.Text = "----";
                cbId.SelectedIndex = -1;
                ptr = -1;
            }
            cbSvId.Items.Clear();

            // Fills svid_list and svname_list in parallel and returns how many entries are valid.
            svid_count = EngAPI.M_SV.get_id_name_list(svid_list, svname_list, MAX_ID);

            if (svid_count > 0)
            {
                for (i = 0; i < svid_count; i++)
                {
                    cbSvId.Items.Add(svname_list[i]);
                }
                cbSvId.SelectedIndex = 0;
            }
            else
            {
                cbSvId.Text = "----";
            }

            // For f = 0 the selection is applied again; it is -1 when the engine returned no ids.
            if (f == 0)
            {
                ptr = 0;
                if (id_count == 0) ptr = -1;
                cbId.SelectedIndex = ptr;
            }
        }

        private void OutLog( string str )
        {
            // Each message gets a trailing newline.
            DshLog.log(str + "\n");
        }

        private void disp_trace_class()
        {
            // Logs the fields of trace_class, then a blank line.
            disp_trace_info.disp_TTRACE_INFO(trace_class);
            OutLog("");
        }

        /// <summary>
        /// Appends the chosen SV to the pending list used by set_trinfo. Duplicates are allowed,
        /// and a selection of -1 (empty combo) adds nothing.
        /// </summary>
        private void btnAddSvid_Click(object sender, EventArgs e)
        {
            int j;

            j = cbSvId.SelectedIndex;
            if (j < 0) return;

            // The two display lists and the two pending arrays grow together, so position k means
            // the same SV in all four.
            lstSvId.Items.Add(svid_list[j].ToString());
            lstSvIdName.Items.Add(svname_list[j]);

            n_svid_list[n_svid] = svid_list[j];
            n_svname_list[n_svid] = svname_list[j];
            n_svid++;

            // Shows the pending count; set_trinfo only needs this field to be non-empty, and the
            // count it uses comes from n_svid.
            txtSvCount.Text = n_svid.ToString();
        }

        /// <summary>
        /// Empties the pending list and the display lists; txtSvCount is left as it is.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            lstSvId.Items.Clear();
            lstSvIdName.Items.Clear();
            n_svid = 0;
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {

            string id = "";
            int ei;
            int i;
            // The dialog offers "TRACE1" as the default id; the allocation goes ahead only when
            // DlgBox returns 0.
            ei = dlg_id.DlgBox("Allocate TraceId ", "AllocateするTRACEIDを入力してください。", "TRACE1", ref id);
            if (ei == 0)
            {
                // The result is only logged; the lists are reloaded whether or not the allocation
                // succeeded.
                ei = EngAPI.M_TRACE.allocate_id(id);
                OutLog("  trace_class.alloc_id() ei = " + ei.ToString());

                // setup_list(1) keeps the earlier selection; the loop below then moves it to the
                // new id if the reloaded list contains it.
                setup_list( 1 );
                btnReset_Click(sender, e);

                for (i = 0; i < id_count; i++)
                {
                    if (id_list[i] == id)
                    {
                        cbId.SelectedIndex = i;
                        initial_set();
                        return;
                    }
                }

                // Reached when the typed id is not in the reloaded list; the selection stays where
                // setup_list(1) left it.
                btnReset_Click(sender, e);
                initial_set();
            }
        }
        
        /// <summary>
        /// Resets DSPER, REPGSZ, TOTSMP and the SV count field and clears n_svid; txtDsper_time and
        /// the SV display lists are not touched here.
        /// </summary>
        private void initial_set()
        {
            txtDsper.Text = "1000";
            txtRepgsz.Text = "3";
            txtTotSmp.Text = "20";
            txtSvCount.Text = "0";
            n_svid = 0;
        }

        /// <summary>
        /// Saves four fields (txtDsper is not among them) so btnSet can write them back after
        /// setup_list changes cbId's selection and raises cbId_SelectedIndexChanged.
        /// </summary>
        private void backup()
        {
            dsp = txtDsper_time.Text.Trim();
            tsmp = txtTotSmp.Text.Trim();
            repz = txtRepgsz.Text.Trim();
            scount = txtSvCount.Text.Trim();
        }

        private void restore()
        {
            txtDsper_time.Text = dsp;
            txtTotSmp.Text = tsmp;
            txtRepgsz.Text = repz;
            txtSvCount.Text = scount;
        }

        private void btnSet_Click(object sender, EventArgs e)
        {
            int ei;

            // Order matters: save, reload, then restore, so the entries set_trinfo reads are the
            // ones the user typed.
            backup();
            setup_list(1);
            restore();

            // set_trinfo returns -1 and logs the reason when a field or the pending SV list fails
            // its checks.
            ei = set_trinfo();
            if (ei != 0) return;

            // cbId.SelectedIndex is -1 when no ids exist, and nothing is sent in that case.
            if (cbId.SelectedIndex < 0) return;
            // The engine key is the id at the selected index, while trace_class.trid was taken
            // from cbId.Text in set_trinfo.
            ei = EngAPI.M_TRACE.set(id_list[cbId.SelectedIndex], trace_class);
            OutLog("  trace_class.set()  ei=" + ei.ToString());

            disp_trace_class();
        }

        private void btnGet_Click(object sender, EventArgs e)
        {
            int ei;

            // Reloads first so that the selected index refers to the engine's current list.
            setup_list(1);

            if (cbId.SelectedIndex < 0) return;
            ei = EngAPI.M_TRACE.get(id_list[cbId.SelectedIndex], ref trace_class);
            OutLog("  trace_class.get() ei = " + ei.ToString());

            if (ei < 0) return;
            disp_trace_class();
        }

        private void btnDel_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            // The result is not checked and the list is not reloaded, so the deleted id stays in
            // cbId until the next setup_list.
            EngAPI.M_TRACE.delete(id_list[cbId.SelectedIndex]);
            OutLog("  trace_class.delete()");
        }

        private void btnEnable_Click(object sender, EventArgs e)
        {
            int ei;

            // Uses trace_class.trid, the id from the last set or get, and not the current cbId
            // selection.
            ei = EngAPI.M_TRACE.enable(trace_class.trid);
            OutLog("  trace enable() ei = " + ei.ToString());
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            id_count = EngAPI.M_TRACE.get_id_list(id_list, MAX_ID);

            for (int i = 0; i < id_count; i++)
            {
                // Logs each id with its index right-aligned to three characters, e.g. index 5
                // gives "     5. = " followed by the id.
                OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i] + "\n");
            }
            // Reloads the lists again and selects the first id.
            setup_list(0);
        }

        /// <summary>
        /// Builds trace_class from the form fields and the pending SV list; returns 0 when it is
        /// ready to send and -1 after logging why it is not.
        /// </summary>
        private int set_trinfo()
        {
            int ei = 0;
            bool err = false;
            string str;
            int ival, repv;
            System.UInt32 svid;

            // Cleared first so that SVs and parameters from an earlier get or set are not carried
            // over.
            trace_class.clear();
            trace_class.trid = cbId.Text;

            if ( txtTotSmp.Text.Trim() == "" )
            {
                err = true ;
            }
            if ( txtRepgsz.Text.Trim() == "" )
            {
                err = true;
            }
            if ( txtSvCount.Text.Trim() == "" )
            {
                err = true;
            }
            if ( err )
            {
                OutLog( " !!-1  設定した情報を確認してください。" );
                return -1;
            }

            str = txtDsper.Text.Trim();
            // Left-pads DSPER with zeros to 8 characters, e.g. "1000" becomes "00001000"; longer
            // text is kept as it is, and the characters are not checked.
            while (str.Length < 8)
                str = "0" + str;

            // Text that is not a number in Int32 range (surrounding spaces allowed) is refused
            // as the empty fields are above.
            if (!int.TryParse(txtTotSmp.Text, out ival) || !int.TryParse(txtRepgsz.Text, out repv))
            {
                OutLog( " !!-1  設定した情報を確認してください。" );
                return -1;
            }

            // This local hides the field of the same name; the count comes from the pending list,
            // not from txtSvCount or the SV combo.
            int svid_count = n_svid;


            err = false;
            // When both checks fail, code 4 is logged because it is assigned last.
            if (repv == 0)
            {
                err = true;
                ei = 3;
            }
            if (svid_count == 0)
            {
                err = true;
                ei = 4;
            }

            if (err)
            {
                OutLog(" !!-2 設定した情報を確認してください。 x=" + ei.ToString());
                return -1;
            }

            // Parameters go in first, then the SVs in the order they were added to the pending
            // list.
            trace_class.set_parameter(str, ival, repv);

            for (int i = 0; i < svid_count; i++)
            {
                svid = n_svid_list[i];
                trace_class.add_svid(svid);
            }

            return 0;
        }

        private void btnS2F23_Click(object sender, EventArgs e)
        {
            int ei;

            // Stores trace_class under its own trid first; the S2F23 is sent only if that store
            // does not return a negative value.
            ei = EngAPI.M_TRACE.set(trace_class.trid, trace_class);
            if (ei < 0)
            {
                OutLog("  !! trace info setting error");
                return;
            }
            class_SendS2F23 send_class = new class_SendS2F23();

            // The callback and the value 223 go with the message; callback_S2F23 logs the value it
            // receives as upara.
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);

            OutLog("  send_class.send_S2f23() ei = " + ei.ToString());
        }

        /// <summary>
        /// Held in a static field, so the delegate stays reachable while the engine may still call
        /// it after the handler returns.
        /// </summary>
        static class_CALLBACK.callback_S2F24 cback_s2f23 = new CYVADOR.class_CALLBACK.callback_S2F24(callback_S2F23);
        private static Int32 callback_S2F23(int end_status, int tiaack, uint upara)
        {
            DshLog.log("  ! send_class send_S2F23 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara  = " + upara.ToString() + "\n");
            // tiaack is logged only when end_status is 0.
            if (end_status == 0)
                DshLog.log("    tiaack = " + tiaack.ToString() + "\n");
            return 0;
        }

        /// <summary>
        /// Fills the display lists with every SV whose format is non-zero, and the pending list
        /// (n_svid_list, n_svid) set_trinfo traces with the same SVs.
        /// </summary>
        private void btn_AllSet_Click(object sender, EventArgs e)
        {
            int ei;
            int i,j;
            TV_INFO sv_t;
            uint sv_id;

            // The pending list is rebuilt from scratch; j and n_svid rise together, so j ends
            // equal to n_svid.
            lstSvId.Items.Clear();
            lstSvIdName.Items.Clear();
            n_svid = 0;

            j = 0;
            for (i = 0; i < svid_count; i++)
            {
                sv_id = svid_list[i];
                sv_t = new TV_INFO();
                // If any SV cannot be read, the loop stops: SVs added before it stay in the
                // pending list, and txtSvCount is not updated.
                ei = EngAPI.M_SV.get(sv_id, ref sv_t);
                if ( ei < 0 )
                {
                    OutLog( "!!! SVID : " + sv_id.ToString() + " not found");
                    return;
                }
                // Only SVs whose format differs from HSMS.ICODE_L are added.
                if (sv_t.format != HSMS.ICODE_L)
                {
                    lstSvId.Items.Add(svid_list[i].ToString());
                    lstSvIdName.Items.Add(svname_list[i]);
                    n_svid_list[n_svid] = svid_list[i];
                    n_svname_list[n_svid] = svname_list[i];
                    n_svid++;
                    j++;
                }
                sv_t.Dispose();
            }
            OutLog(" # of SVID = " + j.ToString());
            txtSvCount.Text = j.ToString();
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }
        private void refresh_val()
        {

        }

        /// <summary>
        /// Stores three fixed trace ids, "TRACE1", "1234567890" and "TRACE99", each with DSPER
        /// "00000100", TOTSMP 30, REPGSZ 3 and two SVs; these are the ids the multi-send buttons
        /// fetch. A failure on either of the first two stops the rest.
        /// </summary>
        private void setup_trinfo()
        {
            int ei;
            int ival, repv;
            System.UInt32 svid;
            string str;

            trace_class.clear();

            ival = 30;
            repv = 3;

            svid_count = 2;

            str = "00000100";

            svid = 0x2000;
            System.UInt32 sv2 = 0x2002;
            System.UInt32 sv99 = 0x2011 ;

            trace_class.clear();
            trace_class.trid = "TRACE1";
            trace_class.set_parameter(str, ival, repv);
            trace_class.add_svid(sv2);
            trace_class.add_svid(svid);
            ei = EngAPI.M_TRACE.set(trace_class.trid, trace_class);
            if (ei < 0)
            {
                OutLog("trid-1 NG");
                return;
            }

            trace_class.clear();
            trace_class.trid = "1234567890";
            trace_class.set_parameter(str, ival, repv);
            trace_class.add_svid(svid);
            trace_class.add_svid(sv2);
            ei = EngAPI.M_TRACE.set(trace_class.trid, trace_class);
            if (ei < 0)
            {
                OutLog("trid-2 NG");
                return;
            }

            trace_class.clear();
            trace_class.trid = "TRACE99";
            trace_class.set_parameter(str, ival, repv);
            trace_class.add_svid(svid);
            trace_class.add_svid(sv99);
            ei = EngAPI.M_TRACE.set(trace_class.trid, trace_class);
            if (ei < 0)
            {
                OutLog("trid-2 NG");
            }
            // trace_class is left empty afterwards, so btnEnable and btnS2F23 need a fresh set or
            // get.
            trace_class.clear();
            return;

        }

        private void btn3IDSet_Click(object sender, EventArgs e)
        {
            setup_trinfo();

            // Reloads the lists so the new ids appear, with the first one selected.
            setup_list(0);
        }

        /// <summary>
        /// Fetches and sends the three fixed ids in order: TRACE1, 1234567890, TRACE99. The first
        /// failed get or send stops the rest; one send_class object is used for all three sends.
        /// </summary>
        private void btnS2F23_M_Click(object sender, EventArgs e)
        {
            int ei;
            class_SendS2F23 send_class = new class_SendS2F23();

            trace_class.clear();

            ei = EngAPI.M_TRACE.get("TRACE1", ref trace_class); 
            if (ei < 0)
            {
                OutLog("1-st trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("1-st trid send error");
                return;
            }

            // Blocks the UI thread for 100 ms between sends.
            System.Threading.Thread.Sleep(100);

            trace_class.clear();

            ei = EngAPI.M_TRACE.get("1234567890", ref trace_class);
            if (ei < 0)
            {
                OutLog("2-nd trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("2-nd trid send error");
                return;
            }

            System.Threading.Thread.Sleep(100);

            trace_class.clear();
            ei = EngAPI.M_TRACE.get("TRACE99", ref trace_class);
            if (ei < 0)
            {
                OutLog("3-r trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("3-rd trid send error");
            }
            trace_class.clear();
        }

        /// <summary>
        /// Fetches and sends only TRACE1; trace_class is cleared afterwards.
        /// </summary>
        private void btnS2F23_1_Click(object sender, EventArgs e)
        {
            int ei;
            class_SendS2F23 send_class = new class_SendS2F23();

            trace_class.clear();

            ei = EngAPI.M_TRACE.get("TRACE1", ref trace_class);
            if (ei < 0)
            {
                OutLog("1 trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("1 trid send error");
            }
            trace_class.clear();
        }

        /// <summary>
        /// Sends 1234567890 and then TRACE99, with a 100 ms pause between them, and stops at the
        /// first failure.
        /// </summary>
        private void btnS2F23_2_Click(object sender, EventArgs e)
        {
            int ei = 0;
            class_SendS2F23 send_class = new class_SendS2F23();

            trace_class.clear();

            ei = EngAPI.M_TRACE.get("1234567890", ref trace_class);
            if (ei < 0)
            {
                OutLog("1-st trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("1-st trid send error");
                return;
            }

            System.Threading.Thread.Sleep(100);
            trace_class.clear();
            ei = EngAPI.M_TRACE.get("TRACE99", ref trace_class);
            if (ei < 0)
            {
                OutLog("2-nd trid get error");
                return;
            }
            ei = send_class.SendS2F23(trace_class, cback_s2f23, 223);
            if (ei < 0)
            {
                OutLog("2-nd trid send error");
            }
            trace_class.clear();
        }

    }

}
