using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using CYVADOR;

namespace CalvoNor
{
    #region class formCE の宣言
    public partial class formCE : System.Windows.Forms.Form
    {
        #region 各定数・変数の定義
        private const int MAX_SIZE = 2048;

        private uint[] id_list = new uint[MAX_SIZE];
        private string[] name_list = new string[MAX_SIZE];
        private int ROW_HEIGHT = 16;
        private int ROW_MAX = MAX_SIZE;
        private int current_row_size = MAX_SIZE;

        private int[] dgvList_size = { 5, 6, 22 };
        private string[] dgv_list_header = { "番 号", "CEID", "名 前" };

        private uint[] L_rpid_list = new uint[2048];
        private string[] L_rpname_list = new string[2048];
        private IntPtr[] p_list = new IntPtr[2048];
        private TCE_INFO ce_info = new TCE_INFO();
        private int id_count;
        private uint t_ceid;
        private int row_list;           // グリッド上の行番号
        private int L_rpid_count;
        private int row_L_rpid;
        private int[] dgvRpt_size = { 5, 6, 22 };
        private string[] dgv_rpt_header = { "番 号", "RPID", "名 前" };
        private int[] rpt_id_list = new int[MAX_SIZE]; 
        private string[] report_name_list = new string[MAX_SIZE];
        private int report_count;
        private int rpid_count;

        private uint[] rpid_list = new uint[MAX_SIZE];
        private string[] rpname_list = new string[MAX_SIZE];
        private string rrp_name = "";
        private uint vid;
        private int[] dgvSelRpid_size = { 5, 6, 22 };
        private string[] dgvSelRpid_header = { "番 号", "RPID", "名 前" };
        private int row_sel_vid;
        private uint rrpid;

        public formMain fm;
        public formVMenu f_menu;
        #endregion

        private void resize_list()
        {
            id_list = new uint[current_row_size];
            name_list = new string[current_row_size];
            ROW_MAX = current_row_size;
            L_rpid_list = new uint[current_row_size];
            L_rpname_list = new string[current_row_size];
            get_rpid_list();
        }

        #region formCE : コンストラクタ
        public formCE()
        {
            InitializeComponent();
        }
        #endregion

        #region event formCE_Load : フォームロード時
        private void formCE_Load(object sender, System.EventArgs e)
        {
            fm.set_icon(this);
            this.Top = 0;
            this.Left = 0;

            get_ceid_list();
            disp_list();
            setup_dgv_rpt();
            disp_rp_list();

            dgvList[1, 0].Selected = true;
            reset_all();
            setup_hint();
        }
        #endregion

        #region event formCE_FormClosing : フォーム終了時
        private void formCE_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
        }
        #endregion

        #region event btnRefresh_Click : 一覧表の再表示
        private void btnRefresh_Click(object sender, System.EventArgs e)
        {
            setup_dgv_list();
            get_ceid_list();
            disp_list();
            class_lib.beep();
        }
        #endregion

        #region event btnDel_Click : CE の削除
        private void btnDel_Click(object sender, System.EventArgs e)
        {
            DialogResult ret;

            TCE_INFO ce_info = new TCE_INFO();

            string tr_str = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            if (tr_str.Trim() == "")
                return;
            uint t_ceid = (uint)Convert.ToInt32(tr_str);
            string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);

            ret = MessageBox.Show("ｲﾍﾞﾝﾄID=" + tr_str + " 名前=" + name + " を削除しますか？", "確認", MessageBoxButtons.YesNo);
            if (ret == DialogResult.No)
                return;

            int r = 0;
            r = EngAPI.M_CE.get(t_ceid, ref ce_info);
            if (r == 0) {
                ce_info.flag = 1;
                r = EngAPI.M_CE.set(t_ceid, ce_info);
                ce_info.Dispose();
            }
            if (r == 0)
                dgvList[2, row_list].Value = "***";

            set_change_flag();

            dsh_lib.DshBeep(1, 50);
        }
        #endregion

        #region event btnRestore_Click : 削除した IDの復活
        /// ----------------------------------------------------------------------
        /// <summary>
        ///     ***削除 したIDの復活</summary>
        /// <param name="sender">
        ///     </param>
        /// <param name="e">
        ///     </param>
        /// <remarks>
        ///     復活したら一覧表を再表示する</remarks>
        /// ----------------------------------------------------------------------
        private void btnRestore_Click(object sender, System.EventArgs e)
        {
            TCE_INFO ce_info = new TCE_INFO();
            int r = 0;

            for (int i = 0; i < dgvList.RowCount; i++)
            {
                if (class_dgv.get_dgv_cell_str(dgvList, 2, i) == "***")
                {
                    uint t_ceid = id_list[i];
                    r = EngAPI.M_CE.get(t_ceid, ref ce_info);
                    if (r == 0) {
                        ce_info.flag = 0;
                        r = EngAPI.M_CE.set(t_ceid, ce_info);
                        ce_info.Dispose();
                    }
                }
            }
            get_ceid_list();
            disp_list();
        }
        #endregion

        #region event btnNew_Click : 新規 CEの設定
        private void btnNew_Click(object sender, System.EventArgs e)
        {
            reset_all();          // 編集エリアのクリア
            edtID.Focus();
        }

        private void reset_all()
        {
            L_rpid_count = 0;
            init_dgvRpt();
            edtID.Text = "1";
            edtName.Text = "CE_";
        }
        #endregion

        #region event btnEdit_Click : 選択中の CEの編集
        private void btnEdit_Click(object sender, System.EventArgs e)
        {
            int r = 0;

            init_dgvRpt();
            string ceid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
            if (ceid == "")
                return;
            if ( class_dgv.get_dgv_cell_str(dgvList, 2, row_list)=="***" ) {
                MessageBox.Show("!! ceid = " + ceid + " は削除されています。確認してください。");
                return;
            }
            t_ceid = (uint)Convert.ToInt32(ceid);
            L_rpid_count = 0;
            r = EngAPI.M_CE.get_rp_list(t_ceid, ref L_rpid_list);
            Array.Resize(ref L_rpid_list, MAX_SIZE);     // 上書き・挿入で追加できるよう MAX_SIZE を確保
            if (r > 0)
            {
                L_rpid_count = r;
                string rpname;
                IntPtr work_r = Marshal.AllocCoTaskMem(256);
                for (int i = 0; i < L_rpid_count; i++)
                {
                    rpname = EngAPI.M_RP.get_name(L_rpid_list[i]);
                    if (rpname != "")
                        L_rpname_list[i] = rpname;
                    else
                        L_rpname_list[i] = "";
                }
                Marshal.FreeCoTaskMem(work_r);
                disp_dgvRptList();
                dgvRpt.Focus();
                dgvRpt[1, 0].Selected = true;
                class_lib.beep();
            }
            
            string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);

            edtID.Text = t_ceid.ToString();
            edtName.Text = name;

        }
        #endregion

        #region event setup_dgv_list : 画面初期化処理
        /// ----------------------------------------------------------------------
        /// <summary>
        ///     CE一覧表の表示設定</summary>
        /// <remarks>
        ///     ｄｇｖＬｉｓｔの設定</remarks>
        /// ----------------------------------------------------------------------
        private void setup_dgv_list()
        {
            class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, class_const.cl_RP_header);

            for (int i = 0; i < 3; i++)
            {
                dgvList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvList.Columns[i].HeaderText = dgv_list_header[i];
                dgvList.Columns[i].Width = 8 * dgvList_size[i];
            }
            init_dgvList();
        }

        private void init_dgvList()
        {
            for (int i = 0; i < dgvList.RowCount; i++)
            {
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
        #endregion

        #region int get_ceid_list
        private int get_ceid_list()
        {
            id_count = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_SIZE);
            return id_count;
        }
        #endregion

        #region event private void disp_list
        private void disp_list()
        {
            setup_dgv_list();
            if (id_count > 0)
            {
                init_dgvList();

                for (int i = 0; i < id_count; i++)
                {
                    dgvList[0, i].Value = (i + 1).ToString();
                    dgvList.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    dgvList[1, i].Value = id_list[i].ToString();
                    dgvList[2, i].Value = name_list[i];
                }
            }
        }
        #endregion

        private void setup_L_rpid_list(uint ceid)
        {
            L_rpid_count = EngAPI.M_CE.get_rp_list(ceid, ref L_rpid_list);

        }

        private void setup_dgv_rpt()
        {
            class_dgv.dgv_init(dgvRpt, 3, ROW_MAX, 18, class_const.cl_CE_RP_header);

            for (int i = 0; i < 3; i++)
            {
                dgvRpt.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvRpt.Columns[i].HeaderText = dgv_rpt_header[i];
                dgvRpt.Columns[i].Width = 8 * dgvRpt_size[i];
            }
            init_dgvRpt();
        }

        private void init_dgvRpt()
        {
            for (int i = 0; i < dgvRpt.RowCount; i++)
            {
                dgvRpt.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvRpt.Rows[i].Height = ROW_HEIGHT;
                dgvRpt[0, i].Value = (i + 1).ToString();
                dgvRpt[1, i].Value = "";
                dgvRpt[2, i].Value = "";
                dgvRpt[0, i].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvRpt[1, i].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvRpt[2, i].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
                dgvRpt[0, i].Style.BackColor = class_const.cl_number;
                dgvRpt[1, i].Style.BackColor = class_const.cl_item;
                dgvRpt[2, i].Style.BackColor = class_const.cl_item;
            }
        }

        private void disp_dgvRptList()
        {
            for (int i = 0; i < L_rpid_count; i++)
            {
                dgvRpt[1, i].Value = L_rpid_list[i].ToString();
                dgvRpt[2, i].Value = L_rpname_list[i];
            }

        }

        #region event btnOK_Click : CE定義確定
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            string tr_str = edtID.Text.Trim();
            string name = edtName.Text.Trim();

            if (tr_str == "" || name == "")
            {
                MessageBox.Show("レポートIDまたはレポート名が設定されていません。");
                return;
            }

            ce_info.name = name;
            if (!uint.TryParse(tr_str, out ce_info.ceid))
            {
                MessageBox.Show("IDに数字以外の文字が含まれています。");
                return;
            }

            if (ce_info.ceid == 0)
            {
                MessageBox.Show("レポートIDの値を 0 以外の値にしてください。");
                return;
            }

            report_count = 0;
            for (int i = 0; i < dgvRpt.RowCount; i++)
            {
                tr_str = class_dgv.get_dgv_cell_str(dgvRpt, 1, i);
                name = class_dgv.get_dgv_cell_str(dgvRpt, 2, i);
                if (tr_str == "" || name == "")
                    continue;
                rpt_id_list[report_count] = Convert.ToInt32(tr_str);
                report_name_list[report_count++] = name;
            }

            ce_info.rp_count = report_count;
            if (report_count > 0)
            {
                ce_info.rpid_list = new uint[report_count];
                ce_info.rpname_list = new string[report_count];
                for (int i = 0; i < report_count; i++)
                {
                    ce_info.rpid_list[i] = (uint)rpt_id_list[i];
                    ce_info.rpname_list[i] = report_name_list[i];
                }
            }
            ce_info.enabled = EngAPI.M_CE.get_TCE_INFO(ce_info.ceid) == null || EngAPI.M_CE.get_ceed(ce_info.ceid) == 1;  // 新規は有効、既存はそのまま
            EngAPI.M_CE.set(ce_info.ceid, ce_info);
            ce_info.Dispose();

            class_dgv.put_bin_id_list(dgvList, ref row_list, edtID.Text.Trim(), edtName.Text.Trim(), ref id_count, id_list, name_list);

            class_lib.beep();
            f_menu.set_changed();

        }
        #endregion

        #region event btnReset_Click : 設定値クリア
        private void btnReset_Click(object sender, System.EventArgs e)
        {
            reset_all();
        }
        #endregion

        #region event btnCancel_Click : 本画面を閉じる
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }
        #endregion

        #region event dgvList_CellClick : 一覧表のシングルクリック
        private void dgvList_CellClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
        }
        #endregion

        #region event dgvList_CellDoubleClick : 一覧表のダブルクリック
        private void dgvList_CellDoubleClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_list = e.RowIndex;
            btnEdit_Click(sender, e);       // 選択した行のｲﾍﾞﾝﾄの編集エリアへの編集
        }
        #endregion

        private void dgvRpt_CellClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_L_rpid = e.RowIndex;
        }

        private void dgvRpt_CellDoubleClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_L_rpid = e.RowIndex;
        }

        private void dgvSelRpid_CellClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0) return;
            row_sel_vid = e.RowIndex;
            return;
        }

        private void dgvSelRpid_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        private uint get_dgv_rpid()
        {
            string tr_str = class_dgv.get_dgv_cell_str(dgvSelRpid, 1, row_sel_vid);
            if (tr_str == "")
            {
                MessageBox.Show("変数が選択されていません。");
                return uint.MaxValue;
            }
            rrpid = (uint)Convert.ToInt32(tr_str);
            rrp_name = class_dgv.get_dgv_cell_str(dgvSelRpid, 2, row_sel_vid);
            return (rrpid);
        }

        private void update_rpid_list()
        {
            int ii = 0;
            int i = 0;
            while (ii < L_rpid_count)
            {
                if ( L_rpname_list[i]!="") {
                    L_rpid_list[ii] = L_rpid_list[i];
                    L_rpname_list[ii] = L_rpname_list[i];
                    ii++;
                }
                i++;
            }
        }

        private void btnReplace_Click(object sender, System.EventArgs e)
        {
            if (get_dgv_rpid() == uint.MaxValue)
                return;
            if (class_dgv.get_dgv_cell_str(dgvRpt, 1, row_L_rpid) == "")
                row_L_rpid = L_rpid_count++;    // 空行は最後のレポートの後に追加

            L_rpid_list[row_L_rpid] = rrpid;
            L_rpname_list[row_L_rpid] = rrp_name;
            update_rpid_list();
            disp_dgvRptList();
            if (row_L_rpid < L_rpid_count)
                dgvRpt[1, row_L_rpid + 1].Selected = true;
            row_L_rpid++;
            class_lib.beep();
        }

        private void btnRpIns_Click(object sender, System.EventArgs e)
        {
            if (get_dgv_rpid() == uint.MaxValue)
                return;

            int trw = row_L_rpid;
            if (class_dgv.get_dgv_cell_str(dgvRpt, 1, trw) != "")
            {
                row_L_rpid = trw;
                for (int i = L_rpid_count - 1; i >= trw; i--)
                {
                    L_rpid_list[i + 1] = L_rpid_list[i];
                    L_rpname_list[i + 1] = L_rpname_list[i];
                }
            }
            else
                row_L_rpid = L_rpid_count;      // 空行は最後のレポートの後に追加

            L_rpid_list[row_L_rpid] = rrpid;
            L_rpname_list[row_L_rpid] = rrp_name;
            L_rpid_count++;
            update_rpid_list();

            disp_dgvRptList();
            if (row_L_rpid < L_rpid_count)
                dgvRpt[1, row_L_rpid + 1].Selected = true;
            row_L_rpid++;
            class_lib.beep();
        }

        private void btnRpDel_Click(object sender, System.EventArgs e)
        {
            DialogResult ret;

            int trw = row_L_rpid;
            if (dgvRpt[1, trw].Value.ToString() != "")
            {
                string tr_str = class_dgv.get_dgv_cell_str(dgvRpt, 1, trw);
                string name = class_dgv.get_dgv_cell_str(dgvRpt, 2, trw);

                ret = MessageBox.Show("変数ID=" + tr_str + " 名前=" + name + " を削除しますか？", "確認", MessageBoxButtons.YesNo);
                if (ret == DialogResult.No)
                    return;

                L_rpid_list[trw] = 0;
                L_rpname_list[trw] = "";
                L_rpid_count--;
                update_rpid_list();
                init_dgvRpt();
                disp_dgvRptList();
                class_lib.beep();
            }

        }

        private int get_rpid_list()
        {
            int r = EngAPI.M_RP.get_id_name_list(rpid_list, rpname_list, MAX_SIZE);
            rpid_count = r;
            return (r);
        }

        private void disp_rp_list()
        {
            rpid_count = 0;
            rpid_count = get_rpid_list();
            init_dgvSelRpid();
            disp_rpid_list();
            dgvSelRpid[1, 0].Selected = true;
            if (rpid_count > 0) vid = Convert.ToUInt32(dgvSelRpid[1, 0].Value.ToString());
        }

        private void init_dgvSelRpid()
        {
            class_dgv.dgv_init(dgvSelRpid, 3, rpid_count + 1, 18, class_const.cl_EC_header);   // +1: 追加用の空行

            for (int i = 0; i < 3; i++)
            {
                dgvSelRpid.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelRpid.Columns[i].HeaderText = dgvSelRpid_header[i];
                dgvSelRpid.Columns[i].Width = 8 * dgvSelRpid_size[i];
            }
            init_dgvSelRpid_do();
        }

        private void init_dgvSelRpid_do()
        {
            for (int i = 0; i < dgvSelRpid.RowCount; i++)
            {
                dgvSelRpid.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelRpid.Rows[i].Height = ROW_HEIGHT;
                dgvSelRpid[0, i].Value = (i + 1).ToString();
                dgvSelRpid[1, i].Value = "";
                dgvSelRpid[2, i].Value = "";
                dgvSelRpid[0, i].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dgvSelRpid[1, i].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                dgvSelRpid[2, i].Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
                dgvSelRpid[0, i].Style.BackColor = class_const.cl_number;
                dgvSelRpid[1, i].Style.BackColor = class_const.cl_refer;
                dgvSelRpid[2, i].Style.BackColor = class_const.cl_refer;
            }
        }

        private void disp_rpid_list()
        {
            if (rpid_count > 0 )
            {
                init_dgvSelRpid();
                for (int i = 0; i < rpid_count; i ++ )
                {
                    dgvSelRpid[0, i].Value = (i + 1).ToString();
                    dgvSelRpid[1, i].Value = rpid_list[i].ToString();
                    dgvSelRpid[2, i].Value = rpname_list[i];
                }
            }
        }

        #region private void set_change_flag : 変更フラグを立てる
        private void set_change_flag()
        {
            f_menu.changed = 1;
        }
        #endregion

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
    }
    #endregion
}
