/*
 * Shows alarm IDs and names from CYVADOR.EngAPI.M_AL in a three-column grid and edits one alarm's
 * properties in a side panel. On load the panel is reset, the grid is built, id_list and name_list
 * are filled by get_id_name_list, and disp_list paints them. A grid click stores the row in
 * row_list, and Delete and Edit act on that row. Delete first marks an alarm with flag 1 and shows
 * "***". A second delete on a "***" row removes the alarm, and Restore clears the flag on every
 * "***" row. OK checks the fields with ck_prop, writes a TAL_INFO through M_AL.set and updates the
 * grid. Clicking a CE field opens formSelCE, whose choice comes back as window message 3005 in
 * WndProc, with on_off_index picking the target field.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System;
using System.Runtime.InteropServices;
namespace CalvoNor
{
    public class formAlarm : Form
    {

        /// <summary>
        /// Sizes both lists and, through ROW_MAX, the row count passed to dgv_init.
        /// </summary>
        private const int MAX_SIZE = 2048;


        private IContainer components;

        /// <summary>
        /// id_list[i] and name_list[i] form one entry, and disp_list shows entry i in grid row i;
        /// Restore relies on that match when it reads id_list by row index.
        /// </summary>
        private uint[] id_list = new uint[MAX_SIZE];        // included u32
        private string[] name_list = new string[MAX_SIZE];

        private int ROW_HEIGHT = 16;
        private int ROW_MAX = MAX_SIZE;



        /// <summary>
        /// Column widths in characters; setup_dgv_list multiplies by 8 pixels, so 5, 6 and 22
        /// become 40, 48 and 176.
        /// </summary>
        private int[] dgvList_size = new int[] {
            5, 6, 22
        };


        private string[] dgv_list_header = new string[] {
            "番 号",
            "ALID",
            "名 前",
        };

        public formMain fm ;
        /// <summary>
        /// Gets the change notice: set_change_flag writes changed = 1 and btnOK_Click calls
        /// set_changed.
        /// </summary>
        public formVMenu f_menu;

        private Button btnRestore;
        private DataGridView dgvList;
        private Button btnEdit;
        private Button btnNew;
        private Button btnDel;
        private Button btnRefresh;
        private GroupBox groupBox1;
        private Button btnCancel;
        private Button btnReset;
        private Button btnOK;
        private TextBox edtID;
        private Label label1;
        private TextBox edtAlcd;
        private Label label3;
        private TextBox edtName;
        private Label label2;
        private Label label5;
        private TextBox edtAltx;
        private Label label4;
        private TextBox textBox1;
        private Label labCeoff;
        private Label labCeon;
        private TextBox edtCeoff;
        private Label label7;
        private TextBox edtCeon;
        private Label label6;
        private ComboBox cbAled;
        private DataGridViewTextBoxColumn clmNumber;
        private DataGridViewTextBoxColumn clmItem;
        private ToolTip toolTip1;
        /// <summary>
        /// Entry count returned by get_id_name_list; disp_list fills exactly this many rows.
        /// </summary>
        private int id_count;
        /// <summary>
        /// Last clicked row, starting at 0, so Delete or Edit before any click act on row 0.
        /// </summary>
        private int row_list;
        /// <summary>
        /// 0 when the CE-off selector was opened last, 1 for CE-on; WndProc reads it to choose
        /// which field gets the reply.
        /// </summary>
        private int on_off_index;

        public formAlarm()
        {
            this.InitializeComponent();
        }


        /// <summary>
        /// The grid is set up before the list is fetched and painted, because disp_list writes into
        /// existing rows by index.
        /// </summary>
        private void formAlarm_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            Top = 0;
            Left = 0;
            this.reset_all();
            this.setup_dgv_list();
            this.get_alid_list();
            this.disp_list();
            // Highlights row 0, which matches the starting value of row_list.
            dgvList[1, 0].Selected = true;
            this.setup_hint();
        }

        private void formAlarm_FormClosing(object sender, FormClosingEventArgs e)
        {

        }


        /// <summary>
        /// setup_dgv_list clears every row first, so rows beyond the new count do not keep stale
        /// IDs.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            this.setup_dgv_list();
            this.get_alid_list();
            this.disp_list();
        }

        private void btnDel_Click(object sender, EventArgs e)
        {
            CYVADOR.TAL_INFO t = new CYVADOR.TAL_INFO();

            string alid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            // A blank ALID cell is an empty row, so there is nothing to delete.
            if (alid.Trim() == "")
            {
                return;
            }
            uint alid_u = (uint)Convert.ToInt32(alid);
            string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);

            // "***" in the name column marks an alarm that is already soft-deleted.
            if (name != "***")
            {
                DialogResult ret = MessageBox.Show("ｱﾗｰﾑID=" + alid + " 名前=" + name + " を削除しますか？", "確認",
                            MessageBoxButtons.YesNo);
                if (ret == System.Windows.Forms.DialogResult.No)
                {
                    return;
                }
                Int32 ret_i = 0;
                // The record is read, its flag is set to 1 and it is written back; a non-zero
                // return from either call stops the next step.
                ret_i = CYVADOR.EngAPI.M_AL.get(alid_u, ref t);
                if (ret_i == 0)
                {
                    t.flag = 1;
                    ret_i = CYVADOR.EngAPI.M_AL.set(t.alid, t);
                    t.Dispose();
                }

                // The cell changes only when both get and set returned 0, so after a failure the
                // grid still shows the name.
                if (ret_i == 0)
                {
                    dgvList[2, row_list].Value = "***";
                }

            }
            else　// alid_name == "***"
            {
                DialogResult ret = MessageBox.Show("ｱﾗｰﾑID=" + alid + " を完全に削除しますか？", "確認",
                            MessageBoxButtons.YesNo);
                if (ret == System.Windows.Forms.DialogResult.No)
                {
                    return;
                }
                // Removes the alarm for good; the row keeps showing "***" until the list is
                // reloaded.
                CYVADOR.EngAPI.M_AL.delete(alid_u);
            }

            // Reached by both paths once the user answers Yes.
            set_change_flag();
            dsh_lib.DshBeep(1, 50);
        }

        /// <summary>
        /// Scans every grid row, not just the selected one, and clears the flag of each "***" row,
        /// taking the ID from id_list at the same index. The list is then reloaded, so restored
        /// names reappear.
        /// </summary>
        private void btnRestore_Click(object sender, EventArgs e)
        {
            CYVADOR.TAL_INFO t = new CYVADOR.TAL_INFO();
            Int32 ret_i = 0;
            string name;
            for (int i = 0; i < dgvList.RowCount; i++)
            {
                name = class_dgv.get_dgv_cell_str(dgvList, 2, i);
                if (name == "***")
                {
                    uint alid = id_list[i];
                    ret_i = CYVADOR.EngAPI.M_AL.get(alid, ref t);
                    if (ret_i == 0)
                    {
                        t.flag = 0;
                        ret_i = CYVADOR.EngAPI.M_AL.set(alid, t);
                        t.Dispose();
                    }
                }
            }
            this.get_alid_list();
            this.disp_list();
        }

        /// <summary>
        /// Defaults the ID to "1" and the name to "AL_"; reset_prop clears the rest.
        /// </summary>
        private void reset_all()
        {
            edtID.Text = "1";
            edtName.Text = "AL_";
            edtCeoff.Text = "";
            edtCeon.Text = "";
            this.reset_prop();
        }

        private void reset_prop()
        {
            edtAlcd.Text = "";
            edtAltx.Text = "";
            edtCeon.Text = "";
            edtCeoff.Text = "";
            // Index 1 is "enable" in the combo's item list.
            cbAled.SelectedIndex = 1;
            labCeoff.Text = "";
            labCeon.Text = "";
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            this.reset_all();
            edtID.Focus();
        }

        /// <summary>
        /// Loads the selected row's alarm into the panel. Blank rows and "***" rows are refused
        /// with a message before M_AL is called.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            int ret_i = 0;
            uint id_u;

            CYVADOR.TAL_INFO t = new CYVADOR.TAL_INFO();
            string str;
            // Clears the fields first, so values from the previously edited alarm do not remain if
            // the get fails or a CE ID is none.
            this.reset_prop();
            string id_s = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            if (id_s == "")
            {
                System.Windows.Forms.MessageBox.Show("選択されたｾﾙは編集できません。");
                return;
            }
            if (class_dgv.get_dgv_cell_str(dgvList, 2, row_list) == "***")
            {
                System.Windows.Forms.MessageBox.Show("!! alid = " + id_s + " は削除されています。確認してください。");
                return;
            }

            // The cell holds a value written from id_list, so it parses as uint.
            id_u = System.Convert.ToUInt32(id_s);
            string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);
            edtID.Text = id_u.ToString();
            edtName.Text = name;

            ret_i = CYVADOR.EngAPI.M_AL.get(id_u, ref t);
            if (ret_i == 0)
            {
                str = t.alcd.ToString();
                edtAlcd.Text = str;
                edtAltx.Text = t.altx;
                // enabled 0 selects "disable"; any other value selects "enable".
                if (t.enabled == 0)
                {
                    cbAled.SelectedIndex = 0;
                }
                else
                {
                    cbAled.SelectedIndex = 1;
                }
                // A CE ID of uint.MaxValue means no event is linked, so its field stays blank.
                if (t.ceid_off != uint.MaxValue)
                {
                    labCeoff.Text = t.ceoff_name;
                    edtCeoff.Text = t.ceid_off.ToString();
                }
                if (t.ceid_on != uint.MaxValue)
                {
                    edtCeon.Text = t.ceid_on.ToString();
                    labCeon.Text = t.ceon_name;
                }
                t.Dispose();
                class_lib.beep();
            }
        }

        /// <summary>
        /// Reads the panel fields only after ck_prop returns 0, so the Convert calls below get text
        /// that already parsed.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            string str;
            int alcd_i = 0;
            int enbl_i = 0;
            UInt32 off_u = uint.MaxValue;
            UInt32 on_u = uint.MaxValue;
            string off_s = "";
            string on_s = "";
            string text = "";

            int ret_i = ck_prop();
            if (ret_i != 0)
            {
                return;
            }
            str = edtAlcd.Text;
            alcd_i = System.Convert.ToInt32(str);

            str = edtAltx.Text;
            if (str.Length < 40)
            {
                str.PadRight(40);
            }
            text = str;

            // Index 0 or 1 is stored directly as enabled, which btnEdit_Click maps back the same
            // way.
            enbl_i = cbAled.SelectedIndex;
            // A blank CE field is stored as uint.MaxValue, which btnEdit reads back as "none".
            if (edtCeoff.Text.Trim() != "")
            {
                off_u = Convert.ToUInt32(edtCeoff.Text.Trim());
                off_s = labCeoff.Text;
            }
            if (edtCeon.Text.Trim() != "")
            {
                on_u = Convert.ToUInt32(edtCeon.Text.Trim());
                on_s = labCeon.Text;
            }

            CYVADOR.TAL_INFO t = new CYVADOR.TAL_INFO();
            t.alid = Convert.ToUInt32(edtID.Text.Trim());
            str = edtName.Text.Trim();
            t.name = str;
            t.alcd = (byte)alcd_i;
            t.altx = text;
            t.enabled = enbl_i;
            t.ceid_off = off_u;
            // A CE name is copied only when a CE ID was entered; otherwise the field keeps
            // TAL_INFO's own value.
            if (off_s != "")
            {
                t.ceoff_name = off_s;
            }
            t.ceid_on = on_u;
            if (on_s != "")
            {
                t.ceon_name = on_s;
            }

            CYVADOR.EngAPI.M_AL.set(t.alid, t);

            // row_list and id_count are passed by ref, so this call may change the selection and
            // the entry count along with the lists.
            class_dgv.put_bin_id_list(dgvList, ref row_list, edtID.Text.Trim(), edtName.Text.Trim(),
            ref id_count, id_list, name_list);

            class_lib.beep();
            f_menu.set_changed();
        }

        /// <summary>
        /// Returns 0 when every field is valid. Otherwise it returns -1 after showing a message for
        /// the first bad field, checked in the order ID, name, ALCD, CE-off, CE-on. Blank CE fields
        /// pass, and the parsed values are thrown away.
        /// </summary>
        private int ck_prop()
        {
            int ret_i = -1;


            string str = edtID.Text; ;
            uint alid, ceid;
            int alcd;

            // uint.TryParse rejects blank text and negatives such as "-1".
            if (!uint.TryParse(str, out alid))
            {
                System.Windows.Forms.MessageBox.Show("ALIDを設定してください。");
                return ret_i;
            }

            str = edtName.Text.Trim(); ;
            if (str == "")
            {
                System.Windows.Forms.MessageBox.Show("ｱﾗｰﾑ名を設定してください。");
                return ret_i;
            }

            str = edtAlcd.Text;
            if (!int.TryParse(str, out alcd))
            {
                System.Windows.Forms.MessageBox.Show("ALCDの値が間違っています。");
                return ret_i;
            }
            str = edtCeoff.Text.Trim(); ;
            // Only non-blank text is parsed, so an empty CE field means "no event".
            if (str != "" && !uint.TryParse(str, out ceid))
            {
                System.Windows.Forms.MessageBox.Show("CEOffの値が間違っています。");
                return ret_i;
            }
            str = edtCeon.Text.Trim(); ;
            if (str != "" && !uint.TryParse(str, out ceid))
            {
                System.Windows.Forms.MessageBox.Show("CEOnの値が間違っています。");
                return ret_i;
            }

            ret_i = 0;
            return ret_i;
        }

        private void btnReset_Click(object sender, EventArgs e)
        {
            this.reset_all();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Builds the grid with dgv_init, then sets this form's headers, centring and widths on all
        /// three columns.
        /// </summary>
        private void setup_dgv_list()   // formAlarm
        {
            class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, class_const.cl_AL_header);

            for (int i = 0; i < 3; i++)	// formAlarm
            {
                dgvList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Columns[i].HeaderText = this.dgv_list_header[i];
                dgvList.Columns[i].Width = dgvList_size[i] * 8;
            }

            this.init_dgvList();
        }

        /// <summary>
        /// Numbers every row from 1 and blanks the ID and name cells, so the grid shows empty
        /// numbered rows until disp_list fills it.
        /// </summary>
        private void init_dgvList()     // formAlarm
        {
            for (int i = 0; i < dgvList.RowCount; i++)
            {
                dgvList.Columns[0].DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
                dgvList.Rows[i].Height = this.ROW_HEIGHT;
                dgvList[0, i].Value = (i + 1).ToString();
                dgvList[1, i].Value = "";
                dgvList[2, i].Value = "";
                dgvList[0, i].Style.BackColor = class_const.cl_number;
                dgvList[1, i].Style.BackColor = class_const.cl_item;
                dgvList[2, i].Style.BackColor = class_const.cl_item;
            }
        }


        /// <summary>
        /// Asks M_AL for at most 1000 entries, which fits in arrays of MAX_SIZE.
        /// </summary>
        private int get_alid_list()     // formAlarm
        {

            // m_AL.get_id_name_list(uint [] list , string [] name , Int32 max_count) returns Int32 
            id_count = CYVADOR.EngAPI.M_AL.get_id_name_list(this.id_list, this.name_list, 1000);
            // call local funcs --
            this.setup_id_list();

            return this.id_count;
        }


        /// <summary>
        /// Returns id_count unchanged.
        /// </summary>
        private int setup_id_list()     // formAlarm
        {
            return this.id_count;
        }


        /// <summary>
        /// When the count is zero or below, the grid is left untouched.
        /// </summary>
        private void disp_list()        // formAlarm
        {
            if (this.id_count > 0)
            {
                this.init_dgvList();
                for (int i = 0; i < id_count; i++)
                {
                    dgvList[0, i].Value = (i + 1).ToString();
                    dgvList.Columns[1].DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
                    dgvList[1, i].Value = id_list[i].ToString();
                    dgvList[2, i].Value = name_list[i];
                }
            }
        }


        private void set_change_flag()
        {
            this.f_menu.changed = 1;
        }

        private void dgvList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // RowIndex is -1 for a header click, which must not change the selection.
            if (e.RowIndex < 0) return;
            this.row_list = e.RowIndex;
        }

        private void dgvList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            // Stores the row first, because btnEdit_Click reads row_list.
            this.row_list = e.RowIndex;
            this.btnEdit_Click(sender, e);
        }

        /// <summary>
        /// Wired to both Click and DoubleClick, so a single click opens the selector. on_off_index
        /// is set before ShowDialog so that WndProc routes the reply to the CE-off field. The
        /// dialog also gets this form and its handle.
        /// </summary>
        private void edtCeoff_DoubleClick(object sender, EventArgs e)
        {
            formSelCE f = new formSelCE();
            f.index = on_off_index = 0;
            f.fm = this.fm;
            f.f_al = this;
            f.h_al = this.Handle;
            f.ShowDialog();
        }

        private void edtCeon_DoubleClick(object sender, EventArgs e)
        {
            formSelCE f = new formSelCE();
            f.index = on_off_index = 1;
            f.fm = this.fm;
            f.f_al = this;
            f.h_al = Handle;
            f.ShowDialog();
        }
        /// <summary>
        /// Handles message 3005: WParam carries the chosen CE ID and LParam points to an ANSI
        /// string with its name.
        /// </summary>
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand,Name="FullTrust")]
        protected override void WndProc(ref Message m)
        {
            int wParam;
            string lParamStr;
            switch (m.Msg)
            {
                case 3005:	// callback_from_dll
                    wParam = (int)m.WParam;
                    lParamStr = Marshal.PtrToStringAnsi(m.LParam);
                    // Index 0 fills the CE-off pair; any other value fills the CE-on pair.
                    if (on_off_index == 0)
                    {
                        edtCeoff.Text = wParam.ToString();
                        labCeoff.Text = lParamStr;
                    }
                    else
                    {
                        edtCeon.Text = wParam.ToString();
                        labCeon.Text = lParamStr;
                    }
                    break;
            }
            // Every message, 3005 included, still goes to the base handler.
            base.WndProc(ref m);
        }

        private void setup_hint()
        {
            toolTip1.SetToolTip(dgvList, "ID一覧表です。ｾﾙを選択し、編集ﾎﾞﾀﾝをｸﾘｯｸします。ﾀﾞﾌﾞﾙｸﾘｯｸで編集に進むことができます。");
            toolTip1.SetToolTip(btnRefresh, "ID一覧表を更新します。");
            toolTip1.SetToolTip(btnDel, "ID一覧表の選択IDを削除します。名前が *** 表示されます。");
            toolTip1.SetToolTip(btnRestore, "選択位置の、*** 表示の削除したIDを復活させます。");
            toolTip1.SetToolTip(btnNew, "新規IDを登録します。");
            toolTip1.SetToolTip(btnEdit, "選択されているｾﾙのIDの編集を行います。右画面に設定情報が表示されます。");
            toolTip1.SetToolTip(btnOK, "設定したID情報を内部に登録します。");
            toolTip1.SetToolTip(btnReset, "IDの情報編集画面の設定値をﾘｾｯﾄします。");
            toolTip1.SetToolTip(btnCancel, "本画面を閉じます。");
        }

        /// <summary>
        /// Disposes the container holding toolTip1 along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }


        /// <summary>
        /// The two designer columns and the "label8" texts are replaced at load time, by
        /// setup_dgv_list and by reset_prop.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();


            btnRestore = new Button();
            dgvList = new DataGridView();
            clmNumber = new DataGridViewTextBoxColumn();
            clmItem = new DataGridViewTextBoxColumn();
            btnEdit = new Button();
            btnNew = new Button();
            btnDel = new Button();
            btnRefresh = new Button();
            groupBox1 = new GroupBox();
            cbAled = new ComboBox();
            textBox1 = new TextBox();
            labCeoff = new Label();
            labCeon = new Label();
            edtCeoff = new TextBox();
            label7 = new Label();
            edtCeon = new TextBox();
            label6 = new Label();
            label5 = new Label();
            edtAltx = new TextBox();
            label4 = new Label();
            edtAlcd = new TextBox();
            label3 = new Label();
            edtName = new TextBox();
            label2 = new Label();
            edtID = new TextBox();
            label1 = new Label();
            btnCancel = new Button();
            btnReset = new Button();
            btnOK = new Button();
            toolTip1 = new ToolTip(components);
            ((System.ComponentModel.ISupportInitialize)(dgvList)).BeginInit();
            groupBox1.SuspendLayout();
            SuspendLayout();

            btnRestore.Location = new System.Drawing.Point(113, 7);
            btnRestore.Name = "btnRestore";
            btnRestore.Size = new System.Drawing.Size(48, 23);
            btnRestore.TabIndex = 26;
            btnRestore.Text = "復活";
            btnRestore.UseVisualStyleBackColor = true;
            btnRestore.Click += new System.EventHandler(this.btnRestore_Click);

            dgvList.AllowUserToDeleteRows = false;
            dgvList.AllowUserToResizeColumns = false;
            dgvList.AllowUserToResizeRows = false;
            dgvList.BackgroundColor = System.Drawing.SystemColors.Control;
            dgvList.ColumnHeadersHeight = 18;
            dgvList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmNumber,
            this.clmItem});
            dgvList.Location = new System.Drawing.Point(1, 38);
            dgvList.Name = "dgvList";
            dgvList.ReadOnly = true;
            dgvList.RowHeadersVisible = false;
            dgvList.RowTemplate.Height = 21;
            dgvList.Size = new System.Drawing.Size(284, 567);
            dgvList.TabIndex = 25;
            dgvList.CellDoubleClick += new DataGridViewCellEventHandler(dgvList_CellDoubleClick);
            dgvList.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvList_CellClick);

            clmNumber.HeaderText = "番号";
            clmNumber.Name = "clmNumber";
            clmNumber.ReadOnly = true;
            clmNumber.Width = 40;

            clmItem.HeaderText = "項目名";
            clmItem.Name = "clmItem";
            clmItem.ReadOnly = true;

            btnEdit.Location = new System.Drawing.Point(223, 7);
            btnEdit.Name = "btnEdit";
            btnEdit.Size = new System.Drawing.Size(48, 23);
            btnEdit.TabIndex = 24;
            btnEdit.Text = "編集";
            btnEdit.UseVisualStyleBackColor = true;
            btnEdit.Click += new System.EventHandler(this.btnEdit_Click);

            btnNew.Location = new System.Drawing.Point(168, 7);
            btnNew.Name = "btnNew";
            btnNew.Size = new System.Drawing.Size(48, 23);
            btnNew.TabIndex = 23;
            btnNew.Text = "新規";
            btnNew.UseVisualStyleBackColor = true;
            btnNew.Click += new System.EventHandler(this.btnNew_Click);

            btnDel.Location = new System.Drawing.Point(58, 7);
            btnDel.Name = "btnDel";
            btnDel.Size = new System.Drawing.Size(48, 23);
            btnDel.TabIndex = 22;
            btnDel.Text = "削除";
            btnDel.UseVisualStyleBackColor = true;
            btnDel.Click += new System.EventHandler(this.btnDel_Click);

            btnRefresh.Location = new System.Drawing.Point(4, 7);
            btnRefresh.Name = "btnRefresh";
            btnRefresh.Size = new System.Drawing.Size(48, 23);
            btnRefresh.TabIndex = 21;
            btnRefresh.Text = "更新";
            btnRefresh.UseVisualStyleBackColor = true;
            btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);

            groupBox1.Controls.Add(cbAled);
            groupBox1.Controls.Add(textBox1);
            groupBox1.Controls.Add(labCeoff);
            groupBox1.Controls.Add(labCeon);
            groupBox1.Controls.Add(edtCeoff);
            groupBox1.Controls.Add(label7);
            groupBox1.Controls.Add(edtCeon);
            groupBox1.Controls.Add(label6);
            groupBox1.Controls.Add(label5);
            groupBox1.Controls.Add(edtAltx);
            groupBox1.Controls.Add(label4);
            groupBox1.Controls.Add(edtAlcd);
            groupBox1.Controls.Add(label3);
            groupBox1.Controls.Add(edtName);
            groupBox1.Controls.Add(label2);
            groupBox1.Controls.Add(edtID);
            groupBox1.Controls.Add(label1);
            groupBox1.Location = new System.Drawing.Point(291, 33);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new System.Drawing.Size(309, 277);
            groupBox1.TabIndex = 27;
            groupBox1.TabStop = false;
            groupBox1.Text = "アラーム情報編集";

            cbAled.FormattingEnabled = true;
            cbAled.Items.AddRange(new object[] {
            "disable",
            "enable"});
            cbAled.Location = new System.Drawing.Point(52, 133);
            cbAled.Name = "cbAled";
            cbAled.Size = new System.Drawing.Size(68, 20);
            cbAled.TabIndex = 17;

            textBox1.BackColor = System.Drawing.SystemColors.Control;
            textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            textBox1.Location = new System.Drawing.Point(14, 235);
            textBox1.Multiline = true;
            textBox1.Name = "textBox1";
            textBox1.Size = new System.Drawing.Size(258, 36);
            textBox1.TabIndex = 16;
            textBox1.Text = "ce_on, ce_offの入力欄をクリックすると\r\nCEID選択画面がﾎﾟｯﾌﾟｱｯﾌﾟされます。";

            labCeoff.AutoSize = true;
            labCeoff.Location = new System.Drawing.Point(139, 198);
            labCeoff.Name = "labCeoff";
            labCeoff.Size = new System.Drawing.Size(35, 12);
            labCeoff.TabIndex = 15;
            labCeoff.Text = "label8";

            labCeon.AutoSize = true;
            labCeon.Location = new System.Drawing.Point(139, 169);
            labCeon.Name = "labCeon";
            labCeon.Size = new System.Drawing.Size(35, 12);
            labCeon.TabIndex = 14;
            labCeon.Text = "label8";

            edtCeoff.Location = new System.Drawing.Point(53, 195);
            edtCeoff.Name = "edtCeoff";
            edtCeoff.Size = new System.Drawing.Size(67, 19);
            edtCeoff.TabIndex = 13;
            edtCeoff.DoubleClick += new System.EventHandler(this.edtCeoff_DoubleClick);
            edtCeoff.Click += new System.EventHandler(edtCeoff_DoubleClick);

            label7.AutoSize = true;
            label7.Location = new System.Drawing.Point(12, 198);
            label7.Name = "label7";
            label7.Size = new System.Drawing.Size(35, 12);
            label7.TabIndex = 12;
            label7.Text = "ce_off";

            edtCeon.Location = new System.Drawing.Point(53, 164);
            edtCeon.Name = "edtCeon";
            edtCeon.Size = new System.Drawing.Size(67, 19);
            edtCeon.TabIndex = 11;
            edtCeon.DoubleClick += new System.EventHandler(this.edtCeon_DoubleClick);
            edtCeon.Click += new System.EventHandler(edtCeon_DoubleClick);

            label6.AutoSize = true;
            label6.Location = new System.Drawing.Point(12, 167);
            label6.Name = "label6";
            label6.Size = new System.Drawing.Size(33, 12);
            label6.TabIndex = 10;
            label6.Text = "ce_on";

            label5.AutoSize = true;
            label5.Location = new System.Drawing.Point(11, 136);
            label5.Name = "label5";
            label5.Size = new System.Drawing.Size(26, 12);
            label5.TabIndex = 8;
            label5.Text = "aled";

            edtAltx.Location = new System.Drawing.Point(52, 104);
            edtAltx.Name = "edtAltx";
            edtAltx.Size = new System.Drawing.Size(247, 19);
            edtAltx.TabIndex = 7;
            edtAltx.Text = "1234567890123456789012345678901234567890";

            label4.AutoSize = true;
            label4.Location = new System.Drawing.Point(11, 107);
            label4.Name = "label4";
            label4.Size = new System.Drawing.Size(24, 12);
            label4.TabIndex = 6;
            label4.Text = "altx";

            edtAlcd.Location = new System.Drawing.Point(52, 75);
            edtAlcd.Name = "edtAlcd";
            edtAlcd.Size = new System.Drawing.Size(67, 19);
            edtAlcd.TabIndex = 5;

            label3.AutoSize = true;
            label3.Location = new System.Drawing.Point(11, 78);
            label3.Name = "label3";
            label3.Size = new System.Drawing.Size(26, 12);
            label3.TabIndex = 4;
            label3.Text = "alcd";

            edtName.Location = new System.Drawing.Point(52, 47);
            edtName.Name = "edtName";
            edtName.Size = new System.Drawing.Size(179, 19);
            edtName.TabIndex = 3;

            label2.AutoSize = true;
            label2.Location = new System.Drawing.Point(11, 50);
            label2.Name = "label2";
            label2.Size = new System.Drawing.Size(32, 12);
            label2.TabIndex = 2;
            label2.Text = "name";

            edtID.Location = new System.Drawing.Point(52, 17);
            edtID.Name = "edtID";
            edtID.Size = new System.Drawing.Size(67, 19);
            edtID.TabIndex = 1;

            label1.AutoSize = true;
            label1.Location = new System.Drawing.Point(11, 20);
            label1.Name = "label1";
            label1.Size = new System.Drawing.Size(23, 12);
            label1.TabIndex = 0;
            label1.Text = "alid";

            btnCancel.Location = new System.Drawing.Point(503, 7);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(48, 23);
            btnCancel.TabIndex = 30;
            btnCancel.Text = "閉じる";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new System.EventHandler(this.btnCancel_Click);

            btnReset.Location = new System.Drawing.Point(377, 7);
            btnReset.Name = "btnReset";
            btnReset.Size = new System.Drawing.Size(76, 23);
            btnReset.TabIndex = 29;
            btnReset.Text = "全ﾃﾞｰﾀﾘｾｯﾄ";
            btnReset.UseVisualStyleBackColor = true;
            btnReset.Click += new System.EventHandler(this.btnReset_Click);

            btnOK.Location = new System.Drawing.Point(304, 7);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(48, 23);
            btnOK.TabIndex = 28;
            btnOK.Text = "確定";
            btnOK.UseVisualStyleBackColor = true;
            btnOK.Click += new System.EventHandler(this.btnOK_Click);

            AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(607, 603);
            Controls.Add(btnCancel);
            Controls.Add(btnReset);
            Controls.Add(btnOK);
            Controls.Add(groupBox1);
            Controls.Add(btnRestore);
            Controls.Add(dgvList);
            Controls.Add(btnEdit);
            Controls.Add(btnNew);
            Controls.Add(btnDel);
            Controls.Add(btnRefresh);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            Name = "formAlarm";
            Text = "Alarm アラームIDの定義";
            Load += new System.EventHandler(this.formAlarm_Load);
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formAlarm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(dgvList)).EndInit();
            groupBox1.ResumeLayout(false);
            groupBox1.PerformLayout();
            ResumeLayout(false);

        }
    }
}
