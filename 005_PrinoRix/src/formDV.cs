/*
 * Lets the user pick a data variable from a combo box filled from EngAPI.M_DV's id/name list, then
 * read or write that variable through a single shared TV_INFO record. Almost every handler first
 * calls get_idx, which goes through get_id to re-read the selected variable into dv_class, and
 * only then reads dv_class fields, so that call must come before any field access. Writes turn
 * text or prepared arrays into unmanaged memory and apply it to dv_class first; the same pointer
 * goes to EngAPI.M_DV.set_value only when that succeeds. The link-list buttons act on dv_class.vid
 * from the last lookup and re-read dv_class after a success. Closing disposes dv_class,
 * unregisters the form, re-enables the main form's button and flags any open grid form to close.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using CYVADOR;

namespace PrinoRix
{
    public partial class formDV : Form
    {
        // *********************************************************** CYVADOR_driver
        public int eqid;        // 装置ID
        /// <summary>
        /// Main form, taken from formMain.fm at load; used for placement and to re-enable its btnDv
        /// on close.
        /// </summary>
        formMain fm;
        /// <summary>
        /// Number of entries filled into id_list/name_list; combo item i and id_list[i] share the
        /// index i.
        /// </summary>
        int     id_count;       // GetDvIDList の返戻値
        /// <summary>
        /// Capacity of both lists, also passed as the fill limit to get_id_name_list.
        /// </summary>
        private const int MAX_ID = 4096;
        /// <summary>
        /// Returned by get_id when the looked-up variable is not valid; callers compare against it.
        /// </summary>
        public const uint UNDEFID = 0xffffffffu;
        uint[] id_list    = new uint[MAX_ID];       // ID = Varible ID list 
        string[] name_list = new string[MAX_ID];    // Varible name = id name list 
        /// <summary>
        /// Shared record overwritten by every get_id call and by EngAPI.M_DV.get after link-list
        /// changes; disposed on closing.
        /// </summary>
        TV_INFO dv_class = new TV_INFO();          // VAR_ID class set
        // *********************************************************** 
        const int MAX_ARRAY_SIZE = 256;
        /// <summary>
        /// Size used by btnChangeSize, which sets it to 100 before every resize.
        /// </summary>
        int new_asize = 256;
        formDgv f_dgv = null;
        /// <summary>
        /// Source buffers for btnSetArrayVal, one per element width; only the first dv_class.asize
        /// entries are copied, so asize must not exceed 256.
        /// </summary>
        int[]   int4_list = new int[MAX_ARRAY_SIZE];
        short[] int2_list = new short[MAX_ARRAY_SIZE];
        byte[]  int1_list = new byte[MAX_ARRAY_SIZE];
        // ----------------------------------------------------------
        private int max_list_size = 8;
        /// <summary>
        /// Holds exactly 8 VIDs, so btnSetListOne needs txtVidCount at most 8 or list_vid[i] goes
        /// out of range.
        /// </summary>
        uint[]  list_vid = new uint[8];
        // ---------------------------------------
        public formDV()
        {
            InitializeComponent();
        }

        private void formDV_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            // Docks the form at the top of the screen, just right of the main form.
            this.Left = fm.Left + fm.Width;

            // *********************************************************** Driver init
            // ----------- nos
            id_count = EngAPI.M_DV.get_id_name_list(id_list,name_list,MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i=0; i<id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                // Setting SelectedIndex raises SelectedIndexChanged, which already runs
                // refresh_val for that entry.
                cbId.SelectedIndex = 0;
            }
            // ---------------- 表示 [Lotid]
            if (id_count > 3) cbId.SelectedIndex = 3;
            // Loads the selected variable's value into txtVal; with an empty list nothing is
            // selected and nothing is read.
            if (id_count > 0) refresh_val();
            // *********************************************************** 

        }

        private void formDV_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Disposes the shared record, then clears the global reference, re-enables the main
            // button and flags the grid form.
            dv_class.Dispose();
            class_formid.fDV = null;
            fm.btnDv.Enabled = true;            // formMain disp
            post_closing();
            class_form_info.reset_form_info(class_form_info.FX_DV);
        }
        // --------------------------------------------------------------------
        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Every log line gets a trailing newline here.
        /// </summary>
        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        // *********************************************************** CYVADOR_driver
        private uint get_idx()
        {
            // ---------------- comboBoxの選択indexから、id=ipid を求める
            uint id;

            // The invalid case is already logged inside get_id, so only a valid lookup logs name
            // and vid.
            id = get_id();
            if (id != UNDEFID)        // comboBoxのindex=0 が []
                OutLog("  vid : " + dv_class.name + " (" + dv_class.vid + ")");
            return id;
        }
        // *********************************************************** 

        private uint get_id()
        {
            // idx から id=vid を求める
            dv_class.clear();
            // Needs a combo selection; a SelectedIndex of -1 would be out of range for id_list.
            uint id = id_list[cbId.SelectedIndex];  // loid; pid 取得
            // Validity is judged from dv_class.valid afterwards, not from the returned n.
            int n = EngAPI.M_DV.get(id, ref dv_class);       // DV_CLASSに一括取得
            if (dv_class.valid==false)
            {
                OutLog("!! dvid invalid");
                return UNDEFID;
            }
            return id;
        }
        
        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- DVID List -----");
            uint id = get_idx();

            // Re-reads both arrays without rebuilding the combo; index is right-aligned to 3
            // characters and id to 5.
            int n = EngAPI.M_DV.get_id_name_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < n; i++)
            {
                OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i].ToString().PadLeft(5) + " " + name_list[i] + "\n");
            }
        }
        private void btnGetAll_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            // Displays whatever get_idx left in dv_class.
            disp_v_info.disp_class_DV(dv_class);
        }
        private void btnGetName_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (dv_class.valid==false) return;
            OutLog("    vname = " + dv_class.name);
        }

        // ==========================================
        private void btnSetVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (dv_class.valid==false) return;
            string str = txtVal.Text;

            // stringをmarshalに変換
            IntPtr ptr = class_dsh_lib.StringToFormatData(str, dv_class.format);
            // API dv_class.set_value(ptr) , EngAPI.M_DV.set_value(id, ptr)
            int rev = dv_class.set_value(ptr);
            // A negative result from the local record means the value was rejected, and then the
            // engine is not written.
            if (rev < 0) OutLog("  !! set error");
            else
            {
                EngAPI.M_DV.set_value(id, ptr);
                OutLog("  set OK");
            }
            // Released after both branches, so the converted buffer is freed whether or not the
            // set succeeded.
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
        }
        private void btnGetVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            string str = "";
            // The formatted string is logged even after a negative (range) result.
            int rev = class_V_LIB.get_value_by_format(dv_class, ref str);
            if (rev < 0) 
            {
                OutLog("!!  val :  min /  max error");
            }
            OutLog(str);
            // Variables linked to this one are listed only when the link count is positive.
            if (dv_class.link_v_count > 0)
            {
                OutLog("      - LIST items - v count = " + dv_class.link_v_count);
                disp_v_info.disp_linked_var(dv_class.link_v_count, dv_class.link_vid_list, 0);
            }
        }
        
        private void btnGetNominal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            // nominal, min and max are pointers decoded by format over asize elements.
            string str = class_dsh_lib.ptr_to_string_by_format(dv_class.nominal, dv_class.format, dv_class.asize);
            OutLog("    nominal = " + str);
        }
        private void btnGetMin_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            string str = class_dsh_lib.ptr_to_string_by_format(dv_class.min, dv_class.format, dv_class.asize);
            OutLog("    min     = " + str);
        }
        private void btnGetMax_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            string str = class_dsh_lib.ptr_to_string_by_format(dv_class.max, dv_class.format, dv_class.asize);
            OutLog("    max     = " + str);
        }
        private void btnGetFormat_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            OutLog("    vname = " + dv_class.name);
            // Turns the numeric format code into its item-code name.
            OutLog("    fmt   = " + HSMS.get_ic_name(dv_class.format));
        }
        private void btnGetArraySize_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            OutLog("    size    = " + dv_class.asize);
        }
        private void btnCheckVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            id = get_idx();
            if (dv_class.valid==false) return;
            string str = txtVal.Text;

            // stringをmarshalに変換
            IntPtr ptr = class_dsh_lib.StringToFormatData(str, dv_class.format);
            // API dv_class.check_value(void *n); EngAPI.M_DV.check_value(id, ptr);
            int rev = dv_class.check_value(ptr);
            // Only the three known check results get a message; any other value is logged as an id
            // error.
            if (rev == (int)TV_CHECK_RESULT.TV_CHECK_RESULT_FINE) 
            {
                OutLog("        min >= val <= max");
            }
            else if (rev == (int)TV_CHECK_RESULT.TV_CHECK_RESULT_ERROR_UNDER) 
            {
                OutLog("        min < val");
            }
            else if (rev == (int)TV_CHECK_RESULT.TV_CHECK_RESULT_ERROR_OVER)
            {
                OutLog("        val > max");
            }
            else OutLog("  !! id error");

            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
        }
        private void btnGetUnits_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            if (dv_class.valid==false) return;
            OutLog("    units = " + dv_class.units);
        }

        // 表示ｺｰﾄﾞにしたら自動で .value 読込みしている
        // ====================================================
        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Any change of selection reloads the value box.
            refresh_val();
        }
        private void refresh_val()
        {
            uint id = get_id();   // id:DVID pid:配列ｻｲｽﾞのｲﾝﾃﾞｯｸｽ
            if (id == UNDEFID) return;

            // Formats dv_class.value using the variable's own format code.
            txtVal.Text = class_dsh_lib.ptr_to_string_by_format(dv_class.value, dv_class.format);
        }

        // *******************************************************************
        // DshDGV Interface
        // *******************************************************************
        //DshDgvLib
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            int Msg = m.Msg;
            // Message 3009 is handled as notice that the grid form closed: the show button comes
            // back and the reference is dropped.
            if (Msg == 3009)   // DGVからのメッセージ
            {
                // DshDGV で Close した時の処理  
                btnShowDgv.Enabled = true;
                f_dgv = null;
            }
            // WndProc の基本処理を呼ばす。
            base.WndProc(ref m);
        }
        //  --------------------------------------------------------------
        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            // Registers this form as caller so the grid can send the close message, and blocks a
            // second grid until then.
            f_dgv = new formDgv();       // DshDgv画面 表示
            f_dgv.f_caller = this;  //   このフォームを登録
            f_dgv.set_XDGV(formDgv.XDGV_DV);       //   窓の設定 = Bit1 
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }
        private void post_closing()
        {
            // close_flag = 1 asks an open grid form to close along with this one.
            if (f_dgv != null) f_dgv.close_flag = 1;     //　DGV_CLOSE
        }


        // *********************************************************** CYVADOR_driver
        private void btnGetArrayVal_Click(object sender, EventArgs e)
        {
            uint id = get_idx();

            if (dv_class.valid == false) return;
            // Runs only the format and null-value checks of get_array_value_by_format.
            get_array_value_by_format();

        }



        // *********************************************************** 
        private void setup_int4_list()
        {
            // Pattern i + 5, so entry 0 is 5 and entry 255 is 260.
            for (int i = 0; i < MAX_ARRAY_SIZE; i++)
            {
                int4_list[i] = i + 5;
            }
        }
        private void setup_int2_list()
        {
            for (int i = 0; i < MAX_ARRAY_SIZE; i++)
            {
                // Pattern i + 7, so entry 0 is 7 and entry 255 is 262.
                int2_list[i] = (short)(i + 7);
            }

        }
        private void setup_int1_list()
        {
            for (int i = 0; i < MAX_ARRAY_SIZE; i++)
            {
                // Pattern i + 9 wraps as a byte: i = 250 gives 259, stored as 3.
                int1_list[i] = (byte)(i + 9);
            }
        }
        // *********************************************************** 
        private void btnSetArrayVal_Click(object sender, EventArgs e)
        {
            setup_int1_list();
            setup_int2_list();
            setup_int4_list();
            uint id = get_idx();
            if (dv_class.valid == false) return;

            // Bytes per element for the format; the buffer holds asize × dlen, e.g. asize 10 with
            // dlen 2 gives 20 bytes holding 7 to 16.
            int dlen = HSMS.D_GetItemCodeSize(dv_class.format);
            IntPtr ptr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(dv_class.asize * dlen);

            // Widths other than 1, 2 or 4 skip the copy and pass the buffer as allocated.
            switch (dlen)
            {
                case 1:
                    System.Runtime.InteropServices.Marshal.Copy(int1_list, 0, ptr, dv_class.asize);
                    break;
                case 2:
                    System.Runtime.InteropServices.Marshal.Copy(int2_list, 0, ptr, dv_class.asize);
                    break;
                case 4:
                    System.Runtime.InteropServices.Marshal.Copy(int4_list, 0, ptr, dv_class.asize);
                    break;
            }

            int rev = dv_class.set_value(ptr);

            if (rev < 0) OutLog("  !! set error");
            else
            {
                EngAPI.M_DV.set_value(id, ptr);
                OutLog("  set OK");
            }


            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
        }


        private void get_array_value_by_format()
        {
            int size = dv_class.asize;
            // List (L) and ASCII (A) variables are not treated as numeric arrays here.
            if ((dv_class.format == (int)CYVADOR.HSMS.HSMS_FORMAT.L)
            || (dv_class.format == (int)CYVADOR.HSMS.HSMS_FORMAT.A))
            {
                OutLog("!! this variable : L or A , no operation");
                return;
            }
            if (dv_class.value == IntPtr.Zero)
            {
                OutLog(" !! no data");
                return;
            }
        }
        // *********************************************************** 
        private void btnChangeSize_Click(object sender, EventArgs e)
        {
            new_asize = 100;
            uint id = get_idx();
            // dv_class is not re-read, so its asize keeps the old size until the next lookup.
            int rev = EngAPI.M_DV.resize_V_array(id, new_asize);
            if (rev < 0)
            {
                OutLog("!! dv_class.resize_array() error");
                return;
            }
        }
        private void btnChangeSizeZero_Click(object sender, EventArgs e)
        {
            uint id = get_idx();
            int rev = EngAPI.M_DV.resize_V_array(id, 0);
            if (rev < 0)
            {
                OutLog("!! dv_class.resize_array_ZERO() error");
                return;
            }
        }
        // *********************************************************** 
        private void setup_vid_list()
        {

            // VIDs are placed in descending order, so position 0 holds the highest one.
            list_vid[0] = 8608;
            list_vid[1] = 8607;
            list_vid[2] = 8606;
            list_vid[3] = 8605;
            list_vid[4] = 8604;
            list_vid[5] = 8603;
            list_vid[6] = 8602;
            list_vid[7] = 8601;

            // Each listed VID gets a value in the engine before it is linked.
            EngAPI.M_DV.set_value(8601, (uint)201);
            EngAPI.M_DV.set_value(8602, (uint)200);
            EngAPI.M_DV.set_value(8603, (uint)3111);
            EngAPI.M_DV.set_value(8604, (uint)15829);
            EngAPI.M_DV.set_value(8605, (uint)15859);
            EngAPI.M_DV.set_value(8606, (uint)15812);
            EngAPI.M_DV.set_value(8607, (uint)15826);
            EngAPI.M_DV.set_value(8608, (uint)15808);
        }
        // *********************************************************** 
        private void btnVidListSize_Click(object sender, EventArgs e)
        {
            // int.Parse throws on empty or non-numeric text.
            int n = int.Parse(txtListSize.Text.Trim()); // int型に変換 // リストサイズ = 集合数
            max_list_size = n;

            setup_vid_list();
            // Acts on dv_class.vid from the last lookup, not on a fresh read of the combo
            // selection.
            int rev = EngAPI.M_DV.resize_V_Linklist(dv_class.vid, max_list_size);
            if (rev < 0)
            {
                OutLog("resize_L_VidList() error");
            }
            else
            {
                // Re-reads the record so link_v_count and link_vid_list show the new size.
                EngAPI.M_DV.get(dv_class.vid, ref dv_class);
                OutLog("resize_L_VidList() OK");
            }
        }
        private void btnVidListSizeZero_Click(object sender, EventArgs e)
        {
            max_list_size = 0;

            int rev = EngAPI.M_DV.resize_V_Linklist(dv_class.vid, max_list_size);
            if (rev < 0)
            {
                OutLog("resize_L_VidListZero() error");
            }
            else
            {
                EngAPI.M_DV.get(dv_class.vid, ref dv_class);
                // Keeps the size box matching the list that was just emptied.
                txtListSize.Text = "0";
                OutLog("resize_V_Linklist() OK");
            }
        }
        // *********************************************************** 
        private void btnSetListOne_Click(object sender, EventArgs e)
        {
            // Starts at 1 so that a count of 0 skips the loop and also skips the OK branch;
            // success needs the last call to return 0.
            int rev = 1;
            int cnt = int.Parse(txtVidCount.Text.Trim());
            setup_vid_list();
            for (int i = 0; i < cnt; i++)
            {
                // Puts list_vid[i] at link position i, one call per entry.
                rev = EngAPI.M_DV.set_V_Linklist(dv_class.vid, list_vid[i], i);
                if (rev < 0)
                {
                    OutLog("set_L_VidList() error  i=" + i);
                    break;
                }
            }
            if (rev == 0)
            {
                EngAPI.M_DV.get(dv_class.vid, ref dv_class);
                OutLog("set_L_VidList() OK");
            }
        }
        private void btnSetListAll_Click(object sender, EventArgs e)
        {
            int cnt = int.Parse(txtVidCount.Text.Trim());
            setup_vid_list();
            // Sends the first cnt entries of list_vid in a single call.
            int rev = EngAPI.M_DV.set_V_Linklist_all(dv_class.vid, list_vid, cnt);
            if (rev < 0)
            {
                OutLog("set_L_VidList() error");
            }
            else
            {
                EngAPI.M_DV.get(dv_class.vid, ref dv_class);
                OutLog("set_V_Linklist_all() OK");
            }
        }
    }
}
