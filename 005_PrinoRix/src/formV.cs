/*
 * A form for exercising variables held by class_V: the user picks one in cbId, then reads its
 * properties, writes or range-checks the value typed in txtVal, writes a generated array, resizes
 * its array or linked list, and logs each result through DshLog. Most handlers start with get_idx
 * or get_id, which clear the shared v_class and refill it for the selected entry. Later reads of
 * v_class in that handler therefore describe the current selection. cbId index i maps to
 * id_list[i], which is filled in parallel with name_list. The set and check handlers free the
 * unmanaged buffers they create with Marshal.FreeCoTaskMem.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using System.Runtime.InteropServices;
using CYVADOR;

namespace PrinoRix
{
    public partial class formV : Form
    {
        /// <summary>
        /// Bounds both parallel arrays and is passed to get_id_name_list as their capacity.
        /// </summary>
        private const int MAX_ID = 700;
        /// <summary>
        /// Count of elements setup_int4_list fills, so it must not exceed int4_list's length of
        /// 5000.
        /// </summary>
        private const int MAX_ARRAY_SIZE = 5000;
        /// <summary>
        /// id_list[i] and name_list[i] describe the same variable, and combo item i shows
        /// name_list[i], so cbId.SelectedIndex indexes id_list directly.
        /// </summary>
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];

        /// <summary>
        /// Shared scratch record, cleared and refilled by get_id, so its contents belong to
        /// whichever ID was looked up last.
        /// </summary>
        private TV_INFO v_class = new TV_INFO();
        /// <summary>
        /// Element count passed to IntsToFormatData by btnSetArrayVal_Click; it starts at 5000 and
        /// becomes 100 once a resize button is pressed.
        /// </summary>
        private int new_asize = 5000;

        /// <summary>
        /// Non-null while a grid form opened by btnShowDgv_Click is tracked; WndProc clears it
        /// again.
        /// </summary>
        formDgv f_dgv = null;


        /// <summary>
        /// Source values for the array write, filled by setup_int4_list with i + 5, so element 0 is
        /// 5 and element 4999 is 5004.
        /// </summary>
        int[] int4_list = new int[5000];

       /// <summary>
       /// Link-list length sent to resize_V_Linklist, taken from txtListSize or set to 0.
       /// </summary>
       int max_list_size = 8;
       /// <summary>
       /// Holds eight entries, so txtVidCount must be 8 or less for btnSetListOne_Click's loop over
       /// list_vid.
       /// </summary>
       uint[] list_vid = new uint[8];

        /// <summary>
        /// Start values for btnVset_Click, kept across clicks; one click adds 100 steps, so t1 goes
        /// from 1000 to 11000 and t4 from 40000 to 90000.
        /// </summary>
        int t1 = 1000;
        int t2 = 2000;
        int t3 = 30000;
        int t4 = 40000;

        public int eqid;

        private formMain fm;
        private int id_count;

        public formV()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Docks the form at the top, beside the main form, then loads IDs and names and selects
        /// the first entry. That selection fires cbId_SelectedIndexChanged; with no IDs nothing is
        /// selected and refresh_val returns early.
        /// </summary>
        private void formV_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            // Puts this form's left edge at the main form's right edge.
            this.Left = fm.Left + fm.Width;
            id_count = class_V.get_id_name_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
            refresh_val();
        }

        /// <summary>
        /// Clears the global reference and re-enables the main form's btnV so the form can be
        /// opened again, then flags any open grid form and resets the FX_V form info.
        /// </summary>
        private void formV_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fV = null;
            fm.btnV.Enabled = true;
            post_closing();

            class_form_info.reset_form_info(class_form_info.FX_V);
        }
        

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Appends a newline, so strings that already end in "\n", as in btnGetList_Click, produce
        /// a blank line after them.
        /// </summary>
        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Sentinel returned by get_id and get_idx when there is no usable selection.
        /// </summary>
        public const uint UNDEFID = 0xffffffff;

        /// <summary>
        /// Same as get_id, but on success also logs the variable's name and vid; on failure nothing
        /// extra is logged.
        /// </summary>
        private uint get_idx()
        {
            uint id = get_id();
            if (id == UNDEFID) return id;

            OutLog("  vid : " + v_class.name + " (" + v_class.vid.ToString() + ")");

            return id;
        }

        /// <summary>
        /// Clearing first means v_class never keeps an earlier selection's record when this lookup
        /// fails. It returns UNDEFID for no selection (index -1) or when class_V.get leaves valid
        /// false; the check relies on v_class.valid, not retc.
        /// </summary>
        private uint get_id()
        {
            v_class.clear();

            if (cbId.SelectedIndex < 0) return UNDEFID;

            uint id = id_list[cbId.SelectedIndex];

            int retc = class_V.get(id, ref v_class);
            if (!v_class.valid)
            {
                OutLog("!! dvid invalid");
                return UNDEFID;
            }

            return id;
        }

        /// <summary>
        /// Refetches the list into id_list and name_list and logs each entry; index 3 with ID 42
        /// logs "     3. =    42 " followed by the name. cbId's items are not rebuilt here.
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- VID List -----");
            int idcnt = CYVADOR.class_V.get_id_name_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < idcnt; i++)
            {
                OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i].ToString().PadLeft(5) + " " + name_list[i] + "\n");
            }
        }

        private void btnGetAll_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            disp_v_info.disp_class_V(v_class);
        }



        private void btnGetName_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (!v_class.valid) return;

            OutLog("    vname = " + v_class.name);
        }



        /// <summary>
        /// Converts txtVal's text into a buffer laid out for the variable's format. It is applied
        /// to v_class first, and only if that returns a non-negative code is it sent to class_V for
        /// the ID. The buffer is freed on both paths.
        /// </summary>
        private void btnSetVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;

            string str = txtVal.Text;

            IntPtr val_ptr = class_dsh_lib.StringToFormatData(str, v_class.format);

            int retc = v_class.set_value(val_ptr);

            if (retc < 0) OutLog("  !! set error");
            else
            {
                class_V.set_value(id, val_ptr);
                OutLog("  set OK");
            }

            Marshal.FreeCoTaskMem(val_ptr);

        }



        /// <summary>
        /// Formats the current value as text. When the variable links other variables, it also logs
        /// their count and lists each through disp_linked_var.
        /// </summary>
        private void btnGetVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            string outputString = "";
            int retc = CYVADOR.class_V_LIB.get_value_by_format(v_class, ref outputString);
            OutLog(outputString);
            
            // R1R7 Link Func
            if (v_class.link_v_count > 0)
            {
                OutLog("      - LIST items - v count = " + v_class.link_v_count.ToString());

                disp_v_info.disp_linked_var(v_class.link_v_count, v_class.link_vid_list, 0);
            }
        }


        private void btnGetNominal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;

            // Passes asize so array variables print every element, not just the first.
            string str = class_dsh_lib.ptr_to_string_by_format(v_class.nominal, v_class.format, v_class.asize);

            OutLog("    nominal = " + str);
        }

        private void btnGetMin_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (!v_class.valid) return;

            string str = class_dsh_lib.ptr_to_string_by_format(v_class.min, v_class.format, v_class.asize);
            OutLog("    min     = " + str);
        }

        private void btnGetMax_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (!v_class.valid) return;

            string str = class_dsh_lib.ptr_to_string_by_format(v_class.max, v_class.format, v_class.asize);
            OutLog("    max     = " + str);
        }

        private void btnGetFormat_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;

            OutLog("    vname = " + v_class.name);
            // Logs the readable name of the numeric format code.
            OutLog("    fmt   = " + HSMS.get_ic_name(v_class.format));
        }

        private void btnGetArraySize_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;

            OutLog("    size    = " + v_class.asize.ToString());
        }

        private void btnCheckVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;

            string str = txtVal.Text;
            IntPtr val_ptr = class_dsh_lib.StringToFormatData(str, v_class.format);

            // Return codes: 0 means within range, -2 below min, -3 above max; any other value is
            // logged as an ID error.
            int retc = v_class.check_value(val_ptr);
            if (retc == 0)          // OK
            {
                OutLog("        min >= val <= max");
            }
            else if (retc == -2)    // min>val
            {
                OutLog("        min < val");
            }
            else if (retc == -3)     // val>max
            {
                OutLog("        val > max");
            }
            else OutLog("  !! id error");

            Marshal.FreeCoTaskMem(val_ptr);

        }

        private void btnGetUnits_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (v_class == null) return;
            OutLog("    units = " + v_class.units);
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }


        /// <summary>
        /// Shows the selected variable's current value in txtVal; with no valid selection txtVal
        /// keeps its previous text.
        /// </summary>
        private void refresh_val()
        {
            uint id = get_id();
            if (id == UNDEFID) return;


            txtVal.Text = class_dsh_lib.ptr_to_string_by_format(v_class.value, v_class.format);
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // FormClosing
            //
            switch (m.Msg)
            {
                // Message 3009 is treated as the grid form's closing notice: the button is
                // re-enabled and the reference dropped. Every message, handled or not, still goes
                // to base.WndProc.
                case 3009:
                    btnShowDgv.Enabled = true;
                    f_dgv = null;
                    break;
                default:
                    break;
            }
            base.WndProc(ref m);
        }


		//  ====================================================================

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            // f_caller gives the grid form this window to notify, and XDGV_V picks its variable
            // view. The button stays disabled until WndProc sees message 3009, so only one grid is
            // opened from this button at a time.
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_V);
            btnShowDgv.Enabled = false;
            f_dgv.Show();

        }

        private void post_closing()
        {
            // Only sets the grid form's close flag; the grid form acts on it itself.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }
  

        private void btnGetArrayVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            // Array formatting needs a valid record, so the handler stops when the lookup failed.
            if (!v_class.valid) return;

            get_array_value_by_format();
        }


 


        //=====================================

        void setup_int4_list()
        {
            for (int i = 0; i < MAX_ARRAY_SIZE; i++)
            {
                int4_list[i] = i + 5;
            }

        }



        //===============

        private void btnSetArrayVal_Click(object sender, EventArgs e)
        {
            // The buffer is built from int4_list, which is refilled on every click before the
            // variable is looked up.
            setup_int4_list();
            uint id = get_idx();
            if (v_class == null) return;

            // Each element is written in the variable's own format, a 0 byte after the last one.
            IntPtr val_ptr = class_dsh_lib.IntsToFormatData(int4_list, new_asize, v_class.format);

            // As in btnSetVal_Click, the write is tried on v_class before it is sent to class_V,
            // and the buffer is freed afterwards.
            int retc = v_class.set_value(val_ptr);


            if (retc < 0) OutLog("  !! set error");
            else
            {
                class_V.set_value(id, val_ptr);
                OutLog("  set OK");
            }

            Marshal.FreeCoTaskMem(val_ptr);

        }




        //===================================== get array data
        private void get_array_value_by_format()
        {
            // Number of elements to render, taken from the variable's array size.
            int kosuu = v_class.asize;

            // L and A formats are not rendered element by element; a zero value pointer is
            // reported as having no data.
            if (v_class.format == HSMS.ICODE_L || v_class.format == HSMS.ICODE_A)
            {
                OutLog("!! this variable : L or A , no operation");
            }
            else if (v_class.value == IntPtr.Zero)
            {
                OutLog(" !! no data");
            }
            else
            {
                OutLog("    value = " + class_dsh_lib.FormatDataToString(v_class.value, kosuu, v_class.format));
            }

        }




        private void btnChangeSize_Click(object sender, EventArgs e)
        {
            // new_asize also becomes 100, so later array writes send 100 elements instead of 5000.
            new_asize = 100;            // hard coding
            uint id = get_idx();

            // Resizes by the looked-up ID; when get_idx fails this is UNDEFID.
            int retc = class_V.resize_V_array(id, new_asize);
            if (retc < 0)
            {
                OutLog("!! ec_class.resize_array() error");
            }

        }

        private void btnChangeSizeZero_Click(object sender, EventArgs e)
        {
            new_asize = 100;            // hard coding
            uint id = get_idx();

            int retc = class_V.resize_V_array(id, new_asize);
            if (retc < 0)
            {
                OutLog("!! v_class.resize_array() error");
            }

        }

		//////////////////// R1R7 
        void setup_vid_list()              // set vid from list
        {
            // Fills list_vid in descending order: index 0 is 20007 and index 7 is 20000.
            list_vid[0] = 20007;            // TEST
            list_vid[1] = 20006;            // TEST
            list_vid[2] = 20005;            // TEST
            list_vid[3] = 20004;            // TEST
            list_vid[4] = 20003;            // TEST
            list_vid[5] = 20002;            // TEST
            list_vid[6] = 20001;            // TEST
            list_vid[7] = 20000;            // TEST

            // set vid values
            CYVADOR.class_V.set_value(1601, 201);
            // With the call above, IDs 1601 to 1608 receive these fixed values each time a list
            // button runs setup_vid_list.
            CYVADOR.class_V.set_value(1602, 200);
            CYVADOR.class_V.set_value(1603, 3111);
            CYVADOR.class_V.set_value(1604, 15829);
            CYVADOR.class_V.set_value(1605, 15859);
            CYVADOR.class_V.set_value(1606, 15812);
            CYVADOR.class_V.set_value(1607, 15826);
            CYVADOR.class_V.set_value(1608, 15808);

        }

        private void btnVidListSize_Click(object sender, EventArgs e)
        {
            // int.Parse throws FormatException if the text is not an integer, so nothing is
            // resized.
            int size = int.Parse(txtListSize.Text.Trim());
            max_list_size = size;
            setup_vid_list();
            uint id = get_idx();

            // Uses v_class.vid from the lookup rather than the returned id.
            int porc = class_V.resize_V_Linklist(v_class.vid, max_list_size);
            if (porc < 0)
            {
                OutLog("resize_L_VidList() error");
            }
            else
            {
                OutLog("resize_L_VidList() OK");
            }
        }

        private void btnVidListSizeZero_Click(object sender, EventArgs e)
        {
            // Requests a linked list of length 0 for the selected variable.
            max_list_size = 0;
            uint id = get_idx();

            int porc = class_V.resize_V_Linklist(v_class.vid, max_list_size);
            if (porc < 0)
            {
                OutLog("resize_L_VidListZero() error");
            }
            else
            {
                OutLog("resize_V_Linklist() OK");
            }
        }

        // set vid list
        //
        private void btnSetListOne_Click(object sender, EventArgs e)
        {
            // Starting at 1 means OK is logged only when the last call returned 0; with a count of
            // 0 the loop never runs and nothing is logged.
            int porc = 1;
            setup_vid_list();
            uint id = get_idx();

            int openum = int.Parse(txtVidCount.Text.Trim());
            for (int k = 0; k < openum; k++)
            {
                // Position k gets list_vid[k]; a count of 3 sets 20007, 20006 and 20005 at
                // positions 0, 1 and 2. The loop stops at the first negative return.
                porc = class_V.set_V_Linklist(v_class.vid, list_vid[k], k);
                if (porc < 0)
                {
                    OutLog("set_L_VidList() error  i=" + k.ToString());
                    break;
                }
            }

            if (porc == 0)
            {
                OutLog("set_L_VidList() OK");
            }

        }

        private void btnSetListAll_Click(object sender, EventArgs e)
        {
            int kosuu = int.Parse(txtVidCount.Text.Trim());

            setup_vid_list();
            uint id = get_idx();

            // Sends the first kosuu entries of list_vid in one call instead of one call per
            // position.
            int porc = class_V.set_V_Linklist_all(v_class.vid, list_vid, kosuu);
            if (porc < 0)
            {
                OutLog("set_L_VidList() error");
            }
            else
            {
                OutLog("set_L_VidList() OK");
            }


        }
        /// <summary>
        /// IDs written by btnVset_Click, assigned at the start of each click.
        /// </summary>
        uint id1, id2,id3, id4;
        private void btnVset_Click(object sender, EventArgs e) 
        {
            id1 = 1;
            id2 = 2;
            id3 = 8207;
            id4 = 8300;
            int i = 0;
            string str;
            // Each of the 100 rounds writes the four counters as strings and then advances them.
            // On the first click round 0 writes 1000, 2000, 30000 and 40000, and round 99 writes
            // 10900, 21800, 59700 and 89500.
            for (i = 0; i < 100; i++)
            {
                str = t1.ToString();
                class_V.set_value(id1, str);
                str = t2.ToString();
                class_V.set_value(id2, str);
                str = t3.ToString();
                class_V.set_value(id3, str);
                str = t4.ToString();
                class_V.set_value(id4, str);
                OutLog("i=" + i.ToString());
                t1 += 100;
                t2 += 200;
                t3 += 300;
                t4 += 500;
            }

        }



    }
}
