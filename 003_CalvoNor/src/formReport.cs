/*
 * Edits report definitions held by the engine's report store (EngAPI.M_RP). Each definition is an
 * RPID, a name and an ordered list of variable IDs. The left grid lists the stored reports. The
 * middle grid shows the variable list of the report being edited, kept locally in
 * L_vid_list/L_vname_list with L_vid_count valid entries. The right grid shows the EC, SV or DV
 * variables chosen by vtype. Cell-click handlers record the current row of each grid in row_list,
 * row_L_vid and row_sel_vid, and the buttons act on those rows. Replace and insert copy the picked
 * variable into the local list, and OK writes the whole definition back to the engine.
 */
using System;
using System.Windows.Forms;
using CYVADOR;
using DSH_GUI;
using System.Net.Sockets;

namespace CalvoNor
{
    public partial class formReport : Form
    {
        /// <summary>
        /// Capacity of every fixed list and the count passed to the engine's get_id_name_list
        /// calls.
        /// </summary>
        const int MAX_SIZE = 2048;
        /// <summary>
        /// Must be assigned before the form is shown, because Load calls fm.set_icon on it.
        /// </summary>
        public formMain fm;
        /// <summary>
        /// Must be assigned before OK or report delete is used, since both flag a pending change on
        /// it.
        /// </summary>
        public formVMenu f_menu;

        /// <summary>
        /// Number of reports last read by get_rpid_list; entry ii of id_list/name_list is shown on
        /// dgvList row ii.
        /// </summary>
        int id_count;
        uint[] id_list = new uint[MAX_SIZE];
        string[] name_list = new string[MAX_SIZE];
        /// <summary>
        /// Pixel height given to each data row by the init_* methods.
        /// </summary>
        int ROW_HEIGHT = 16;
        int ROW_MAX = MAX_SIZE;
        /// <summary>
        /// Size used by resize_list; ROW_MAX, the row count of the report and variable grids,
        /// follows it there.
        /// </summary>
        int current_row_size = MAX_SIZE;

        /// <summary>
        /// Replaces the report arrays, the local variable arrays and p_list with new empty arrays
        /// of current_row_size, so all their contents are dropped.
        /// </summary>
        void resize_list()
        {
            id_list   = new uint[current_row_size];
            name_list = new string[current_row_size];
            ROW_MAX = current_row_size;

            L_vid_list = new uint[current_row_size];
            L_vname_list = new string[current_row_size];

            p_list = new IntPtr[current_row_size];
        }

        // 一覧表定義
        int[] dgvList_size = { 5, 6, 22 };
        /// <summary>
        /// Column widths come from dgvList_size times 8 pixels, so the name column is 22 * 8 = 176
        /// px wide.
        /// </summary>
        string[] dgv_list_header = { "番 号", "RPID", "名 前" };
        /// <summary>
        /// RPID loaded by btnEdit; setup_L_vid_list reads the record under this value.
        /// </summary>
        uint t_rpid;

        /// <summary>
        /// dgvList row chosen by click or double-click; delete and edit act on it.
        /// </summary>
        int row_list;

        uint[]   L_vid_list   = new uint[MAX_SIZE];    // 設定済みの変数IDの一覧表
        string[] L_vname_list = new string[MAX_SIZE];  // 設定済みの変数名の一覧表
        /// <summary>
        /// Valid prefix length of L_vid_list/L_vname_list; entries past it are ignored even if they
        /// hold old data.
        /// </summary>
        int L_vid_count;
        /// <summary>
        /// Target row in dgvVar for replace, insert and delete.
        /// </summary>
        int row_L_vid;

        IntPtr[] p_list = new IntPtr[MAX_SIZE];

        /// <summary>
        /// Record built and written by btnOK, then disposed after the write.
        /// </summary>
        TRP_INFO   rp_info = new TRP_INFO();

        int[] dgvVar_size = { 5, 6, 22 };
        string[] dgv_var_header = { "番 号", "VID", "名 前" };
        /// <summary>
        /// Scratch lists that btnOK fills from the non-blank rows of dgvVar.
        /// </summary>
        uint[]   var_id_list = new uint[MAX_SIZE];
        string[] var_name_list = new string[MAX_SIZE];

        int var_count;
        int vid_count;

        /// <summary>
        /// Variables of the type chosen by vtype, as read from the engine; vid_count entries are
        /// valid.
        /// </summary>
        uint[] vid_list = new uint[MAX_SIZE];
        string[] vname_list = new string[MAX_SIZE];

        /// <summary>
        /// 0 selects EC, 1 SV and 2 DV in get_vid_list.
        /// </summary>
        int vtype;    // EC/DV/SV
        uint vid;
        /// <summary>
        /// Name of the picked reference variable, set by get_dgv_vid together with vvid.
        /// </summary>
        string vv_name = "";

        /// <summary>
        /// Reference-grid row that get_dgv_vid reads; disp_v_list resets it to 0.
        /// </summary>
        int row_sel_vid;

        int[] dgvSelVid_size = { 5, 6, 22 };
        string[] dgvSelVid_header = { "番 号", "VID", "名 前" };
        uint vvid;

        public formReport()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The report list is read before disp_list because disp_list draws id_count rows. SV is
        /// the default reference type. reset_all then clears the edit area to its defaults.
        /// </summary>
        private void formReport_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            Top = 0;
            Left = 0;

            get_rpid_list();
            setup_dgv_var();
            disp_list();

            btnSV_Click(sender, e);

            dgvList[1, 0].Selected = true;
            reset_all();
            // Replaces the designer tooltip on dgvList, since SetToolTip on the same control
            // overwrites the earlier text.
            setup_hint();
        }

        private void formReport_FormClosing(object sender, FormClosingEventArgs e)
        {

        }


        /// <summary>
        /// Reloads the report list from the engine and redraws it; disp_list itself rebuilds the
        /// grid again.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_dgv_list();
            get_rpid_list();
            disp_list();
            class_lib.beep();
        }

        /// <summary>
        /// Soft delete: the record stays in the engine with flag set to 1, and its row shows ***
        /// until it is restored.
        /// </summary>
        private void btnDel_Click(object sender, EventArgs e)
        {
            TRP_INFO info = new TRP_INFO();
            string str_rpid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            if (str_rpid.Trim() == "") return;

            // The cell text comes from id_list, so an RPID above Int32.MaxValue makes
            // Convert.ToInt32 throw here.
            uint rpid = (uint)Convert.ToInt32(str_rpid);
            string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);

            DialogResult result;
            result = MessageBox.Show("ﾚﾎﾟｰﾄID=" + str_rpid + " 名前=" + name + " を削除しますか？", "確認", MessageBoxButtons.YesNo);
            if (result == System.Windows.Forms.DialogResult.No) return;


            int rc = 0;
            // Only a successful read is followed by the write, so a failed get leaves rc non-zero
            // and the row keeps its name.
            rc = EngAPI.M_RP.get(rpid, ref info);
            if (rc == 0)
            {
                info.flag = 1;

                rc = EngAPI.M_RP.set(rpid, info);
                info.Dispose();
            }
            if (rc == 0) dgvList[2, row_list].Value = "***";



            set_change_flag();
            dsh_lib.DshBeep(1, 50);
        }

        /// <summary>
        /// Clears the deletion flag of every row whose name shows ***, not only the selected one.
        /// The engine list is then reread and redrawn.
        /// </summary>
        private void btnRestore_Click(object sender, EventArgs e)
        {
            TRP_INFO info = new TRP_INFO();
            int rc = 0;

            for (int rows = 0; rows < dgvList.RowCount; rows++)
            {

                if (class_dgv.get_dgv_cell_str(dgvList, 2, rows) == "***")
                {
                    // Uses id_list by row index, which holds because disp_list puts id_list[ii] on
                    // row ii.
                    uint rpid = id_list[rows];

                    rc = EngAPI.M_RP.get(rpid, ref info);
                    if (rc == 0)
                    {
                        info.flag = 0;

                        rc = EngAPI.M_RP.set(rpid, info);
                        info.Dispose();
                    }
                }
            }
            get_rpid_list();
            disp_list();
        }



        /// <summary>
        /// Only clears the edit area. The definition is created later when OK writes it.
        /// </summary>
        private void btnNew_Click(object sender, EventArgs e)
        {
            reset_all();
            edtID.Focus();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            int rc = 0;

            // The variable grid is cleared first, so it stays empty when any check below returns
            // early.
            init_dgvVar();

            string str_rpid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            if (str_rpid == "") return;

            if (class_dgv.get_dgv_cell_str(dgvList,2,row_list) == "***")
            {
                MessageBox.Show("!! rpid = "+str_rpid+" は削除されています。確認してください。");
                return;
            }

            t_rpid = (uint)Convert.ToInt32(str_rpid);

            TRP_INFO info = new TRP_INFO();

            // A negative result is treated as a missing record and reported as deleted.
            rc = EngAPI.M_RP.get(t_rpid, ref info);
            if (rc < 0)
            {
                MessageBox.Show("!! rpid = "+str_rpid+" は削除されています。確認してください。");
                return;
            }

            L_vid_count = info.v_count;

            // The local lists keep room for MAX_SIZE entries (replace and insert add after the
            // stored ones) and are filled from the engine record.
            L_vid_list   = new uint[MAX_SIZE];
            L_vname_list = new string[MAX_SIZE];

            if (L_vid_count > 0)
            {
                int ii = 0;
                for (ii=0;ii<L_vid_count;ii++)
                {
                    L_vid_list[ii] = info.vid_list[ii];
                    L_vname_list[ii] = info.vname_list[ii];
                }
            }
            // Writes rows 0 to L_vid_count - 1; later rows stay blank from init_dgvVar above.
            disp_dgvVarList();

            dgvVar.Focus();
            dgvVar[1, 0].Selected = true;

            class_lib.beep();

            // The name goes into the edit box, so saving with OK writes to the RPID in edtID. If
            // that ID was changed, the data lands in a different record.
            string name = dgvList[2, row_list].Value.ToString();

            edtID.Text = t_rpid.ToString();
            edtName.Text = name;
            info.Dispose();
        }

        //======================================================
        // レポートIDの設定  
        //======================================================
        void setup_dgv_list()
        {
            // Builds a 3-column grid with ROW_MAX rows, then replaces the header texts and widths
            // set by class_dgv.
            class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, class_const.cl_RP_header);

            for (int ii = 0; ii < 3; ii++)
            {
                dgvList.Columns[ii].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Columns[ii].HeaderText = dgv_list_header[ii];
                dgvList.Columns[ii].Width = dgvList_size[ii] * 8;
            }

            init_dgvList();
        }
        //======================================================
        // 一覧表を初期化 (レポートID)                   
        //======================================================
        void init_dgvList()
        {
            // Numbers every row from 1 and blanks the ID and name cells, giving the empty look of
            // unused rows.
            for (int ii = 0; ii < dgvList.RowCount; ii++)
            {
                dgvList.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Rows[ii].Height = ROW_HEIGHT;
                dgvList[0, ii].Value = (ii + 1).ToString();
                dgvList[1, ii].Value = "";
                dgvList[2, ii].Value = "";

                dgvList[0, ii].Style.BackColor = class_const.cl_number;
                dgvList[1, ii].Style.BackColor = class_const.cl_item;
                dgvList[2, ii].Style.BackColor = class_const.cl_item;
            }
        }



        int get_rpid_list()
        {
            // id_list and name_list are both passed with MAX_SIZE as their capacity; the return
            // value becomes id_count.
            id_count = EngAPI.M_RP.get_id_name_list(id_list, name_list, MAX_SIZE);
            return id_count;
        }
        int setup_id_list()
        {
            return id_count;
        }

        /// <summary>
        /// Rebuilds the grid, then fills the first id_count rows. With no reports the grid stays
        /// blank and numbered.
        /// </summary>
        void disp_list()
        {
            setup_dgv_list();
            if (id_count > 0)
            {
                init_dgvList();
                for (int ii = 0; ii < id_count; ii++)
                {
                    dgvList[0, ii].Value = (ii + 1).ToString();
                    dgvList.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    dgvList[1, ii].Value = (id_list[ii]).ToString();
                    dgvList[2, ii].Value = name_list[ii];
                }
            }
        }

        /// <summary>
        /// Loads the record for t_rpid into the local lists, sized to exactly v_count entries,
        /// where btnEdit allocates MAX_SIZE.
        /// </summary>
        void setup_L_vid_list(int rpid)
        {
            TRP_INFO info = new TRP_INFO();

            int rc = EngAPI.M_RP.get(t_rpid, ref info);
            if (rc < 0)
            {
                MessageBox.Show("!! rpid = " + rpid + " 見つかりません。確認してください。");
                return;
            }

            L_vid_count = info.v_count;

            L_vid_list   = new uint[L_vid_count];
            L_vname_list = new string[L_vid_count];

            if (L_vid_count > 0)
            {
                int ii = 0;
                for (ii = 0; ii < L_vid_count; ii++)
                {
                    L_vid_list[ii] = info.vid_list[ii];
                    L_vname_list[ii] = info.vname_list[ii];
                }
            }
            info.Dispose();
        }


        /// <summary>
        /// Same layout as the report grid, but with the variable header texts and ROW_MAX rows.
        /// </summary>
        void setup_dgv_var()
        {
            class_dgv.dgv_init(dgvVar, 3, ROW_MAX, 18, class_const.cl_RP_V_header);
            for (int ii = 0; ii < 3; ii++)
            {
                dgvVar.Columns[ii].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar.Columns[ii].HeaderText = dgv_var_header[ii];
                dgvVar.Columns[ii].Width = dgvVar_size[ii] * 8;
            }

            init_dgvVar();
        }

        void init_dgvVar()
        {
            for (int ii = 0; ii < dgvVar.RowCount; ii++)
            {
                dgvVar.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar.Rows[ii].Height = ROW_HEIGHT;
                dgvVar[0, ii].Value = (ii + 1).ToString();
                dgvVar[1, ii].Value = "";
                dgvVar[2, ii].Value = "";

                dgvVar[0, ii].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar[1, ii].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvVar[2, ii].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dgvVar[0, ii].Style.BackColor = class_const.cl_number;
                dgvVar[1, ii].Style.BackColor = class_const.cl_item;
                dgvVar[2, ii].Style.BackColor = class_const.cl_item;
            }
        }

        // 変数ID一覧表
        void disp_dgvVarList()
        {
            // Writes only the valid entries and clears nothing, so callers whose list shrank clear
            // the grid first, as btnVDel does.
            for (int ii = 0; ii < L_vid_count; ii++)
            {
                dgvVar[1, ii].Value = L_vid_list[ii].ToString();
                dgvVar[2, ii].Value = L_vname_list[ii];
            }
        }

        //======================================================
        // ｺﾝﾎﾟｰﾈﾝﾄの説明
        //======================================================
        // IDNO(int), 名前, 
        // IDNO-テーブルへの変数ID追加（ﾘﾝｸ）                                 
        // 値     #EC(装置定義の定数定義), #STATE(装置定義の状態量定義),#DV(値)



        // 現在位置に書き込みます
        private void btnOK_Click(object sender, EventArgs e)
        {
            string str_id   = edtID.Text.Trim();
            string str_name = edtName.Text.Trim();
            int rc;
            int ii, jj;

            if (str_id == "" || str_name == "")
            {
                MessageBox.Show("レポートIDまたはレポート名が設定されていません。");
                return;
            }

            rp_info.name = str_name;

            // Text that is not a non-negative number within uint ("abc", "-1") is refused here.
            // Zero is rejected separately.
            if (!uint.TryParse(str_id, out rp_info.rpid))
            {
                MessageBox.Show("IDに数字以外の文字が含まれています。");
                return;
            }
            if (rp_info.rpid == 0)
            {
                MessageBox.Show("レポートIDの値を 0 以外の値にしてください。");
                return;
            }

            // テーブルに編集中の変数IDリストを上書き
            var_count = 0;
            // Rows missing either the VID or the name are skipped, so gaps in the grid close up.
            // For example, filled rows 0, 2 and 5 give var_count 3 in grid order.
            for (ii = 0; ii < dgvVar.RowCount; ii++)
            {
                str_id   = class_dgv.get_dgv_cell_str(dgvVar, 1, ii);
                str_name = class_dgv.get_dgv_cell_str(dgvVar, 2, ii);
                if (str_id == "" || str_name == "") continue;

                // A VID cell that is not an integer makes Convert.ToInt32 throw here, after the
                // checks above have passed.
                var_id_list[var_count] = (uint)Convert.ToInt32(str_id);
                var_name_list[var_count++] = str_name;
            }
            rp_info.v_count = var_count;
            // The engine record gets fresh arrays of exactly var_count entries, copied from the
            // scratch lists.
            if (var_count > 0)
            {
                rp_info.vid_list = new uint[var_count];
                rp_info.vname_list = new string[var_count];
                for (jj = 0; jj < var_count; jj++)
                {
                    rp_info.vid_list[jj] = var_id_list[jj];
                    rp_info.vname_list[jj] = var_name_list[jj];
                }
            }

            // The write goes to the RPID typed in edtID, whatever row was loaded by Edit. The
            // return code is not checked.
            rc = EngAPI.M_RP.set(rp_info.rpid, rp_info);
            rp_info.Dispose();

            // row_list and id_count go by ref, so this call can change the current row and the
            // report count along with the arrays and grid.
            class_dgv.put_bin_id_list(dgvList, ref row_list, edtID.Text.Trim(), edtName.Text.Trim(), ref id_count, id_list, name_list);

            class_lib.beep();
            f_menu.set_changed();
        }

        void free_rp_info()
        {
            rp_info.Dispose();
        }

        private void btnReset_Click(object sender, EventArgs e)
        {
            reset_all();
        }

        /// <summary>
        /// Drops the local variable list by zeroing its count, without clearing the arrays. Then it
        /// blanks the grid and sets the default ID "1" and name prefix "RP_".
        /// </summary>
        void reset_all()
        {
            L_vid_count = 0;
            init_dgvVar();
            edtID.Text = "1";
            edtName.Text = "RP_";
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void dgvList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Header clicks come with RowIndex -1 and are ignored, so row_list always names a data
            // row.
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
        }

        private void dgvList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
            // A double-click both selects the row and opens it for editing.
            btnEdit_Click(sender, e);
        }

        private void dgvVar_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            // Records where the next replace, insert or delete acts in the local variable list.
            row_L_vid = e.RowIndex;
        }

        private void dgvVar_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_L_vid = e.RowIndex;
        }


        private void dgvSelVid_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_sel_vid = e.RowIndex;
        }

        private void dgvSelVid_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        /// <summary>
        /// The active type's button is disabled so the current type is always visible; the other
        /// two stay enabled.
        /// </summary>
        private void btnEC_Click(object sender, EventArgs e)
        {
            vtype = 0;
            btnEC.Enabled = false;
            btnSV.Enabled = true;
            btnDV.Enabled = true;

            disp_v_list();
        }

        private void btnSV_Click(object sender, EventArgs e)
        {
            vtype = 1;
            btnEC.Enabled = true;
            btnSV.Enabled = false;
            btnDV.Enabled = true;

            disp_v_list();
        }

        private void btnDV_Click(object sender, EventArgs e)
        {
            vtype = 2;
            btnEC.Enabled = true;
            btnSV.Enabled = true;
            btnDV.Enabled = false;

            disp_v_list();
        }

        // vvid>= で有効
        uint get_dgv_vid()
        {
            // Returns 0xffffffff when the selected reference row is blank. Otherwise it returns
            // the VID, storing it in vvid and its name in vv_name for the caller.
            string str_id = class_dgv.get_dgv_cell_str(dgvSelVid, 1, row_sel_vid);
            if (str_id == "")
            {
                MessageBox.Show("変数が選択されていません。");
                return 0xffffffff;
            }
            vvid = (uint)Convert.ToInt32(str_id);

            vv_name = class_dgv.get_dgv_cell_str(dgvSelVid, 2, row_sel_vid);
            return vvid;
        }

        // 左側一覧表を上にずらす
        void update_vid_list()
        {
            // Moves every entry whose name is not "" down over blank ones, stopping once
            // L_vid_count entries are placed. With names [A, "", B] and count 2, B moves to index
            // 1. A null name counts as filled, since only "" is skipped.
            int jj = 0;
            for (int ii = 0; ii < L_vid_count;)
            {
                if (L_vname_list[jj] != "")
                {
                    L_vid_list[ii]   = L_vid_list[jj];
                    L_vname_list[ii] = L_vname_list[jj];
                    ii++;
                }
                jj++;
            }
        }

        // 上書き
        private void btnReplace_Click(object sender, EventArgs e)
        {
            // Also loads vvid and vv_name, which are written below.
            if (get_dgv_vid() == 0xffffffff)
            {
                return;
            }

            // An empty target row means a new entry, appended after the last one, so the count
            // grows. An occupied row is overwritten and the count stays the same.
            if (class_dgv.get_dgv_cell_str(dgvVar, 1, row_L_vid) == "")
            {
                row_L_vid = L_vid_count++;
            }
            // For example, with count 3 and a click on blank row 5, the new VID goes to index 3
            // and the count becomes 4. Clicking row 1 overwrites that entry instead.
            L_vid_list[row_L_vid]   = vvid;
            L_vname_list[row_L_vid] = vv_name;

            update_vid_list();
            disp_dgvVarList();
            // Selects the following row. Setting Selected does not raise CellClick, so row_L_vid
            // is advanced by hand below, and repeated clicks fill consecutive rows.
            if (row_L_vid < L_vid_count)
            {
                dgvVar[1, row_L_vid + 1].Selected = true;
            }
            row_L_vid++;
            class_lib.beep();
        }

        // 挿入
        private void btnVIns_Click(object sender, EventArgs e)
        {
            if (get_dgv_vid() == 0xffffffff)
            {
                return;
            }

            // On an empty row nothing is shifted and the VID is appended after the last one.
            int row_curr = row_L_vid;

            if (class_dgv.get_dgv_cell_str(dgvVar, 1, row_curr) != "")
            {
                row_L_vid = row_curr;

                // Shifts entries from the last one down to the target row up by one place. For
                // example, [a, b, c] with row 1 becomes [a, v, b, c] after the write below, with
                // count 4.
                for (int ii = L_vid_count - 1; ii >= row_L_vid; ii--)
                {
                    L_vid_list[ii + 1] = L_vid_list[ii];
                    L_vname_list[ii + 1] = L_vname_list[ii];
                }
            }
            else
            {
                row_L_vid = L_vid_count;
            }

            L_vid_list[row_L_vid]   = vvid;
            L_vname_list[row_L_vid] = vv_name;
            L_vid_count++;


            update_vid_list();
            disp_dgvVarList();

            // Moves the selection to the entry after the inserted one, so the next insert lands
            // after it.
            if (row_L_vid < L_vid_count)
            {
                dgvVar[1, row_L_vid + 1].Selected = true;
            }

            row_L_vid++;


            class_lib.beep();
        }

        // 削除
        private void btnVDel_Click(object sender, EventArgs e)
        {
            int row_curr = row_L_vid;
            
            // Only a row showing a VID can be deleted; blank rows do nothing.
            if (dgvVar[1, row_curr].Value.ToString() != "")
            {
                // 確認メッセージを表示 
                string vid = class_dgv.get_dgv_cell_str(dgvVar, 1, row_curr);
                string name = class_dgv.get_dgv_cell_str(dgvVar, 2, row_curr);
                DialogResult ret;
                ret = MessageBox.Show("変数ID=" + vid + " 名前=" + name +" を削除しますか？", "確認", MessageBoxButtons.YesNo);
                if (ret == System.Windows.Forms.DialogResult.No) return;

                // Blanking the name marks the entry as a gap, and update_vid_list then closes it.
                // For example, [a, b, c] minus row 1 becomes [a, c] with count 2.
                L_vid_list[row_curr] = 0;
                L_vname_list[row_curr] = "";
                L_vid_count--;

                update_vid_list();
                // The grid is cleared before redrawing because the list shrank, and
                // disp_dgvVarList would leave the old last row showing.
                init_dgvVar();
                disp_dgvVarList();

                class_lib.beep();
            }
        }

        int get_vid_list()
        {
            // A vtype outside 0 to 2 leaves vid_count as it was; disp_v_list sets it to 0 first.
            switch (vtype)
            {
                case 0:
                    vid_count = EngAPI.M_EC.get_id_name_list(vid_list, vname_list, MAX_SIZE);
                    break;
                case 1:
                    vid_count = EngAPI.M_SV.get_id_name_list(vid_list, vname_list, MAX_SIZE);
                    break;
                case 2:
                    vid_count = EngAPI.M_DV.get_id_name_list(vid_list, vname_list, MAX_SIZE);
                    break;
            }
            return vid_count;
        }
        int setup_vid_list()
        {
            return vid_count;
        }

        void disp_v_list()
        {
            // Reads the chosen type's list and rebuilds the reference grid to fit it. It then
            // selects the first row so replace and insert have a default pick.
            vid_count = 0;
            get_vid_list();
            init_dgvSelVid();
            disp_vid_list();

            dgvSelVid[1, 0].Selected = true;
            row_sel_vid = 0;
            // With no variables of the type the grid holds only its empty row, and vid is left as it was.
            if (vid_count > 0) vid = Convert.ToUInt32(dgvSelVid[1,0].Value.ToString());

        }

        void init_dgvSelVid()
        {
            // The reference grid gets vid_count rows and the grid's empty add row, unlike the other
            // two grids, which get ROW_MAX rows.
            class_dgv.dgv_init(dgvSelVid, 3, vid_count + 1, ROW_HEIGHT, class_const.cl_EC_header);
            for (int ii = 0; ii < 3; ii++)
            {
                dgvSelVid.Columns[ii].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid.Columns[ii].HeaderText = dgvSelVid_header[ii];
                dgvSelVid.Columns[ii].Width = dgvSelVid_size[ii] * 8;
            }

            init_dgvSelVid_do();
        }

        void init_dgvSelVid_do()
        {
            // Numbers every row from 1 and colours the ID and name cells with the reference
            // colour, unlike the editable grids.
            for (int ii = 0; ii < dgvSelVid.RowCount; ii++)
            {
                dgvSelVid.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid.Rows[ii].Height = ROW_HEIGHT;
                dgvSelVid[0, ii].Value = (ii + 1).ToString();
                dgvSelVid[1, ii].Value = "";
                dgvSelVid[2, ii].Value = "";

                dgvSelVid[0, ii].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid[1, ii].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvSelVid[2, ii].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dgvSelVid[0, ii].Style.BackColor = class_const.cl_number;
                dgvSelVid[1, ii].Style.BackColor = class_const.cl_refer;
                dgvSelVid[2, ii].Style.BackColor = class_const.cl_refer;
            }
        }

        // 設定済みの変数を一覧表に表示
        void disp_vid_list()
        {
            if (vid_count > 0)
            {
                // Rebuilds the grid again at vid_count + 1 rows before filling row ii with
                // vid_list[ii] and vname_list[ii].
                init_dgvSelVid();
                for (int ii = 0; ii < vid_count; ii++)
                {
                    dgvSelVid[0, ii].Value = (ii + 1).ToString();
                    dgvSelVid[1, ii].Value = (vid_list[ii]).ToString();
                    dgvSelVid[2, ii].Value = vname_list[ii];
                }
            }
        }

        void set_change_flag()
        {
            // Sets the pending-change flag on the menu form directly; btnOK reaches it through
            // set_changed instead.
            f_menu.changed = 1;
        }


        void setup_hint()
        {
            // Called last in Load, so these texts replace any tooltips set by the designer.
            toolTip1.SetToolTip(dgvList, "ID一覧表です。ｾﾙを選択し、編集ﾎﾞﾀﾝをｸﾘｯｸします。ﾀﾞﾌﾞﾙｸﾘｯｸで編集に進むことができます。");
            toolTip1.SetToolTip(dgvVar, "ﾘﾝｸされている変数のID一覧表です。ｾﾙを選択し、変数の設定位置を指定します。");
            toolTip1.SetToolTip(dgvSelVid, "ﾘﾝｸしたい変数のID一覧表です。ｾﾙを選択し、上書き、挿入ﾎﾞﾀﾝで設定します。");

            toolTip1.SetToolTip(btnRefresh, "ID一覧表を更新します。");
            toolTip1.SetToolTip(btnDel, "ID一覧表の選択IDを削除します。名前が *** 表示されます。");
            toolTip1.SetToolTip(btnRestore, "選択位置の、*** 表示の削除したIDを復活させます。");
            toolTip1.SetToolTip(btnNew,"新規IDを登録します。");
            toolTip1.SetToolTip(btnEdit, "選択されているｾﾙのIDの編集を行います。右画面に設定情報が表示されます。");

            toolTip1.SetToolTip(btnOK, "設定したID情報を内部に登録します。");
            toolTip1.SetToolTip(btnReset, "IDの情報編集画面の設定値をﾘｾｯﾄします。");
            toolTip1.SetToolTip(btnCancel, "本画面を閉じます。");

            toolTip1.SetToolTip(btnEC, "EC 装置定数選択画面を表示します。");
            toolTip1.SetToolTip(btnSV, "SV 装置状態変数選択画面を表示します。");
            toolTip1.SetToolTip(btnDV, "DVVAL 装置ﾃﾞｰﾀ変数選択画面を表示します。");

            toolTip1.SetToolTip(btnReplace, "現在ｾﾙ位置に選択されている変数IDを設定します。");
            toolTip1.SetToolTip(btnVIns, "現在ｾﾙ位置の前に選択されている変数IDを挿入します。");
            toolTip1.SetToolTip(btnVDel, "現在ｾﾙ位置に選択されている変数IDを削除します。");
        }

    }
}
