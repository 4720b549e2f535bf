/*
 * Edits the definitions of one kind of variable held by the CYVADOR engine API: EC, SV or DVVAL,
 * chosen by vtype. dgvList shows the registered IDs and names from get_id_name_list. Edit loads
 * one definition with get into v_info and spreads it over the fixed rows of dgvDef; OK reads those
 * rows back into vx_info, allocates the ID if it is absent and stores it with set. Delete and
 * Restore flip the stored flag field, and deleted rows are marked with "***" in the name column.
 * For format L, the linked variables are kept in L_vid_list and L_vname_list, counted by
 * L_vid_count and mirrored row for row in dgvNest; the replace, insert and delete buttons edit
 * them using the entry selected in the formL_V picker held in class_fmgr.f_l_v. Format and CEID
 * values can also arrive as window messages handled in WndProc.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    public partial class formVSet : Form
    {
        /// <summary>
        /// Capacity passed to every get_id_name_list call; it matches the 2048 length that the ID
        /// and name arrays start with.
        /// </summary>
        private const int MAX_SIZE = 2048;
        /// <summary>
        /// Alignment shorthands used when init_dgvNest styles each dgvNest cell.
        /// </summary>
        public const DataGridViewContentAlignment ALIGN_CENTER = DataGridViewContentAlignment.MiddleCenter;
        public const DataGridViewContentAlignment ALIGN_LEFT = DataGridViewContentAlignment.MiddleLeft;
        public const DataGridViewContentAlignment ALIGN_RIGHT = DataGridViewContentAlignment.MiddleRight;

        /// <summary>
        /// fm, f_menu and vtype are assigned by the opener before the form is shown: formVSet_Load
        /// calls fm.set_icon, and f_menu receives the changed mark from Delete and OK.
        /// </summary>
        public formMain     fm;
        public formVMenu    f_menu;
        public String       title;
        /// <summary>
        /// Chooses the engine table (M_EC, M_SV or M_DV) that every get, set and list call uses,
        /// and also the caption, the header colours and whether the CEID rows in dgvDef are
        /// labelled and read.
        /// </summary>
        public int          vtype;
        public int          new_flag;

        /// <summary>
        /// Parallel arrays: row i of dgvList shows id_list[i] and name_list[i], and btnRestore
        /// depends on that index match to find the VID of a row marked "***".
        /// </summary>
        private uint [] id_list = new uint [2048];
        private String [] name_list = new String [2048];

        /// <summary>
        /// Number of entries the last get_vid_list returned to setup_vx_list; put_bin_id_list can
        /// change it by reference after a successful OK.
        /// </summary>
        private int id_count = 0;
        /// <summary>
        /// Row last clicked in dgvList. It starts at 0, so Delete or Edit before any click act on
        /// the first row.
        /// </summary>
        private int row_dgv_list;
        private int col_dgv_list;
        /// <summary>
        /// Name prefix for the current type, set in set_caption; btnOK rejects a name that is only
        /// this prefix.
        /// </summary>
        private String VHEAD = "";

        /// <summary>
        /// Length that resize_list gives to the ID, name and link arrays.
        /// </summary>
        private int current_row_size = 2048;
        /// <summary>
        /// Pixel height applied to every row of the three grids. ROW_MAX is the row count handed to
        /// dgv_init for dgvList and dgvNest.
        /// </summary>
        private int ROW_HEIGHT = 16;
        private int ROW_MAX = 2048;

        /// <summary>
        /// set_caption replaces these header colours with the type's colour before any grid is
        /// built, so the initial values are only seen if that order changes.
        /// </summary>
        private Color cl_list_header = Color.FromArgb( 210, 255, 210 );
        private Color cl_list_number = Color.FromArgb( 210, 210, 210 );
        private Color cl_list_id     = Color.FromArgb( 240, 240, 240 );
        private Color cl_list_name   = Color.FromArgb( 240, 240, 240 );

        private Color cl_def_header = Color.FromArgb( 210, 255, 210 );
        private Color cl_def_number = Color.FromArgb( 210, 210, 210 );
        private Color cl_def_item = Color.FromArgb( 240, 240, 240 );
        private Color cl_def_value  = Color.FromArgb( 240, 240, 240 );
        private Color cl_def_comment    = Color.FromArgb( 240, 240, 240 );

        private Color cl_nest_header = Color.FromArgb( 210, 255, 210 );
        private Color cl_nest_number = Color.FromArgb( 210, 210, 210 );
        private Color cl_nest_id = Color.FromArgb( 240, 240, 240 );
        private Color cl_def_name = Color.FromArgb( 240, 240, 240 );

        /// <summary>
        /// Column widths in units of 8 pixels: 5, 6 and 22 give 40, 48 and 176 pixels.
        /// </summary>
        private int [] dgvList_size =new int[3]{5,6,22};
        private String [] dgv_list_header = new String[3]{"番 号","VID","名 前"};

        /// <summary>
        /// v_info receives an existing definition through get for Edit, Delete and Restore; vx_info
        /// is the record that btnOK assembles and writes with set.
        /// </summary>
        private CYVADOR.TV_INFO v_info = new CYVADOR.TV_INFO();
        private CYVADOR.TV_INFO vx_info = new CYVADOR.TV_INFO();
        private int row_dgv_def;
        private int col_dgv_def;

        /// <summary>
        /// dgvDef widths of 40, 64, 240 and 160 pixels for the number, item, value and description
        /// columns.
        /// </summary>
        private int [] dgvDef_size = new int[4]{5,8,30,20};
        private String[] dgv_def_header = new String[4]{"番 号","項目名","設定値","説明"};

        /// <summary>
        /// Working copy of the format-L link list. Entries 0 to L_vid_count-1 of both arrays are
        /// valid and appear in the same rows of dgvNest; shift_down_list and shift_up_list move the
        /// two arrays together.
        /// </summary>
        private int L_vid_count;
        private UInt32 [] L_vid_list = new UInt32[2048];
        private String[] L_vname_list = new String[2048];

        private IntPtr[] p_list = new IntPtr[2048];

        /// <summary>
        /// Row last clicked in dgvNest. The replace, insert and delete buttons work at this index
        /// and move it afterward.
        /// </summary>
        private int row_nest;
        private int col_nest;

        private int[] dgvNest_size = new int[3]{5,6,22};
        private String[] dgv_nest_header = new String[3]{"番 号","VID","名 前"};

        public formVSet()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Replaces the ID, name and link arrays with new ones of current_row_size and makes
        /// ROW_MAX follow, so grids built afterward get one row per array slot; all earlier
        /// contents are lost.
        /// </summary>
        private void resize_list()
        {
            id_list = new uint[current_row_size];
            name_list = new String[current_row_size];
            ROW_MAX = current_row_size;
            L_vid_list = new UInt32[current_row_size];
            L_vname_list = new String[current_row_size];
        }


        /// <summary>
        /// Order matters here. set_caption must run before setup_vx_list because it picks the
        /// header colour the list grid is created with, and setup_dgv_def must run before
        /// reset_all, whose init_dgvDef writes into rows 0 to 20 of that grid.
        /// </summary>
        private void formVSet_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            // btnCE starts disabled; only the SV branch of set_caption enables it again, since
            // only SV definitions carry CEID rows.
            btnCE.Enabled = false;
            this.Top = 0;
            this.Left = 0;
            set_caption(vtype);
            setup_vx_list();
            // 0xff marks vx_info as never filled, so the first OK skips free_tvx_info and every
            // later OK clears the record from the previous save first.
            vx_info.format = 0xff;
            setup_dgv_def();
            setup_dgv_nest();
            grpLV.Enabled = false;
            this.disable_dgvNest();
            setup_hint();
            // Selecting cell (1,0) needs dgvList rows, which setup_vx_list has already created
            // through setup_dgv_list.
            dgvList[1, 0].Selected = true;
            reset_all();
        }


        private void set_caption( int t )
        {
            String s,s2;
            s = "";
            s2 = "";
            // EC and SV are matched explicitly; any other value, DVVAL included, takes the DV
            // branch with its caption, prefix and colours.
            if (t == (int)VTYPE.EC_TYPE) {
                s = "EC 装置定数の定義";
                s2 = "EC";
                VHEAD            = "EC_";
                cl_list_header   = class_const.cl_EC_header;
                cl_def_header    = class_const.cl_EC_header;
                cl_nest_header   = class_const.cl_EC_header;
            } else if (t == (int)VTYPE.SV_TYPE) {
                s = "SV 装置状態変数の定義";
                s2 = "SV";
                VHEAD            = "SV_";
                cl_list_header   = class_const.cl_SV_header;
                cl_def_header    = class_const.cl_SV_header;
                cl_nest_header   = class_const.cl_SV_header;
                btnCE.Enabled = true;
            } else {
                s = "DVVAL 装置データ変数の定義";
                s2 = "DVVAL";
                VHEAD            = "DV_";
                cl_list_header = class_const.cl_DV_header;
                cl_def_header = class_const.cl_DV_header;
                cl_nest_header    = class_const.cl_DV_header;
            }
            this.Text = s;
            gbID.Text = s2;
        }


        /// <summary>
        /// Closes the link picker if it exists and clears class_fmgr.f_vset, so the shared registry
        /// no longer refers to this form.
        /// </summary>
        private void formVSet_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (class_fmgr.f_l_v != null) {
                class_fmgr.f_l_v.Close();
            }
            class_fmgr.f_vset = null;
        }

//-----------------------------------------------------[dgvList]

        private void setup_dgv_list()
        {
            // Builds dgvList with 3 columns and ROW_MAX rows in the type's header colour; each
            // width is the dgvList_size entry times 8.
            class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, cl_list_header);
            dgvList.AllowUserToResizeColumns = true;
            dgvList.RowHeadersVisible = false;
            for (int i = 0; i < 3; i++) {
                dgvList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Columns[i].HeaderText = dgv_list_header[i];
                dgvList.Columns [i].Width = dgvList_size [i] * 8;
            }
            init_dgvList();
        }


        /// <summary>
        /// Blanks the VID and name cells of every row and renumbers column 0 from 1, so rows past
        /// id_count show only their numbers.
        /// </summary>
        private void init_dgvList()
        {
            for (int i = 0; i < dgvList.RowCount; i++) {
                dgvList.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Rows[i].Height = ROW_HEIGHT;
                dgvList[0, i].Value = (i + 1).ToString();
                dgvList[1, i].Value = "";
                dgvList[2, i].Value = "";
                dgvList[0, i].Style.BackColor = class_const.cl_number;
                dgvList[1, i].Style.BackColor = class_const.cl_item;
                dgvList[2, i].Style.BackColor = class_const.cl_item;

            }
        }



        /// <summary>
        /// All three branches do the same thing: load the engine's ID and name lists for vtype,
        /// store the count in id_count and redraw dgvList.
        /// </summary>
        private void setup_vx_list()
        {
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    id_count = get_vid_list();
                    disp_list();
                    break;
                case (int)VTYPE.SV_TYPE:
                    id_count = get_vid_list();
                    disp_list();
                    break;
                default:
                    id_count = get_vid_list();
                    disp_list();
                    break;
            }
        }


        /// <summary>
        /// Returns the entry count reported by the engine for the current type. A vtype that
        /// matches none of the three cases leaves r at 0, so the list is drawn empty.
        /// </summary>
        private int get_vid_list()
        {
            int r = 0;

            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    r = CYVADOR.EngAPI.M_EC.get_id_name_list(id_list, name_list, MAX_SIZE);
                    break;
                case (int)VTYPE.SV_TYPE:
                    r = CYVADOR.EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_SIZE);
                    break;
                case (int)VTYPE.DVVAL_TYPE:
                    r = CYVADOR.EngAPI.M_DV.get_id_name_list(id_list, name_list, MAX_SIZE);
                    break;
            }
            return (r);
        }


        /// <summary>
        /// setup_dgv_list rebuilds and blanks the grid, then rows 0 to id_count-1 get their number,
        /// right-aligned VID and name. For example, id_count 3 fills rows 0 to 2 and leaves every
        /// later row numbered but empty.
        /// </summary>
        private void disp_list()
        {
            setup_dgv_list();

            if (id_count > 0) {
                init_dgvList();
                for (int i = 0; i < id_count; i++) {
                    dgvList[0, i].Value = (i + 1).ToString();
                    dgvList.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    dgvList[1, i].Value = id_list[i].ToString();
                    dgvList[2, i].Value = name_list[i];
                }
            }
        }


        /// <summary>
        /// The grid is cleared before the reload, so entries the engine no longer reports also
        /// disappear from view.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            this.init_dgvList();
            setup_vx_list();
        }


        /// <summary>
        /// Deletion is logical: the definition is fetched, its flag is set to 1 and it is stored
        /// again. The row's name cell then becomes "***", which btnEdit refuses and btnRestore
        /// searches for.
        /// </summary>
        private void btnDel_Click(object sender, EventArgs e)
        {
            // An empty VID cell means the selected row has no entry, so the handler stops before
            // the confirmation prompt.
            String s = dgvList[1, row_dgv_list].Value.ToString();
            if (s == "") {
                return;
            }
            // The VID text is parsed as a signed Int32 and then cast, so text outside Int32 range
            // throws here.
            UInt32 vid = (UInt32)Convert.ToInt32(s);
            String vname = dgvList[2, row_dgv_list].Value.ToString();

            DialogResult r;
            r = MessageBox.Show( "変数ID=" + s + " 名前=" + vname + " を削除しますか？", "確認", MessageBoxButtons.YesNo );
            if (r == DialogResult.No) {
                return;
            }
            int rtn = 0;
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    rtn = CYVADOR.EngAPI.M_EC.get(vid, ref v_info);
                    if (rtn == 0) {
                        v_info.flag = 1;
                        rtn = CYVADOR.EngAPI.M_EC.set(vid, v_info);
                        v_info.Dispose();
                    }
                    break;
                case  (int)VTYPE.SV_TYPE:
                    rtn = CYVADOR.EngAPI.M_SV.get(vid, ref v_info);
                    if (rtn == 0) {
                        v_info.flag = 1;
                        rtn = CYVADOR.EngAPI.M_SV.set(vid, v_info);
                        v_info.Dispose();
                    }
                    break;
                case (int)VTYPE.DVVAL_TYPE:
                    rtn = CYVADOR.EngAPI.M_DV.get(vid, ref v_info);
                    if (rtn == 0) {
                        v_info.flag = 1;
                        rtn = CYVADOR.EngAPI.M_DV.set(vid, v_info);
                        v_info.Dispose();
                    }
                    break;
            }
            // The row is marked only when both get and set succeed. A failure leaves the row
            // unchanged but still reaches the change flag and the beep below.
            if (rtn == 0) {
                dgvList[2, row_dgv_list].Value = "***";
            }
            set_change_flag();
            dsh_lib.DshBeep(1,50);
        }


        /// <summary>
        /// Marks the menu form as holding unsaved changes.
        /// </summary>
        private void set_change_flag()
        {
            f_menu.changed = 1;
        }


        /// <summary>
        /// Header clicks report RowIndex -1 and are ignored, so row_dgv_list always refers to a
        /// data row.
        /// </summary>
        private void dgvList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) {
                return;
            }
            row_dgv_list = e.RowIndex;
            col_dgv_list = e.ColumnIndex;
        }

        /// <summary>
        /// Records the cell the same way a single click does, then runs the Edit handler on it.
        /// </summary>
        private void dgvList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) {
                return;
            }
            row_dgv_list = e.RowIndex;
            col_dgv_list = e.ColumnIndex;
            btnEdit_Click(sender,e);
        }


        /// <summary>
        /// For each row whose name reads "***", the VID comes from id_list at the same index and
        /// the stored flag is set back to 0. After the loop, the lists are refilled from the engine
        /// and the grid is redrawn, which replaces the marks with the stored names.
        /// </summary>
        private void btnRestore_Click(object sender, EventArgs e)
        {
            int rtn = 0;
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    for (int i = 0; i < dgvList.RowCount; i++) {
                        if (class_dgv.get_dgv_cell_str(dgvList, 2, i) == "***") {
                            UInt32 vid = id_list[i];
                            rtn = CYVADOR.EngAPI.M_EC.get(vid, ref v_info);
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_EC.set(vid, v_info);
                            }
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_EC.set(vid, v_info);
                                v_info.Dispose();
                            }
                        }
                    }
                    get_vid_list();
                    disp_list();
                    break;
                case (int)VTYPE.SV_TYPE:
                    for (int i = 0; i < dgvList.RowCount; i++) {
                        if (class_dgv.get_dgv_cell_str(dgvList, 2, i) == "***") {
                            UInt32 vid = id_list[i];
                            rtn = CYVADOR.EngAPI.M_SV.get(vid, ref v_info);
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_SV.set(vid, v_info);
                            }
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_SV.set(vid, v_info);
                                v_info.Dispose();
                            }
                        }
                    }
                    get_vid_list();
                    disp_list();
                    break;
                case (int)VTYPE.DVVAL_TYPE:
                    for (int i = 0; i < dgvList.RowCount; i++) {
                        if (class_dgv.get_dgv_cell_str(dgvList, 2, i) == "***") {
                            UInt32 vid = id_list[i];
                            rtn = CYVADOR.EngAPI.M_DV.get(vid, ref v_info);
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_DV.set(vid, v_info);
                            }
                            if (rtn == 0) {
                                v_info.flag = 0;
                                rtn = CYVADOR.EngAPI.M_DV.set(vid, v_info);
                                v_info.Dispose();
                            }
                        }
                    }
                    get_vid_list();
                    disp_list();
                    break;
            }
        }

//-------------------------------------------------------[dgvDef]

        private void btnNew_Click(object sender, EventArgs e)
        {
            // A new definition starts from the defaults that reset_all writes: ID "1", the type
            // prefix as the name, blank grids and no links. The cursor is then put in the ID box.
            new_flag = 1;
            reset_all();
            edtID.Focus();
        }

        /// <summary>
        /// The link grid, the link count and the picker are reset before the row is checked, so a
        /// rejected row still leaves no links from the previous definition behind.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            int rtn = 0;
            init_dgvNest();
            L_vid_count = 0;
            grpLV.Enabled = false;
            close_L_V();
            v_info.clear();

            // Rows without a VID, and rows marked "***" by Delete, are rejected before any engine
            // call.
            String s = dgvList[1, row_dgv_list].Value.ToString();
            if (s == "") {
                return;
            }
            if (dgvList[2, row_dgv_list].Value.ToString() == "***") {
                MessageBox.Show("!! vid = " + s + " は削除されています。確認してください。");
                return;
            }
            UInt32 vid = Convert.ToUInt32(s);
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    rtn = rtn = CYVADOR.EngAPI.M_EC.get(vid, ref v_info);
                    break;
                case (int)VTYPE.SV_TYPE:
                    rtn = CYVADOR.EngAPI.M_SV.get(vid, ref v_info);
                    break;
                case (int)VTYPE.DVVAL_TYPE:
                    rtn = CYVADOR.EngAPI.M_DV.get(vid, ref v_info);
                    break;
            }
            // disp_dgv_def copies every value it needs into cells, so v_info is disposed right
            // afterward. When get fails, dgvDef keeps the values of the previously displayed
            // definition.
            if (rtn == 0) {
                disp_dgv_def();
                v_info.Dispose();
                dgvDef.Focus();
                dgvDef[2, 0].Selected = true;
                class_lib.beep();
            }
        }


        /// <summary>
        /// Fills the fixed rows of dgvDef from v_info: row 0 format name, 1 size, 2 units, 3 to 5
        /// min, max and nominal rendered by format, 6 to 17 up to four limit triples and 18 to 20
        /// up to three CEIDs. It then sets up or tears down the link list according to the format.
        /// </summary>
        private void disp_dgv_def()
        {
            init_dgvDef();

            edtName.Text = v_info.name;
            edtID.Text = v_info.vid.ToString();

            int i;
            String s;

            s = HSMS.get_ic_name( v_info.format );
            dgvDef[2, 0].Value = s;

            // Format A shows its size as the range "min..max", for example "4..9" for 4 and 9,
            // which btnOK later splits on '.' to recover both bounds. Other formats show the
            // single array size.
            if (v_info.format == ( int )HSMS.FC.A ) {
                dgvDef[2, 1].Value = v_info.min_asize.ToString()+".."+v_info.max_asize.ToString();
            } else {
                dgvDef[2, 1].Value = v_info.asize.ToString();
            }
            dgvDef[2, 2].Value = v_info.units;
            s = CYVADOR.class_data_lib.ptr_to_string_by_format(v_info.min, v_info.format);
            dgvDef[2, 3].Value = s;
            s = CYVADOR.class_data_lib.ptr_to_string_by_format(v_info.max, v_info.format);
            dgvDef[2, 4].Value = s;
            s = CYVADOR.class_data_lib.ptr_to_string_by_format(v_info.nominal, v_info.format);
            dgvDef[2, 5].Value = s;
            if (v_info.format != (int)HSMS.FC.L && v_info.limit != null) {  // list-I では limit を使わないので、除外する。
                //limit
                i = v_info.limit.limitid_count;
                // Limit k fills rows 6+3k, 7+3k and 8+3k, so the third limit (k=2) lands in rows
                // 12, 13 and 14. Counts above 4 are cut to 4 because only twelve rows exist for
                // limits.
                if (i > 0) {
                    if (i > 4) {
                        i = 4;
                    }
                    for (int k = 0; k < i; k++) {
                        dgvDef[2, 6 + 3 * k].Value = v_info.limit.limitid_list[k].limit_id.ToString();
                        s = CYVADOR.class_data_lib.ptr_to_string_by_format(v_info.limit.limitid_list[k].lowerdb, v_info.format);
                        dgvDef[2, 7 + 3 * k].Value = s;
                        s = CYVADOR.class_data_lib.ptr_to_string_by_format(v_info.limit.limitid_list[k].upperdb, v_info.format);
                        dgvDef[2, 8 + 3 * k].Value = s;
                    }
                }
            }

            //ceid
            i = v_info.ce_count;
            // Up to three CEIDs go into rows 18 to 20. Each starts as the value from ceid_list,
            // and get_id_by_name, called with the stored name, can overwrite it through the ref
            // parameter.
            if (i > 0 ) {
                if (i > 3) {
                    i = 3;
                }
                for (int k = 0; k < i; k++) {
                    UInt32 ceid = v_info.ceid_list[k];
                    CYVADOR.EngAPI.M_CE.get_id_by_name(v_info.ce_name_list[k], ref ceid);  //読込んだ定義は名前だけを持つ
                    dgvDef[2, 18 + k].Value = ceid.ToString();
                }
            }

            // For format L, the link list is copied into L_vid_list and L_vname_list and drawn in
            // dgvNest, the picker for the current type is opened and the replace, insert and
            // delete group is enabled. Every other format disables dgvNest and closes the picker.
            if (v_info.format == ( int )HSMS.FC.L ) {  //linku-v
                enable_dgvNest();
                i = v_info.link_v_count;
                L_vid_count = i;
                if (i > 0) {
                    for (int k = 0; k < i; k++) {
                        L_vid_list[k] = v_info.link_vid_list[k];
                        L_vname_list[k] = v_info.link_vname_list[k];
                    }
                }
                disp_dgvNestList();
                show_form_L_V(vtype);
                grpLV.Enabled = true;
            } else {
                disable_dgvNest();
                close_L_V();
            }
        }


//---------------
        private void setup_dgv_def()
        {
            // Four columns and 24 rows: rows 0 to 5 hold the basic properties, 6 to 17 the four
            // limit triples and 18 to 20 the CEIDs.
            class_dgv.dgv_init(dgvDef, 4, 24, 18, cl_def_header);
            for (int i = 0; i < 4; i++) {
                dgvDef.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvDef.Columns[i].HeaderText = dgv_def_header[i];
                dgvDef.Columns [i].Width = dgvDef_size [i] * 8;
            }
            init_dgvDef();
            class_dgv.setup_v_format_on_dgv_cb(dgvDef, 2, 0);
        }


        /// <summary>
        /// Blanks every row, gives the value column the input colour and writes the fixed item
        /// labels and descriptions. btnOK and disp_dgv_def address these rows by number, so the
        /// layout must not change without updating them.
        /// </summary>
        private void init_dgvDef()
        {
            for (int i = 0; i < dgvDef.RowCount; i++) {
                dgvDef.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvDef.Rows[i].Height = ROW_HEIGHT;
                dgvDef[0, i].Value = (i + 1).ToString();
                dgvDef[1, i].Value = "";
                dgvDef[2, i].Value = "";
                dgvDef[3, i].Value = "";
                dgvDef[0, i].Style.BackColor = class_const.cl_number;
                dgvDef[1, i].Style.BackColor = class_const.cl_item;
                dgvDef[2, i].Style.BackColor = class_const.cl_input;
                dgvDef[3, i].Style.BackColor = class_const.cl_item;
            }
            dgvDef[1, 0].Value = "Format";              dgvDef[3, 0].Value = "変数の型名(必須)";
            dgvDef[1, 1].Value = "Size";                dgvDef[3, 1].Value = "変数配列ｻｲｽﾞ(必須)";
            dgvDef[1, 2].Value = "Units ";              dgvDef[3, 2].Value = "単位名(省略可)";
            dgvDef[1, 3].Value = "Min";                 dgvDef[3, 3].Value = "最小値(省略可)";
            dgvDef[1, 4].Value = "Max";                 dgvDef[3, 4].Value = "最大値(省略可)";
            dgvDef[1, 5].Value = "Nominal";             dgvDef[3, 5].Value = "初期値(省略可)";
            dgvDef[1, 6].Value = "Limit-ID";            dgvDef[3, 6].Value = "限界値-ID(数値、省略可)";
            dgvDef[1, 7].Value = "     -Low";           dgvDef[3, 7].Value = "      -下限値";
            dgvDef[1, 8].Value = "     -Upper";         dgvDef[3, 8].Value = "      -上限値";
            dgvDef[1, 9].Value = "Limit-ID";            dgvDef[3, 9].Value = "限界値-ID(数値、省略可)";
            dgvDef[1, 10].Value = "     -Low";          dgvDef[3, 10].Value = "      -下限値";
            dgvDef[1, 11].Value = "     -Upper";        dgvDef[3, 11].Value = "      -上限値";
            dgvDef[1, 12].Value = "Limit-ID";           dgvDef[3, 12].Value = "限界値-ID(数値、省略可)";
            dgvDef[1, 13].Value = "     -Low";          dgvDef[3, 13].Value = "      -下限値";
            dgvDef[1, 14].Value = "     -Upper";        dgvDef[3, 14].Value = "      -上限値";
            dgvDef[1, 15].Value = "Limit-ID";           dgvDef[3, 15].Value = "限界値-ID(数値、省略可)";
            dgvDef[1, 16].Value = "     -Low";           dgvDef[3, 16].Value = "      -下限値";
            dgvDef[1, 17].Value = "     -Upper";        dgvDef[3, 17].Value = "      -上限値";

            // Size defaults to "1", a value btnOK accepts for any format other than A.
            dgvDef[2,1].Value = "1";
            // CEID labels are written only for SV, matching btnOK, which reads rows 18 to 20 only
            // when vtype is SV.
            if (vtype == (int)VTYPE.SV_TYPE) {
                dgvDef[1, 18].Value = "CEID";           dgvDef[3, 18].Value = "値変化時の通知CEID(省略可)";
                dgvDef[1, 19].Value = "CEID";           dgvDef[3, 19].Value = "値変化時の通知CEID(省略可)";
                dgvDef[1, 20].Value = "CEID";           dgvDef[3, 20].Value = "値変化時の通知CEID(省略可)";
            }
        }


        private void setup_dgv_nest()
        {
            // dgvNest is built like dgvList, with ROW_MAX rows, so it has a row for every slot of
            // the link arrays.
            class_dgv.dgv_init(dgvNest, 3, ROW_MAX, 18, cl_nest_header);
            for (int i = 0; i < 3; i++) {
                dgvNest.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvNest.Columns[i].HeaderText = dgv_list_header[i];
                dgvNest.Columns[i].Width = dgvNest_size[i] * 8;
            }
            init_dgvNest();
        }


        /// <summary>
        /// Blanks and renumbers every dgvNest row. When the list shrinks, callers run this before
        /// disp_dgvNestList, because that method writes only the first L_vid_count rows.
        /// </summary>
        private void init_dgvNest()
        {
            for (int i = 0; i < dgvNest.RowCount; i++) {
                dgvNest.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvNest.Rows[i].Height = ROW_HEIGHT;
                dgvNest[0, i].Value = (i + 1).ToString();
                dgvNest[1, i].Value = "";
                dgvNest[2, i].Value = "";
                dgvNest[0, i].Style.Alignment = ALIGN_CENTER;
                dgvNest[1, i].Style.Alignment = ALIGN_RIGHT;
                dgvNest[2, i].Style.Alignment = ALIGN_LEFT;
                dgvNest[0, i].Style.BackColor = class_const.cl_number;
                dgvNest[1, i].Style.BackColor = class_const.cl_item;
                dgvNest[2, i].Style.BackColor = class_const.cl_item;
            }
        }


        /// <summary>
        /// Writes rows 0 to L_vid_count-1 from the link arrays and leaves every later row
        /// untouched.
        /// </summary>
        private void disp_dgvNestList()
        {
            for (int i = 0; i < L_vid_count; i++) {
                dgvNest[1, i].Value = L_vid_list[i].ToString();
                dgvNest[2, i].Value = L_vname_list[i];
            }
        }


        /// <summary>
        /// Enabled only while a format-L definition is displayed.
        /// </summary>
        private void enable_dgvNest()
        {
            dgvNest.Enabled = true;
        }


        private void disable_dgvNest()
        {
            dgvNest.Enabled = false;
        }


        private void dgvDef_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            row_dgv_def = e.RowIndex;
            col_dgv_def = e.ColumnIndex;
        }

        /// <summary>
        /// Double-clicking the value cell of row 0 opens the format picker; the value cells of rows
        /// 18 and 19 open the CEID picker.
        /// </summary>
        private void dgvDef_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            row_dgv_def = e.RowIndex;
            col_dgv_def = e.ColumnIndex;
            if (col_dgv_def == 2 && row_dgv_def == 0) {
                btnFormat_Click(sender, e);
            } else if (col_dgv_def == 2 && row_dgv_def >= 18 && row_dgv_def <= 19) {
                btnCE_Click(sender, e);
            }
        }

        /// <summary>
        /// Opens formFmt modelessly with this form set as its f_vset; this handler itself writes
        /// nothing into dgvDef.
        /// </summary>
        private void btnFormat_Click(object sender, EventArgs e)
        {
            var fm = new formFmt();
            fm.f_vset = this;
            fm.Show();
        }


        /// <summary>
        /// The do-while(false) block lets each validation failure leave with break. rtn then stays
        /// -1, so dgvList is not updated, but the beep and the menu's change mark after the block
        /// still run.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {

            int i_value = 0;
            String vname;

            int rtn = -1;
            int mlen = 0;
            int nlen = 0;
            int len = 0;
            String s;
            String[] str;
            String ic_name;
            int format;
            String s1;

            // Clears the record built by the previous save before a new one is assembled, once the
            // 0xff marker from Load is gone.
            if (vx_info.format != 0xff) {
                free_tvx_info();
            }
            IntPtr p_head = Marshal.AllocCoTaskMem( 8 * 1024 );

            do {
                //必須項目のチェック
                String s_vid;
                // ID and name must not be blank, and the name must be more than the bare type
                // prefix: "SV_" alone is rejected for SV.
                if ( (edtID.Text.Trim() == "") ||
                     ( edtName.Text.Trim() == "") ||
                     ( edtName.Text.Trim() == VHEAD )
                   ) {
                        MessageBox.Show("ID, 名前を確認してください。");
                        break;
                }
                // Format and Size are the two properties that must be filled.
                if ( (class_dgv.get_dgv_cell_str( dgvDef, 2, 0) == "") ||
                     (class_dgv.get_dgv_cell_str( dgvDef, 2, 1) == "")
                   ) {
                    MessageBox.Show("必須項目の設定を確認してください。");
                    break;
                }
                s_vid = edtID.Text;
                // Only text that uint.TryParse accepts gets past this check, so Convert.ToUInt32
                // below cannot fail on the ID.
                if (check_num_string( s_vid ) == false) {
                    MessageBox.Show("IDに数字以外の文字が含まれています。");
                    break;
                }
                vx_info.vid = Convert.ToUInt32(s_vid);
                vname = edtName.Text;
                vx_info.name = vname;

                ic_name = dgvDef[2, 0].Value.ToString();
                // The format name in row 0 is mapped to its code; a negative result means the name
                // is not known.
                format = HSMS.get_format_by_name( ic_name );

                if ( format < 0 ) {
                    MessageBox.Show( "Format定義の文字列が間違っています。" );
                    break;
                }
                vx_info.format = (byte)format;
                // For format L, the Nominal cell is overwritten with the current link count, for
                // example "3" for three links.
                if (format == (int)HSMS.FC.L) {
                    dgvDef[2, 5].Value = L_vid_count.ToString();
                } else if ( format == (int)HSMS.FC.A ) {
                    s = class_dgv.get_dgv_cell_str( dgvDef, 2, 1 );
                    i_value = get_str_byte_length( s );
                    if ( dgvDef[2, 1].Value == null ) {
                        if ( i_value == 0 ) {
                            MessageBox.Show( "A-ﾌｫｰﾏｯﾄで、sizeがZeroです。" );
                            dgvDef[2, 1].Value = "0";
                        } else {
                            mlen = nlen = i_value;
                            dgvDef[2, 1].Value = i_value.ToString();
                        }
                    } else {
                        str = s.Split('.');
                        len = str.Count();
                        if ( len == 1 ) {  // size = 8
                            if ( class_lib.check_num_string( str[0] ) ) {
                                mlen = nlen = Convert.ToInt32( str[0] );
                                if ( dgvDef[2, 5].Value == null) {  //nominal
                                    i_value = 0;
                                } else {
                                    s1 = dgvDef[2, 5].Value.ToString();
                                    i_value = class_lib.get_str_byte_length( s1 );
                                }
                            } else {
                                MessageBox.Show("sizeの値が間違っています。");
                                break;
                            }
                        } else if ( len == 3 ) {   //size = 4 .. 9
                            if ( class_lib.check_num_string( str[0] ) && class_lib.check_num_string( str[2] ) ) {
                                mlen = Convert.ToInt32(str [0]);
                                nlen = Convert.ToInt32(str [2]);
                                if ( dgvDef[2, 5].Value == null) {  //nominal
                                    i_value = 0;
                                } else {
                                    s1 = dgvDef[2, 5].Value.ToString();
                                    i_value = class_lib.get_str_byte_length(s1);
                                }
                                // A range whose lower bound is greater than its upper bound, such
                                // as "9..4", is rejected.
                                if ( mlen > nlen ) {
                                    MessageBox.Show("sizeの値が間違っています。");
                                    break;
                                }
                            } else {
                                MessageBox.Show("sizeの値が間違っています。");
                                break;
                            }
                        } else {  // len = (3以外 && 1以外)
                            MessageBox.Show("sizeの値が間違っています。");
                            break;
                        }
                    }
                } else {
                    // Other formats: Size must be a plain number and "0" is replaced by "1", so
                    // "3" gives an asize, min_asize and max_asize of 3. Text that is not a number
                    // makes Convert.ToInt32 throw, because nothing checks it first.
                    s = class_dgv.get_dgv_cell_str( dgvDef, 2, 1 ); // size
                    i_value = Convert.ToInt32( s );
                    if (i_value == 0) {
                        dgvDef[2, 1].Value = "1";
                    }
                    vx_info.asize = Convert.ToInt32( dgvDef[2, 1].Value.ToString() );
                    mlen = vx_info.asize;
                    nlen = vx_info.asize;
                    i_value = vx_info.asize;
                }

                // Format L stores no length bounds and uses the link count as its size. For
                // formats other than A, a size of zero stops the save here.
                if (vx_info.format == (int)HSMS.FC.L) {
                    mlen = nlen = 0;
                    i_value = L_vid_count;
                } else if (vx_info.asize == 0 && vx_info.format != (int)HSMS.FC.A) {
                    MessageBox.Show("Sizeの値が正しくありません。");
                    break;
                }
                vx_info.min_asize = mlen;
                vx_info.max_asize = nlen;
                // For format A, i_value holds the nominal's byte length at this point: Size "4..9"
                // with nominal "ABC" stores min 4, max 9 and asize 3.
                vx_info.asize = i_value;

                s = class_dgv.get_dgv_cell_str( dgvDef, 2, 2 );
                vx_info.units = s;

                // Min, max and nominal are converted using the variable's format only when the
                // cell is non-empty and not "(null)"; otherwise the field keeps whatever vx_info
                // already holds.
                s = class_dgv.get_dgv_cell_str( dgvDef, 2, 3 );      // min
                if ( s != "" && s != null && s != "(null)" ) {
                    vx_info.min = DshLib.StringToFormatData( s, vx_info.format );
                }
                s = class_dgv.get_dgv_cell_str( dgvDef, 2, 4 );      //max
                if ( s != "" && s != null && s != "(null)" ) {
                    vx_info.max = DshLib.StringToFormatData( s, vx_info.format );
                }
                s = class_dgv.get_dgv_cell_str( dgvDef, 2, 5 );      //nominal
                if ( s != "" && s != null && s != "(null)" && s != "" && s != null) {
                    vx_info.nominal = DshLib.StringToFormatData( s, vx_info.format );
                }

                // The count of a limit object already present in vx_info is reset to zero here;
                // the branches below set limit_count again when they find complete limits.
                if ( vx_info.limit != null ) {
                    i_value = L_vid_count;
                    vx_info.limit.limitid_count = 0;
                }
                // For format L, i_value equals L_vid_count on both paths that reach this test, so
                // a format-L definition without links takes the limit branch instead.
                if (vx_info.format == ( int )HSMS.FC.L && i_value > 0 ) {  //リンクv
                    //* リンク変数ＩＤ(UINT(4))リスト
                    //* リンク変数名(TVID_NAME_LIST)リスト
                    i_value = L_vid_count;
                    uint[] idList = new uint[i_value];
                    String[] nameList = new String[i_value];
                    vx_info.link_vid_list = new uint[i_value];
                    vx_info.link_vname_list = new String[i_value];
                    vx_info.link_v_count = vx_info.link_v_size = i_value;  //listの個数
                    // Link IDs and names are read back from the dgvNest cells in rows 0 to
                    // count-1, not from L_vid_list, so the grid and the arrays must agree when OK
                    // is pressed.
                    for ( int i = 0; i < i_value; i++ ) {
                        idList[i] = (uint)Convert.ToInt32( dgvNest[1, i].Value.ToString() );
                        nameList[i] = dgvNest[2, i].Value.ToString();
                        vx_info.link_vid_list[i] = idList[i];  //linkv
                        vx_info.link_vname_list[i] = nameList[i];
                    }
                } else {  //リンク値以外では限界値が使用可能
                    //* Limit-ID数(INT(4))
                    //* 限界値圏設定リスト
                    i_value = 0;
                    String s_l, s_lo, s_up;
                    // A limit counts only when all three of its cells (ID, low and upper) are
                    // filled; a partly filled triple is skipped.
                    for ( int i = 0; i < 4; i++ ) {
                        s_l = class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i );
                        s_lo = class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i + 1 );
                        s_up = class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i + 2 );
                        if (s_l != "" && s_lo != "" && s_up != "") {
                            i_value++;
                        }
                    }
                    if ( i_value > 0 ) {
                        vx_info.limit = new CYVADOR.TLIMIT_INFO( vx_info.vid );
                        vx_info.limit.limitid_count = i_value;
                        vx_info.limit.limitid_list = new CYVADOR.TLIMIT_ID_INFO[i_value];
                        int lValue = 0;
                        // Complete triples are packed in order: with triples 0 and 2 filled, rows
                        // 6 to 8 become entry 0 and rows 12 to 14 become entry 1. Both bounds are
                        // converted with the variable's own format.
                        for ( int i = 0; i < 4; i++ ) {
                            s_l = (class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i ));
                            s_lo = (class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i + 1 ));
                            s_up = (class_dgv.get_dgv_cell_str( dgvDef, 2, 6 + 3 * i + 2 ));
                            if ( s_l != "" && s_lo != "" && s_up != "" ){
                                vx_info.limit.limitid_list[lValue] = new CYVADOR.TLIMIT_ID_INFO();
                                vx_info.limit.limitid_list[lValue].limit_id = Convert.ToInt32( dgvDef[2, 6 + 3 * i].Value.ToString() );
                                s = dgvDef[2, 6 + 3 * i + 1].Value.ToString();
                                vx_info.limit.limitid_list[lValue].lowerdb = DshLib.StringToFormatData( s, vx_info.format );
                                s = dgvDef[2, 6 + 3 * i + 2].Value.ToString();
                                vx_info.limit.limitid_list[lValue].upperdb = DshLib.StringToFormatData( s, vx_info.format );
                                lValue += 1;
                            }
                        }
                    }
                }

                //CEIDリスト（SV_TYPE)
                if ( vtype == ( int )VTYPE.SV_TYPE ) {
                    // Filled CEID rows among 18 to 20 are counted, then packed in order, and each
                    // CEID's name is looked up from its ID. For example, row 18 empty, "5" in 19
                    // and "7" in 20 give ceid_list {5, 7} after k runs 0, 1 and 2.
                    i_value = 0;
                    for ( int i = 0; i < 3; i++ ) {
                        if (class_dgv.get_dgv_cell_str( dgvDef, 2, 18 + i ) != "" ) {
                            i_value++;
                        }
                    }
                    vx_info.ce_count = i_value;
                    if ( i_value > 0 ) {
                        vx_info.ceid_list = new UInt32[i_value];
                        vx_info.ce_name_list = new String[i_value];  //保存は名前で書く
                        int l_value = 0;
                        int k = 0;
                        while ( l_value < i_value) {
                            if ( class_dgv.get_dgv_cell_str( dgvDef, 2, 18 + k ) != "" ) {
                                vx_info.ceid_list[l_value++] = (uint)Convert.ToInt32( dgvDef[2, 18 + k].Value.ToString().Trim() );
                                vx_info.ce_name_list[l_value - 1] = CYVADOR.EngAPI.M_CE.get_name( vx_info.ceid_list[l_value - 1] );
                            }
                            k++;
                        }
                    }
                }
                /* -> EC-SV-DV情報は必ずここにきてidを設定する */

                switch (vtype) {
                    // In each case an unknown VID is allocated first. rtn from allocate_id is then
                    // overwritten by the result of set, so only set decides success.
                    case (int)VTYPE.EC_TYPE:
                        if (CYVADOR.EngAPI.M_EC.get_TV_INFO(vx_info.vid) == null) rtn = CYVADOR.EngAPI.M_EC.allocate_id( vx_info.vid );  //back-endでもやっているが、ここでやっておくと、fmtによる期待値処理の前に存在確認
                        rtn = CYVADOR.EngAPI.M_EC.set( vx_info.vid, vx_info );
                        break;
                    case (int)VTYPE.SV_TYPE:
                        if (CYVADOR.EngAPI.M_SV.get_TV_INFO(vx_info.vid) == null) rtn = CYVADOR.EngAPI.M_SV.allocate_id(vx_info.vid);  //back-endでもやっているが、ここでやっておくと、fmtによる期待値処理の前に存在確認
                        rtn = CYVADOR.EngAPI.M_SV.set( vx_info.vid, vx_info );
                        break;
                    case (int)VTYPE.DVVAL_TYPE:
                        if (CYVADOR.EngAPI.M_DV.get_TV_INFO(vx_info.vid) == null) rtn = CYVADOR.EngAPI.M_DV.allocate_id(vx_info.vid);  //back-endでもやっているが、ここでやっておくと、fmtによる期待値処理の前に存在確認
                        rtn = CYVADOR.EngAPI.M_DV.set( vx_info.vid, vx_info );
                        break;
                }
                // A negative rtn is reported here. A vtype that matches no case also leaves rtn at
                // -1, without a message.
                if (rtn < 0) {
                    MessageBox.Show(" VID = " + vx_info.vid.ToString() + " を設定できませんでした。");
                }
            } while ( false );

            Marshal.FreeCoTaskMem( p_head );
            // Only a successful set updates dgvList, inserting or replacing the entry through
            // put_bin_id_list, which may also change row_dgv_list and id_count.
            if (rtn >= 0) {
                class_dgv.put_bin_id_list( dgvList, ref row_dgv_list, edtID.Text.Trim(), edtName.Text.Trim(),
                    ref id_count, id_list, name_list );
            }
            class_lib.beep();
            // Runs on every exit from the block, validation failures included.
            f_menu.set_changed();
        }


        /// <summary>
        /// uint.TryParse rejects empty text, non-digit text such as "12a" and values outside 0 to
        /// 4294967295, such as "-1".
        /// </summary>
        private bool check_num_string( String str )
        {
            uint num;
            return uint.TryParse( str, out num );
        }


        /// <summary>
        /// Counts bytes in Shift_JIS, so "ABC" gives 3 and each full-width character counts 2.
        /// </summary>
        private int get_str_byte_length( String str )
        {
            Encoding enc = Encoding.GetEncoding( "Shift_JIS" );
            int lng = enc.GetByteCount( str );
            return ( lng );
        }


        private void btnReset_Click(object sender, EventArgs e)
        {
            reset_all();
        }


        /// <summary>
        /// Puts the editor back into new-entry state: ID "1", the type prefix as the name, the
        /// picker closed, blank property and link grids, a link count of 0 and the link group
        /// disabled.
        /// </summary>
        private void reset_all()
        {
            edtID.Text = "1";

            String v_head;
            // The same prefixes that set_caption stores in VHEAD, chosen here from vtype.
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    v_head = "EC_";
                    break;
                case (int)VTYPE.SV_TYPE:
                    v_head = "SV_";
                    break;
                default:
                    v_head = "DV_";
                    break;
            }
            edtName.Text = v_head;
            close_L_V();
            init_dgvDef();
            init_dgvNest();
            L_vid_count = 0;

            grpLV.Enabled = false;
            disable_dgvNest();
        }


        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closing raises formVSet_FormClosing, which also closes the link picker.
            this.Close();
        }


//-----------------

        private void show_form_L_V( int vt )
        {
            // An open picker receives message 3001 with vt as wParam. Otherwise a new one is
            // created with fm and vt, this form is registered as class_fmgr.f_vset, and the picker
            // is shown. The button for the type being shown is then disabled.
            if ( class_fmgr.f_l_v != null ) {
                WinAPI.SendMessage( class_fmgr.f_l_v.Handle, 3001, vt, 0 );
            } else {
                class_fmgr.f_l_v = new formL_V();
                class_fmgr.f_l_v.fm = fm;
                class_fmgr.f_vset = this;
                class_fmgr.f_l_v.vtype = vt;
                class_fmgr.f_l_v.Show();
            }

            if ( vt == (int)VTYPE.EC_TYPE ) {
                btnEC.Enabled = false;
            } else if ( vt == (int)VTYPE.SV_TYPE) {
                btnSV.Enabled = false;
            } else {
                btnDV.Enabled = false;
            }
        }


        /// <summary>
        /// Closes the picker if there is one, enables all three picker buttons again and disables
        /// the link edit group.
        /// </summary>
        public void close_L_V()
        {
            if (class_fmgr.f_l_v != null) {
                class_fmgr.f_l_v.Close();
            }
            btnEC.Enabled = true;
            btnSV.Enabled = true;
            btnDV.Enabled = true;
            grpLV.Enabled = false;
        }


        /// <summary>
        /// X coordinate of dgvNest's right edge in this form's client coordinates.
        /// </summary>
        public int get_dgvNest_Right()
        {
            return ( dgvNest.Left + dgvNest.Width );
        }


///--------------------------
        private void btnEC_Click(object sender, EventArgs e)
        {
            // The literals 0, 1 and 2 used by these three handlers are compared with VTYPE values
            // in switch_lv_btn and passed to the picker as its type.
            switch_lv_btn( 0 );
            show_form_L_V( 0 );
        }


        private void btnSV_Click(object sender, EventArgs e)
        {
            switch_lv_btn( 1 );
            show_form_L_V( 1 );
        }


        private void btnDV_Click(object sender, EventArgs e)
        {
            switch_lv_btn( 2 );
            show_form_L_V( 2 );
        }


        /// <summary>
        /// Uses the variable currently selected in the picker form. A filled row is overwritten. A
        /// blank row is treated as an append after the last entry, so the count grows and the cursor
        /// moves to the row after it.
        /// </summary>
        private void btnReplace_Click(object sender, EventArgs e)
        {
            // Replacing needs the picker, because the VID and name to write are read from it.
            if ( class_fmgr.f_l_v == null) {
                MessageBox.Show( "変数選択ﾘｽﾄ画面が表示されていません。\r\n  編集したい変数名を選択しなおしてください。" );
                return;
            }
            UInt32 vid = class_fmgr.f_l_v.vid;
            String vname = class_fmgr.f_l_v.vname;

            // UInt32.MaxValue from the picker means it holds no usable selection.
            if (vid == UInt32.MaxValue) {
                MessageBox.Show( "上書き対象の変数指定が無効です。" );
                return;
            }
            // Example with three links: clicking empty row 7 sets row_nest to 3, so the new entry
            // goes into row 3, the count becomes 4 and the cursor moves to row 4.
            if (class_dgv.get_dgv_cell_str( dgvNest, 1, row_nest ) == "" ) row_nest = L_vid_count;  //空き行なら最終行の後に追加
            L_vname_list[row_nest] = vname;
            if (class_dgv.get_dgv_cell_str( dgvNest, 1, row_nest ) != "" ) {
                //上書きモード
                L_vid_list[row_nest] = vid;
                dgvNest[1, row_nest].Value = vid.ToString();
                dgvNest[2, row_nest].Value = vname;
            } else {  //該当行がないので、最終行に追加モード
                L_vid_list[row_nest] = vid;
                dgvNest[1, row_nest].Value = vid.ToString();
                dgvNest[2, row_nest].Value = vname;
                L_vid_count++;
                row_nest++;
            }
            dgvNest[1, row_nest].Selected = true;
        }


        /// <summary>
        /// Insertion goes in front of row_nest. Beyond row 1, or past the last entry, the target
        /// row must already hold an entry, so an insert cannot leave a gap. The cursor then moves
        /// to the row after the inserted one.
        /// </summary>
        private void btnVIns_Click(object sender, EventArgs e)
        {
            // Example: with links A, B, C and row_nest 1, shift_down_list moves C to slot 3 and B
            // to slot 2, X goes into slot 1, the count becomes 4 and the cursor moves to row 2.
            UInt32 vid = class_fmgr.f_l_v.vid;
            String vname = class_fmgr.f_l_v.vname;
            if ( vid == UInt32.MaxValue ) {
                MessageBox.Show( "挿入対象の変数指定が無効です。" );
                return;
            }
            if ( row_nest > 1 || row_nest > L_vid_count ) {
                if ( class_dgv.get_dgv_cell_str( dgvNest, 1, row_nest ) == "" ) {
                    MessageBox.Show( "挿入位置が適当でありません。" );
                    return;
                }
            }
            shift_down_list();
            L_vid_list[row_nest] = vid;
            L_vname_list[row_nest] = vname;

            dgvNest[1, row_nest].Value = vid.ToString();
            dgvNest[2, row_nest].Value = vname;
            L_vid_count++;
            row_nest++;
            // Redraws every entry so that the shifted rows show their new positions.
            disp_dgvNestList();
            dgvNest[1, row_nest].Selected = true;
        }


        /// <summary>
        /// Example: with A, B, C, D and row_nest 1, shift_up_list leaves A, C, D and clears slot 3,
        /// and the count drops to 3. The grid is blanked before the redraw so the old fourth row
        /// disappears.
        /// </summary>
        private void btnVDel_Click(object sender, EventArgs e)
        {
            if ( class_dgv.get_dgv_cell_str( dgvNest, 1, row_nest ) == "" ) {
                return;
            }
            shift_up_list();
            L_vid_count--;
            init_dgvNest();
            disp_dgvNestList();
            dgvNest[1, row_nest].Selected = true;
        }


        /// <summary>
        /// Copies from the last entry downward so that each entry is moved before its slot is
        /// overwritten; the arrays need one free slot past L_vid_count.
        /// </summary>
        private void shift_down_list()
        {
            //reverse loop
            for ( int i = L_vid_count - 1; i >= row_nest; i-- ) {
                L_vid_list[i + 1] = L_vid_list[i];
                L_vname_list[i + 1] = L_vname_list[i];
            }
            L_vid_list[row_nest] = 0;
            L_vname_list[row_nest] = "";
        }


        /// <summary>
        /// Copies upward from row_nest, each slot taking its successor, then clears slot
        /// L_vid_count-1 using the count from before the caller decrements it.
        /// </summary>
        private void shift_up_list()
        {
            //forward-loop
            for ( int i = row_nest; i < L_vid_count; i++ ) {
                L_vid_list[i] = L_vid_list[i + 1];
                L_vname_list[i] = L_vname_list[i + 1];
            }
            L_vid_list[L_vid_count-1] = 0;
            L_vname_list[L_vid_count-1] = "";
        }


        /// <summary>
        /// Afterward exactly one of the three picker buttons is disabled: the one for vt, with any
        /// value other than EC or SV counting as DV.
        /// </summary>
        private void switch_lv_btn( int vt )
        {
            btnEC.Enabled = true;
            btnSV.Enabled = true;
            btnDV.Enabled = true;
            if ( vt == ( int )VTYPE.EC_TYPE ) {
                btnEC.Enabled = false;
            } else if ( vt == ( int )VTYPE.SV_TYPE ) {
                btnSV.Enabled = false;
            } else {
                btnDV.Enabled = false;
            }
        }


        /// <summary>
        /// Header clicks, with RowIndex -1, are ignored so that row_nest always indexes a data row.
        /// </summary>
        private void dgvNest_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) {
                return;
            }
            row_nest = e.RowIndex;
            col_nest = e.ColumnIndex;
        }

        [System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc( ref System.Windows.Forms.Message m )
        {
            // Message 3002 carries in WParam a pointer to an ANSI string, which is written into
            // the Format cell. Message 3005 carries a CEID in WParam and an ANSI string in LParam,
            // and the CEID is put into the first free CEID row. Every message, handled or not,
            // still goes to base.WndProc.
            switch ( m.Msg ) {
                case 3002:
                    String s_tmp = Marshal.PtrToStringAnsi( m.WParam );
                    dgvDef[2,0].Value = s_tmp;
                    break;
                case 3005:
                    int key = ( int )m.WParam;
                    String strValue = Marshal.PtrToStringAnsi( m.LParam );
                    set_dgv_def_ceid( key, strValue );
                    break;
            }
            base.WndProc( ref m );
        }


        /// <summary>
        /// Uses the first empty value cell of rows 18 to 20: with "5" already in row 18, a new CEID
        /// goes into row 19. When all three hold values, nothing changes and a message is shown.
        /// The name argument is not used.
        /// </summary>
        private void set_dgv_def_ceid( int ceid, String name)
        {
            for ( int i = 0; i < 3; i++ ) {
                if ( dgvDef[2, 18 + i].Value == null || dgvDef[2, 18 + i].Value.ToString() == "" ) {
                    dgvDef[2, 18 + i].Value = ceid.ToString();
                    return;
                }
            }
            MessageBox.Show( "これ以上CEIDを設定できません。" );
        }


        /// <summary>
        /// Sets the tool tips for the grids and buttons; the one on dgvList repeats the text the
        /// designer already assigns.
        /// </summary>
        private void setup_hint()
        {
            toolTip1.SetToolTip( dgvList, "登録済みの変数ID表です。" );
            toolTip1.SetToolTip( dgvDef, "変数のﾌﾟﾛﾊﾟﾃｨを入力設定する表です。" );
            toolTip1.SetToolTip( dgvNest, "format=L の場合のﾘﾝｸ変数一覧表です。" );
            toolTip1.SetToolTip( btnRefresh, "変数IDﾘｽﾄの表示を更新します。" );
            toolTip1.SetToolTip( btnDel, "変数IDﾘｽﾄから選択されている変数を削除します。\"***\"が付きます。" );
            toolTip1.SetToolTip( btnRestore, "削除された変数を復活させます。" );
            toolTip1.SetToolTip( btnNew, "新しい変数を作ります。" );
            toolTip1.SetToolTip( btnEdit, "選択されている変数のﾌﾟﾛﾊﾟﾃｨを設定します。" );
            toolTip1.SetToolTip( btnOK, "編集中の変数を確定し、内部に取り込みます。" );
            toolTip1.SetToolTip( btnReset, "編集情報を全てﾘｾｯﾄします。" );
            toolTip1.SetToolTip( btnFormat, "変数のﾌｫｰﾏｯﾄ選択用画面を表示します。" );
            toolTip1.SetToolTip( btnCancel, "変数の設定操作を終了します。" );
            toolTip1.SetToolTip( btnEC, "EC変数ID選択用一覧表を表示します。" );
            toolTip1.SetToolTip( btnSV, "SV変数ID選択用一覧表を表示します。" );
            toolTip1.SetToolTip( btnDV, "DVVAL変数ID選択用一覧表を表示します。" );
            toolTip1.SetToolTip( btnReplace, "現在選択されている変数を変数ID選択用一覧表上の変数と置換します。" );
            toolTip1.SetToolTip( btnVIns, "減殺選択されている変数の前に変数ID選択用一覧表上の変数を挿入します。" );
            toolTip1.SetToolTip( btnLCancel, "変数ID選択用一覧表を閉じる。" );
            toolTip1.SetToolTip( btnVDel, "現在選択されている変数を削除する。" );
        }

        private void btnLCancel_Click(object sender, EventArgs e)
        {
            close_L_V();
        }

        /// <summary>
        /// Only SV definitions have CEID rows. formSelCE opens modally with index 2 and receives
        /// fm, this form and this form's window handle.
        /// </summary>
        private void btnCE_Click(object sender, EventArgs e)
        {
            if ( vtype != ( int )VTYPE.SV_TYPE ) {
                return;
            }
            var frm = new formSelCE();
            frm.index = 2;
            frm.fm = fm;
            frm.f_v = this;
            frm.h_v = Handle;
            frm.ShowDialog();
        }


        //------
        private void free_tvx_info()
        {
            // Empties vx_info so that btnOK builds each save from a cleared record.
            vx_info.clear();
        }
    }
}
