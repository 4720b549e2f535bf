using System;
using System.Drawing;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// Local recipe (RCP) objects in EngAPI.M_RCP: allocate, set, get, delete, list and state, the
    /// same set of local jobs formPP offers for process programs.
    /// </summary>
    public partial class formRCP : Form
    {
        private const int MAX_ID = 256;
        private string[] id_list = new string[MAX_ID];
        private int id_count;
        private TRCP_INFO rcp_info = new TRCP_INFO();
        private formMain fm;

        internal ComboBox cbId, cbState;
        internal TextBox txtRcpbody, txtParaName, txtParaVal;
        internal Button btnAlloc, btnGetList, btnSetInfo, btnGetInfo, btnDelIno, btnSetState, btnGetState, btnQuit;

        public formRCP()
        {
            InitializeComponent();
        }

        private void formRCP_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            cbState.SelectedIndex = 0;
            setup_list();
        }

        private void formRCP_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fRCP = null;
            formMain.fm.btnRcp.Enabled = true;
            rcp_info.Dispose();
            class_form_info.reset_form_info(class_form_info.FX_RCP);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void setup_list()
        {
            id_count = EngAPI.M_RCP.get_id_list(id_list, MAX_ID);
            cbId.Items.Clear();
            cbId.Text = "----";
            for (int i = 0; i < id_count; i++) cbId.Items.Add(id_list[i]);
            if (id_count > 0) cbId.SelectedIndex = 0;
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        // "" when the engine has no RCPID; otherwise the combo text.
        private string get_id()
        {
            if (id_count == 0)
            {
                OutLog("  !! no RCPID");
                return "";
            }
            return cbId.Text;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            setup_list();
            OutLog("----- RCPID list -----");
            OutLog("    count = " + id_count.ToString());
            for (int i = 0; i < id_count; i++) OutLog("      " + i.ToString() + ". " + id_list[i]);
            OutLog("");
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string id = "";
            int ei = dlg_id.DlgBox("Allocate RCPID ", "AllocateするRCPIDを入力してください。", "RCPID001", ref id);
            if (ei != 0) return;
            ei = EngAPI.M_RCP.allocate_id(id);
            OutLog("  M_RCP.allocate_id() ei = " + ei.ToString());
            setup_list();
            cbId.SelectedIndex = Array.IndexOf(id_list, id, 0, Math.Max(id_count, 0));
        }

        // rcpbody and one parameter (when a name is given) from the screen, stored under the RCPID.
        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            rcp_info.clear();
            rcp_info.set_rcpbody(txtRcpbody.Text);
            if (txtParaName.Text != "") rcp_info.add_para(txtParaName.Text, txtParaVal.Text);
            rcp_info.state = cbState.SelectedIndex;
            int ei = EngAPI.M_RCP.set(id, rcp_info);
            OutLog("  M_RCP.set() ei = " + ei.ToString());
            disp_rcp_info.disp_TRCP_INFO(rcp_info);
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            int ei = EngAPI.M_RCP.get(id, ref rcp_info);
            OutLog("  M_RCP.get() ei = " + ei.ToString());
            if (ei == 0) disp_rcp_info.disp_TRCP_INFO(rcp_info);
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            EngAPI.M_RCP.delete(id);
            OutLog("  M_RCP.delete() " + id);
            setup_list();
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            int ei = EngAPI.M_RCP.set_state(id, cbState.SelectedIndex);
            OutLog("  M_RCP.set_state() ei = " + ei.ToString());
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            int state = 0;
            int ei = EngAPI.M_RCP.get_state(id, ref state);
            OutLog("  M_RCP.get_state() ei = " + ei.ToString() + "  state = " + state.ToString() + " " + TRCP_INFO.get_state_name(state));
        }

        private T add<T>(T c, string name, int x, int y, int w, string text, EventHandler click) where T : Control
        {
            c.Name = name;
            c.SetBounds(x, y, w, c is Button ? 23 : 20);
            if (text != null) c.Text = text;
            if (click != null) c.Click += click;
            Controls.Add(c);
            return c;
        }

        private void InitializeComponent()
        {
            SuspendLayout();
            add(new Label(), "", 8, 10, 64, "RCPID選択", null);
            cbId = add(new ComboBox(), "cbId", 76, 7, 160, null, null);
            add(new Label(), "", 8, 39, 64, "rcpbody", null);
            txtRcpbody = add(new TextBox(), "txtRcpbody", 76, 36, 160, null, null);
            add(new Label(), "", 8, 64, 64, "ﾊﾟﾗﾒｰﾀ名", null);
            txtParaName = add(new TextBox(), "txtParaName", 76, 61, 160, null, null);
            add(new Label(), "", 8, 89, 64, "ﾊﾟﾗﾒｰﾀ値", null);
            txtParaVal = add(new TextBox(), "txtParaVal", 76, 86, 160, null, null);
            btnAlloc = add(new Button(), "btnAlloc", 8, 116, 104, "新規ID割り当て", btnAlloc_Click);
            btnGetList = add(new Button(), "btnGetList", 128, 116, 104, "IDﾘｽﾄ表示", btnGetList_Click);
            btnSetInfo = add(new Button(), "btnSetInfo", 8, 145, 104, "RCP情報設定", btnSetInfo_Click);
            btnGetInfo = add(new Button(), "btnGetInfo", 128, 145, 104, "RCP情報取得", btnGetInfo_Click);
            btnDelIno = add(new Button(), "btnDelIno", 8, 174, 104, "RCPID削除", btnDelIno_Click);
            add(new Label(), "", 8, 206, 64, "state", null);
            cbState = add(new ComboBox(), "cbState", 76, 203, 160, null, null);
            cbState.DropDownStyle = ComboBoxStyle.DropDownList;
            cbState.Items.AddRange(new object[] { "0 SETUP", "1 READY", "2 SELECTING", "3 STOP" });
            btnSetState = add(new Button(), "btnSetState", 8, 230, 104, "State設定", btnSetState_Click);
            btnGetState = add(new Button(), "btnGetState", 128, 230, 104, "State取得", btnGetState_Click);
            btnQuit = add(new Button(), "btnQuit", 185, 266, 51, "閉じる", btnQuit_Click);
            ClientSize = new Size(244, 296);
            Name = "formRCP";
            Text = "RCP";
            Load += formRCP_Load;
            FormClosing += formRCP_FormClosing;
            ResumeLayout(false);
        }
    }
}
