/*
 * Lists the EC, SV or DVVAL variables, picked by vtype, as "id  name" lines and keeps the last
 * clicked one in vid and vname for other forms to read. On load it takes its icon from fm, places
 * itself beside formVSet's nest grid and fills the list. Message 3001 switches vtype and refills
 * the list. Every refill resets the selection to vid = UInt32.MaxValue and vname = "". Closing
 * clears class_fmgr.f_l_v.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using CYVADOR;

namespace CalvoNor
{
    /// <summary>
    /// L 型変数にﾘﾝｸする変数の選択一覧 (formVSet の右に表示)。選ばれている変数は vid / vname
    /// (未選択は vid = UInt32.MaxValue)。ﾒｯｾｰｼﾞ 3001 (WParam = vtype) で一覧の種類を切り替える。
    /// </summary>
    public class formL_V : Form
    {
        /// <summary>
        /// Capacity of id_list and name_list, passed to get_id_name_list as its size limit.
        /// </summary>
        private const int MAX_SIZE = 2048;

        public formMain fm;
        public int vtype;
        public uint vid = UInt32.MaxValue;
        public string vname = "";

        private uint[] id_list = new uint[MAX_SIZE];
        private string[] name_list = new string[MAX_SIZE];
        private ListBox lbVar;

        public formL_V()
        {
            lbVar = new ListBox();
            lbVar.Name = "lbVar";
            lbVar.Dock = DockStyle.Fill;
            lbVar.SelectedIndexChanged += new EventHandler(lbVar_SelectedIndexChanged);
            Controls.Add(lbVar);
            ClientSize = new Size(240, 360);
            StartPosition = FormStartPosition.Manual;
            Load += new EventHandler(formL_V_Load);
            FormClosed += new FormClosedEventHandler(formL_V_FormClosed);
        }

        private void formL_V_Load(object sender, EventArgs e)
        {
            fm.set_icon(this);
            if (class_fmgr.f_vset != null) {
                // The point at the grid's right edge, at top 0 in formVSet's client coordinates,
                // is turned into screen coordinates for the manual start position.
                Location = class_fmgr.f_vset.PointToScreen(new Point(class_fmgr.f_vset.get_dgvNest_Right(), 0));
            }
            disp_list();
        }

        private void disp_list()
        {
            int n = 0;
            switch (vtype) {
                case (int)VTYPE.EC_TYPE:
                    n = EngAPI.M_EC.get_id_name_list(id_list, name_list, MAX_SIZE);
                    Text = "EC 変数一覧";
                    break;
                case (int)VTYPE.SV_TYPE:
                    n = EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_SIZE);
                    Text = "SV 変数一覧";
                    break;
                // Any vtype other than 0 or 1, including 2, shows the DV list.
                default:
                    n = EngAPI.M_DV.get_id_name_list(id_list, name_list, MAX_SIZE);
                    Text = "DVVAL 変数一覧";
                    break;
            }
            vid = UInt32.MaxValue;
            vname = "";
            lbVar.Items.Clear();
            for (int i = 0; i < n; i++) {
                lbVar.Items.Add(id_list[i].ToString() + "  " + name_list[i]);
            }
        }

        private void lbVar_SelectedIndexChanged(object sender, EventArgs e)
        {
            int i = lbVar.SelectedIndex;
            // An index of -1 (no selection) leaves vid and vname unchanged.
            if (i < 0) {
                return;
            }
            // Rows were added in list order, so the row index is also the index into id_list and
            // name_list.
            vid = id_list[i];
            vname = name_list[i];
        }

        private void formL_V_FormClosed(object sender, FormClosedEventArgs e)
        {
            class_fmgr.f_l_v = null;
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 3001) {        // 一覧の種類の切り替え
                vtype = m.WParam.ToInt32();
                disp_list();
            }
            // Every message, 3001 included, still goes on to the base handler.
            base.WndProc(ref m);
        }
    }
}
