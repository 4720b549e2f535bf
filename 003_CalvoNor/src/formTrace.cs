/*
 * Maintains trace definitions stored through CYVADOR.EngAPI.M_TRACE. The left grid lists trace
 * IDs, the group box and dgvVar hold the trace being edited, and dgvSelVid lists every SVID known
 * to M_SV as the source of picks. On load the IDs and names are read into parallel arrays and
 * shown, all SVIDs are shown for selection, and the edit area is cleared. Edit copies a stored
 * trace into the text boxes and L_vid_list, the replace, insert and delete buttons change that
 * list, and OK validates it with ck_prop and writes it back. Delete only sets the stored flag to 1
 * and marks the row "***", and restore sets it back to 0.
 */
using System;
using System.Windows.Forms;

namespace CalvoNor
{
    public partial class formTrace : Form
    {
        /// <summary>
        /// formTrace_Load calls fm.set_icon, so fm has to be assigned before the form is shown;
        /// f_menu is likewise dereferenced when a trace is deleted or saved.
        /// </summary>
        public formMain fm;
        public formVMenu f_menu;
        /// <summary>
        /// Parallel arrays filled by get_trid_list; disp_list writes entry i into dgvList row i,
        /// which btnRestore_Click relies on when it maps a marked row back to its ID.
        /// </summary>
        string[] id_list = new string[1024];
        string[] name_list = new string[1024];
        int id_count;		// ﾘｽﾄ表示数

        /// <summary>
        /// ROW_HEIGHT is applied to every row of all three grids, and ROW_MAX is passed to
        /// class_dgv.dgv_init for each of them.
        /// </summary>
        int ROW_HEIGHT = 16;
        int ROW_MAX = 1024;
        /// <summary>
        /// Row of dgvList last clicked; delete, edit and OK act on this row.
        /// </summary>
        int row_list;
        /// <summary>
        /// Widths are multiplied by 8 in setup_dgv_list, so 5, 12 and 16 become 40, 96 and 128
        /// pixels.
        /// </summary>
        int[] dgvList_size = new int[]{				// default width
					5, 12, 16,
				};
        string[] dgv_list_header = new string[]{
					"番 号",
					"TRID",
					"名 前",
				};

        uint[] vid_list = new uint[1024];
        string[] vname_list = new string[1024];
        CYVADOR.TTRACE_INFO tr_info = new CYVADOR.TTRACE_INFO ();

        int[] dgvVar_size = new int[]{				// default width
					5, 6, 22,
				};
        string[] dgv_var_header = new string[]{
					"番 号",
					"SVID",
					"名 前",
				};

        /// <summary>
        /// Used two ways: disp_svid_list first fills these with every SVID for the selection grid,
        /// then reset_all_tr_info sets the count to 0 and the arrays hold the SVIDs of the trace
        /// being edited. Only the first L_vid_count entries are meaningful.
        /// </summary>
        uint[] L_vid_list = new uint[1024];
        string[] L_vname_list = new string[1024];
        int L_vid_count;
        /// <summary>
        /// Row of dgvVar where the next replace, insert or delete applies; replace and insert
        /// advance it after writing.
        /// </summary>
        int row_L_vid;

        int[] dgvSelVid_size = new int[]{				// default width
					5, 6, 22,
				};
        string[] dgvSelVid_header = new string[]{
					"番 号",
					"SVID",
					"名 前",
				};

        /// <summary>
        /// Hand-off between get_dgv_vid and the replace and insert handlers: the row picked in
        /// dgvSelVid and the SVID and name read from it.
        /// </summary>
        int row_sel_vid;
        uint vvid;
        string vv_name = "";

        public formTrace()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Order matters: dgvList needs its rows before disp_list and the first-cell selection, and
        /// dgvVar must be set up before reset_all_tr_info clears it. disp_svid_list runs first
        /// because both set L_vid_count; the selection grid keeps its cells after the count is
        /// reset.
        /// </summary>
        private void formTrace_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            this.Top = 0;
            this.Left = 0;

            id_count = get_trid_list();
            setup_dgv_list();
            disp_list();

            disp_svid_list();
            setup_dgv_var();
            reset_all_tr_info();
            dgvList[1, 0].Selected = true;

            setup_hint();
        }

        private void formTrace_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            // The grid is reset before the IDs are reread because disp_list leaves the grid
            // untouched when the new list is empty, so old rows would otherwise stay.
            setup_dgv_list();
            id_count = get_trid_list();
            disp_list();

            class_lib.beep();
        }

        /// <summary>
        /// Soft delete: the stored trace is read, its flag set to 1 and written back, and on
        /// success the name cell shows "***" so btnRestore_Click can find it. A row with a blank ID
        /// is ignored, and answering No leaves everything unchanged.
        /// </summary>
        private void btnDel_Click(object sender, EventArgs e)
        {
            CYVADOR.TTRACE_INFO get_info = new CYVADOR.TTRACE_INFO();

            string sid = dgvList[1, row_list].Value.ToString();
            if (sid.Trim() == "")
                return;
            string id = sid;
            string nm = dgvList[2, row_list].Value.ToString();

            System.Windows.Forms.DialogResult res;
            res = System.Windows.Forms.MessageBox.Show("ﾄﾚｰｽID=" + sid + " 名前=" + nm + " を削除しますか？", "確認", MessageBoxButtons.YesNo); 
            if (res == System.Windows.Forms.DialogResult.No)
                return;

            int ret = 0;
            ret = CYVADOR.EngAPI.M_TRACE.get(id, ref get_info);
            if (ret == 0)
            {
                get_info.flag = 1;		// del
                ret = CYVADOR.EngAPI.M_TRACE.set(id, get_info);
                get_info.Dispose();
            }

            if (ret == 0)
            {
                dgvList[2, row_list].Value = "***";
            }

            // The change flag on f_menu is raised here whether or not the write returned 0.
            set_change_flag();
            dsh_lib.DshBeep(1, 50);
        }

        /// <summary>
        /// Every row whose name cell is "***" is undeleted by setting its flag back to 0; the ID
        /// comes from id_list[i], not the grid cell. Reloading the list afterwards replaces the
        /// markers with the stored names.
        /// </summary>
        private void btnRestore_Click(object sender, EventArgs e)
        {
            CYVADOR.TTRACE_INFO get_info = new CYVADOR.TTRACE_INFO();

            int ret = 0;
            for (int i = 0; i < dgvList.RowCount; i++)
            {
                if (class_dgv.get_dgv_cell_str(dgvList, 2, i) == "***")
                {
                    string id = id_list[i];

                    ret = CYVADOR.EngAPI.M_TRACE.get(id, ref get_info);
                    if (ret == 0)
                    {
                        get_info.flag = 0;
                        ret = CYVADOR.EngAPI.M_TRACE.set(id, get_info);
                        get_info.Dispose();
                    }
                }
            }

            id_count = get_trid_list();
            disp_list();
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            reset_all_tr_info();
            edtID.Focus();
        }

        /// <summary>
        /// Blank state of the edit area: the "TR_" prefix in the ID and name boxes, which ck_prop
        /// treats as not set, empty numeric fields, and an empty SVID list in dgvVar.
        /// </summary>
        private void reset_all_tr_info()
        {
            edtID.Text = "TR_";
            edtName.Text = "TR_";
            edtDsper.Text = "";
            edtTotSmp.Text = "";
            edtRepgsz.Text = "";
            L_vid_count = 0;

            init_dgvVar();
        }

        /// <summary>
        /// Loads the trace on row_list into the edit area. A blank row is treated as new: "#####"
        /// is put in its name cell so it is copied into edtName, and the cell is cleared again
        /// after the lookup. Rows marked "***" are refused before anything is loaded.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            int new_f = 0;
            int reti = 0;

            CYVADOR.TTRACE_INFO get_info = new CYVADOR.TTRACE_INFO();

            reset_all_tr_info();
            string sid = dgvList[1, row_list].Value.ToString();
            if (sid == "")
            {
                dgvList[2, row_list].Value = "#####";
                new_f = 1;		// new
            }
            if (dgvList[2, row_list].Value.ToString() == "***")
            {
                MessageBox.Show("!! trid = " + sid + " は削除されています。確認してください。");
                return;
            }

            edtID.Text = sid;
            edtName.Text = dgvList[2, row_list].Value.ToString();
            L_vid_count = 0;
            // Any non-negative result counts as found; each SVID's name is then looked up in M_SV,
            // and dgvVar is cleared and refilled with the loaded list.
            reti = CYVADOR.EngAPI.M_TRACE.get(sid, ref get_info);

            if (reti >= 0)
            {
                edtDsper.Text = get_info.dsper;
                edtTotSmp.Text = get_info.totsmp.ToString();
                edtRepgsz.Text = get_info.repgsz.ToString();
                L_vid_count = get_info.svid_count;
                if (L_vid_count > 0)
                {
                    for (int i = 0; i < L_vid_count; i++)
                    {
                        L_vid_list[i] = get_info.svid_list[i];
                        L_vname_list[i] = CYVADOR.EngAPI.M_SV.get_name(L_vid_list[i]);
                    }
                }
            }

            if (new_f != 0)
                dgvList[2, row_list].Value = "";

            get_info.Dispose();

            init_dgvVar();
            disp_dgvVarList();
        }

        /// <summary>
        /// Nothing is written unless ck_prop passes. The trace goes to M_TRACE through set_tr_info,
        /// then put_str_id_list receives the ID, the name and the ID arrays, with row_list and
        /// id_count passed by reference so the list side can be updated.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (ck_prop() < 0)
            {
                class_lib.err_beep();
                return;
            }

            set_tr_info();

            class_dgv.put_str_id_list(dgvList, ref row_list, edtID.Text.Trim(), edtName.Text.Trim(), ref id_count, id_list, name_list);

            class_lib.beep();

            f_menu.set_changed();
        }

        private void set_tr_info()
        {
            CYVADOR.TTRACE_INFO trace_info = new CYVADOR.TTRACE_INFO();

            trace_info.trid = edtID.Text.Trim();
            trace_info.name = edtName.Text.Trim();
            string s = edtDsper.Text.Trim();
            // Zero-filled on the left to 8 characters to match the HHMMSSCC field, e.g. "1000"
            // becomes "00001000"; text of 8 or more characters is left as is.
            s = s.PadLeft(8, '0');		// 8 byte
            trace_info.dsper = s;
            // These conversions rely on ck_prop having accepted both fields as integers.
            trace_info.totsmp = Convert.ToInt32(edtTotSmp.Text.Trim());
            trace_info.repgsz = Convert.ToInt32(edtRepgsz.Text.Trim());
            trace_info.svid_count = L_vid_count;
            // The stored array is sized to exactly L_vid_count, so entries past the count in
            // L_vid_list are not saved.
            trace_info.svid_list = new uint[L_vid_count];

            for (int i = 0; i < L_vid_count; i++)
                trace_info.svid_list[i] = L_vid_list[i];
            CYVADOR.EngAPI.M_TRACE.set(trace_info.trid, trace_info);
            trace_info.Dispose();
        }

        /// <summary>
        /// Returns 0 when every field is valid, otherwise shows a message for the first failing
        /// check and returns -1 through the ERR label. Checks run in the order ID, SVID count,
        /// dsper, totsmp, repgsz. A blank name or the bare "TR_" prefix is replaced with the ID
        /// rather than rejected.
        /// </summary>
        private int ck_prop()
        {
            int err_flag = -1;
            int n;

            string s = edtID.Text.Trim();
            if ((s == "") || (s == "TR_"))
            {
                MessageBox.Show("TraceIDを設定してください。");
                goto ERR;
            }

            s = edtName.Text.Trim();
            if ((s == "") || (s == "TR_"))
                edtName.Text = edtID.Text;

            tr_info.trid = edtID.Text.Trim();

            if (L_vid_count <= 0)
            {
                MessageBox.Show("SVIDが設定されていません。");
                goto ERR;
            }

            s = edtDsper.Text.Trim();
            if ((s == "") || class_lib.check_num_string(s) == false)
            {
                MessageBox.Show("dsperが設定されていません。");
                goto ERR;
            }
            s = edtTotSmp.Text.Trim();
            // totsmp must be a whole number greater than 0, repgsz a whole number. dsper is only
            // checked for numeric text.
            if ((s == "") || int.TryParse(s, out n) == false || Convert.ToInt32(s) <= 0)
            {
                MessageBox.Show("totsmpが設定されていません。");
                goto ERR;
            }
            s = edtRepgsz.Text.Trim();
            if ((s == "") || int.TryParse(s, out n) == false)
            {
                MessageBox.Show("repgszが設定されていません。");
                goto ERR;
            }
            err_flag = 0;
        ERR:
            return err_flag;
        }

        private void btnReset_Click(object sender, EventArgs e)
        {
            reset_all_tr_info();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Header clicks give RowIndex -1 and are ignored, so row_list keeps naming a data row.
        /// </summary>
        private void dgvList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
        }

        /// <summary>
        /// A double-click selects the row and opens it at once through btnEdit_Click.
        /// </summary>
        private void dgvList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
            btnEdit_Click(sender, e);
        }

        /// <summary>
        /// Only records the position; the SVID buttons read row_L_vid when clicked.
        /// </summary>
        private void dgvVid_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_L_vid = e.RowIndex;
        }

        private void dgvVid_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_L_vid = e.RowIndex;
        }

        private void setup_dgv_list()
        {
            class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, class_const.cl_TR_header);

            for (int i = 0; i < 3; i++)
            {
                dgvList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;		// 表示位置=中央
                dgvList.Columns[i].HeaderText = dgv_list_header[i];
                dgvList.Columns[i].Width = dgvList_size[i] * 8;
            }
            init_dgvList();
        }

        /// <summary>
        /// Renumbers every row from 1, blanks its ID and name and restores the cell colours; used
        /// at setup and before each refill.
        /// </summary>
        private void init_dgvList()
        {
            int rn = dgvList.RowCount;
            for (int r = 0; r < rn; r++)
            {
                dgvList.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Rows[r].Height = ROW_HEIGHT;
                dgvList[0, r].Value = (r + 1).ToString();
                dgvList[1, r].Value = "";
                dgvList[2, r].Value = "";
                dgvList[0, r].Style.BackColor = class_const.cl_number;
                dgvList[1, r].Style.BackColor = class_const.cl_item;
                dgvList[2, r].Style.BackColor = class_const.cl_item;
            }
        }

        /// <summary>
        /// name_list is filled with each trace's stored name. Up to 1024 IDs are read, which
        /// matches the array size.
        /// </summary>
        private int get_trid_list()
        {
            // The returned count becomes id_count at the callers, and each ID is looked up once
            // more to read its name.
            int len = CYVADOR.EngAPI.M_TRACE.get_id_list(id_list, 1024);
            for (int i = 0; i < len; i++)
            {
                name_list[i] = CYVADOR.EngAPI.M_TRACE.get_TTRACE_INFO(id_list[i]).name;
            }
            return len;
        }

        private void disp_list()
        {
            // With no IDs the grid is not touched, so btnRefresh_Click clears it beforehand
            // through setup_dgv_list.
            if (id_count > 0)
            {
                init_dgvList();
                for (int i = 0; i < id_count; i++)
                {
                    dgvList[0, i].Value = (i + 1).ToString();
                    dgvList.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                    dgvList[1, i].Value = id_list[i];
                    dgvList[2, i].Value = name_list[i];
                }
            }
        }

        /// <summary>
        /// The grid cells, not the arrays, are what get_dgv_vid later reads, because the arrays are
        /// reused for the edited trace's SVIDs.
        /// </summary>
        private void disp_svid_list()
        {
            L_vid_count = CYVADOR.EngAPI.M_SV.get_id_name_list(L_vid_list, L_vname_list, 1024);

            init_dgv_sel_sv();
            do_disp_svid_list();

            dgvSelVid[1, 0].Selected = true;
        }


        private void setup_L_vid_list()
        {
            // A negative count from the lookup is clamped to 0.
            L_vid_count = CYVADOR.EngAPI.M_SV.get_id_name_list(L_vid_list, L_vname_list, 1024);
            if (L_vid_count <= 0)
                L_vid_count = 0;
        }

        private void setup_dgv_var()
        {
            class_dgv.dgv_init(dgvVar, 3, ROW_MAX, 18, class_const.cl_TR_SV_header);

            for (int i = 0; i < 3; i++)
            {
                dgvVar.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar.Columns[i].HeaderText = dgv_var_header[i];
                dgvVar.Columns[i].Width = dgvVar_size[i] * 8;
            }

            init_dgvVar();
        }

        /// <summary>
        /// disp_dgvVarList writes only the first L_vid_count rows, so this clearing is needed
        /// wherever the list can become shorter.
        /// </summary>
        private void init_dgvVar()
        {
            int rn = dgvVar.RowCount;
            for (int r = 0; r < rn; r++)
            {
                dgvVar.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar.Rows[r].Height = ROW_HEIGHT;
                dgvVar[0, r].Value = (r + 1).ToString();
                dgvVar[1, r].Value = "";
                dgvVar[2, r].Value = "";
                dgvVar[0, r].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvVar[1, r].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvVar[2, r].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dgvVar[0, r].Style.BackColor = class_const.cl_number;
                dgvVar[1, r].Style.BackColor = class_const.cl_item;
                dgvVar[2, r].Style.BackColor = class_const.cl_item;
            }
        }

        /// <summary>
        /// Writes entries 0 to L_vid_count - 1 into dgvVar without clearing the rows below them.
        /// </summary>
        private void disp_dgvVarList()
        {
            for (int i = 0; i < L_vid_count; i++)
            {
                dgvVar[1, i].Value = L_vid_list[i].ToString();
                dgvVar[2, i].Value = L_vname_list[i];
            }
        }

        private void init_dgv_sel_sv()
        {
            // Called from disp_svid_list and again from do_disp_svid_list, so the grid is rebuilt
            // right before it is filled.
            class_dgv.dgv_init(dgvSelVid, 3, ROW_MAX, ROW_HEIGHT, class_const.cl_EC_header);

            for (int i = 0; i < 3; i++)
            {
                dgvSelVid.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid.Columns[i].HeaderText = dgvSelVid_header[i];
                dgvSelVid.Columns[i].Width = dgvSelVid_size[i] * 8;
            }
            init_dgvSelVid_do();
        }

        private void init_dgvSelVid_do()
        {
            int rn = dgvSelVid.RowCount;
            for (int r = 0; r < rn; r++)
            {
                dgvSelVid.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid.Rows[r].Height = ROW_HEIGHT;
                dgvSelVid[0, r].Value = (r + 1).ToString();
                dgvSelVid[1, r].Value = "";
                dgvSelVid[2, r].Value = "";
                dgvSelVid[0, r].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelVid[1, r].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvSelVid[2, r].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dgvSelVid[0, r].Style.BackColor = class_const.cl_number;
                dgvSelVid[1, r].Style.BackColor = class_const.cl_refer;
                dgvSelVid[2, r].Style.BackColor = class_const.cl_refer;
            }
        }

        private void do_disp_svid_list()
        {
            if (L_vid_count > 0)
            {
                init_dgv_sel_sv();

                for (int i = 0; i < L_vid_count; i++)
                {
                    dgvSelVid[0, i].Value = (i + 1).ToString();
                    dgvSelVid[1, i].Value = L_vid_list[i].ToString();
                    dgvSelVid[2, i].Value = L_vname_list[i];
                }
            }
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
        /// Reads the SVID and name of the selected dgvSelVid row into vvid and vv_name. An empty
        /// cell shows a message and returns 0xffffffff, the value callers compare against to stop.
        /// </summary>
        private uint get_dgv_vid()
        {
            string sr = dgvSelVid[1, row_sel_vid].Value.ToString();
            if (sr == "")
            {
                MessageBox.Show("変数が選択されていません。");
                return 0xffffffff;
            }

            // The text is parsed as a signed int and then cast, so it must fit in Int32.
            vvid = (uint)Convert.ToInt32(sr);
            vv_name = dgvSelVid[2, row_sel_vid].Value.ToString();

            return vvid;
        }

        /// <summary>
        /// Sets the shared change field directly; btnOK_Click calls f_menu.set_changed instead.
        /// </summary>
        private void set_change_flag()
        {
            f_menu.changed = 1;
        }

        /// <summary>
        /// Compacts the list in place by copying entries with a non-empty name forward until
        /// L_vid_count have been kept; slots after that keep their old values. Example: names A,
        /// "", C with count 2 keep A at 0, skip index 1 and move C to 1.
        /// </summary>
        private void update_vid_list()
        {
            int i = 0;
            for (int j = 0; i < L_vid_count; j++)
            {
                if (L_vname_list[j] != "")
                {
                    L_vid_list[i] = L_vid_list[j];
                    L_vname_list[i] = L_vname_list[j];
                    i++;
                }
            }
        }

        /// <summary>
        /// After writing, the next dgvVar row is selected and row_L_vid advanced so repeated clicks
        /// fill consecutive rows. Example: with 2 entries and empty row 5 selected, the SVID goes
        /// to index 2, the count becomes 3, and row 3 is selected next.
        /// </summary>
        private void btnReplace_Click(object sender, EventArgs e)
        {
            if (get_dgv_vid() == 0xffffffff)	// check
                return;

            // Writing into an empty row adds an entry after the last one, so the count grows.
            // Writing into a filled row overwrites it and the count stays the same.
            if (dgvVar[1, row_L_vid].Value.ToString() == "")
                row_L_vid = L_vid_count++;

            L_vid_list[row_L_vid] = vvid;
            L_vname_list[row_L_vid] = vv_name;
            update_vid_list();

            disp_dgvVarList();

            if (row_L_vid < L_vid_count)
                dgvVar[1, row_L_vid + 1].Selected = true;

            row_L_vid++;

            class_lib.beep();
        }

        private void btnRpIns_Click(object sender, EventArgs e)
        {
            int i, j;

            if (get_dgv_vid() == 0xffffffff)	// check
                return;

            j = row_L_vid;

            // Entries are shifted down only when the target row is occupied, which frees index
            // row_L_vid. For example, with 3 entries and row 1 chosen, entries 1 and 2 move to 2
            // and 3, the new SVID goes in at 1, and the count becomes 4. On an empty row the SVID
            // is appended after the last one.
            if (dgvVar[1, j].Value.ToString() != "")
            {
                row_L_vid = j;
                for (i = L_vid_count - 1; i >= j; i--)
                {
                    L_vid_list[i + 1] = L_vid_list[i];
                    L_vname_list[i + 1] = L_vname_list[i];
                }
            }
            else
                row_L_vid = L_vid_count;

            L_vid_list[row_L_vid] = vvid;
            L_vname_list[row_L_vid] = vv_name;

            L_vid_count++;

            update_vid_list();

            disp_dgvVarList();

            if (row_L_vid < L_vid_count)
                dgvVar[1, row_L_vid + 1].Selected = true;

            // Advancing past the inserted row makes a second insert land after the first, so picks
            // keep the order they were made in.
            row_L_vid++;

            class_lib.beep();
        }

        /// <summary>
        /// Does nothing on an empty dgvVar row. After confirmation the entry is blanked and the
        /// count lowered, update_vid_list closes the gap, and dgvVar is cleared before the
        /// redisplay because the list is now one shorter and the old last row would otherwise stay
        /// visible.
        /// </summary>
        private void btnRpDel_Click(object sender, EventArgs e)
        {
            int j = row_L_vid;

            if (dgvVar[1, j].Value.ToString() != "")
            {
                string id = dgvVar[1, j].Value.ToString();
                string nm = dgvVar[2, j].Value.ToString();

                System.Windows.Forms.DialogResult res;
                res = System.Windows.Forms.MessageBox.Show("SVID=" + id + " 名前=" + nm + " を削除しますか？", "確認", MessageBoxButtons.YesNo);
                if (res == System.Windows.Forms.DialogResult.No)
                    return;

                L_vid_list[j] = 0;
                L_vname_list[j] = "";

                L_vid_count--;

                update_vid_list();

                init_dgvVar();
                disp_dgvVarList();

                class_lib.beep();
            }
        }

        /// <summary>
        /// Hover hints are attached to the ID list grid and the buttons along the top; the SVID
        /// buttons and grids get none.
        /// </summary>
        private void setup_hint()
        {
            // ツールヒントの設定
            toolTip1.SetToolTip(this.dgvList, "ID一覧表です。ｾﾙを選択し、編集ﾎﾞﾀﾝをｸﾘｯｸします。ﾀﾞﾌﾞﾙｸﾘｯｸで編集に進むことができます。");
            toolTip1.SetToolTip(this.btnRefresh, "ID一覧表を更新します。");
            toolTip1.SetToolTip(this.btnDel, "ID一覧表の選択IDを削除します。名前が *** 表示されます。");
            toolTip1.SetToolTip(this.btnRestore, "選択位置の、*** 表示の削除したIDを復活させます。");
            toolTip1.SetToolTip(this.btnNew, "新規IDを登録します。");
            toolTip1.SetToolTip(this.btnEdit, "選択されているｾﾙのIDの編集を行います。右画面に設定情報が表示されます。");
            toolTip1.SetToolTip(this.btnOK, "設定したID情報を内部に登録します。");
            toolTip1.SetToolTip(this.btnReset, "IDの情報編集画面の設定値をﾘｾｯﾄします。");
            toolTip1.SetToolTip(this.btnCancel, "本画面を閉じます。");
        }
    }
}
