/*
 * Windows Forms tool window that edits per-stream lists of spool function numbers and sends the
 * S2F43 spool setup and S6F23 spooled-data request messages. On load, req_class and local_sf_list
 * both point at EngAPI.M_SPOOL.spool_tab. The list buttons parse the selected stream from
 * cbStream, use it to index stre_list, and redraw lstFunction from f_count and func_list. The send
 * buttons pass static callback delegates, and those callbacks log the end status and reply data.
 * Closing the form clears its class_formid entry and re-enables the main form's spool button.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using CYVADOR;

namespace PrinoRix {
    public class formSPOOL : Form {
        public Int32 eqid;

        /// <summary>
        /// Reloaded from txtScount by btnResetInfo_Click.
        /// </summary>
        int w_count = 0;

        /// <summary>
        /// Replaced with a fresh, empty TSPOOL_INFO by btnResetInfo_Click.
        /// </summary>
        TSPOOL_INFO send_class = new TSPOOL_INFO();
        static TSPOOL_ERR_INFO rsp_class = new TSPOOL_ERR_INFO();
        /// <summary>
        /// Holding each callback delegate in a static field means every send passes the same
        /// instance, and it stays reachable while the class is loaded.
        /// </summary>
        static class_CALLBACK.callback_S2F44 cback_s2f43 = new class_CALLBACK.callback_S2F44(callback_S2F43);
        static class_CALLBACK.callback_S6F24 cback_s6f23 = new class_CALLBACK.callback_S6F24(callback_S6F23);

        private formMain fm = null;

        /// <summary>
        /// After Load, both fields refer to the same object, so a change made through one is seen
        /// through the other until btnSetAll or btnGetAll reassigns a field.
        /// </summary>
        private TSPOOL_INFO req_class, local_sf_list;
        internal Button btnQuit;
        internal Button btnResetAll;
        internal Button btnReset;
        internal Button btnGetAll;
        internal Button btnSetAll;
        internal Button btnGet;
        internal Button btnSet;
        internal Button btnErase;
        internal Button btnRefresh;
        internal Label label4;
        internal Button btnAdd;
        internal Label label3;
        internal ListBox lstFunction;
        internal ComboBox cbFunction;
        internal Label label2;
        internal ComboBox cbStream;
        internal Label label1;
        private GroupBox gbSxFy;
        internal Label label8;
        internal ComboBox cbRsdc;
        internal Label label7;
        internal Label label6;
        private TextBox txtScount;
        internal Label label5;
        internal Button btnS6F23;
        internal Button btnS2F43;
        internal Button btnAddInfo;
        internal Button btnResetInfo;
        private IContainer components = null;

        public formSPOOL() {
            this.InitializeComponent();
        }

        /// <summary>
        /// The form opens at the top of the screen, just to the right of the main form.
        /// </summary>
        private void formSPOOL_Load(Object sender, EventArgs e) {
            this.fm = formMain.fm;

            this.Top = 0;
            Left = fm.Left + fm.Width;

            // When ck_equip() is true, the S2F43/S6F23 send group is disabled.
            if (this.fm.ck_equip()) {
                this.gbSxFy.Enabled = false;
            }

            // Selecting the first items makes the combo texts numeric. The click handlers parse
            // them with Convert.ToInt32, which would throw on the designer's placeholder text.
            cbStream.SelectedIndex = 0;
            cbFunction.SelectedIndex = 0;
            cbRsdc.SelectedIndex = 0;

            // Binds both lists to the engine's spool table. Nothing is copied here.
            req_class = EngAPI.M_SPOOL.spool_tab;
            this.local_sf_list = this.req_class;
        }

        /// <summary>
        /// Undoes the single-window bookkeeping so the main form can open this window again.
        /// </summary>
        private void formSPOOL_FormClosing(Object sender, FormClosingEventArgs e) {
            class_formid.fSPOOL = null;
            this.fm.btnSpool.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_SPOOL);
        }

        private void btnQuit_Click(Object sender, EventArgs e) {
            this.Close();
        }

        private void OutLog(String str) {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// The list box shows the new function at once, and the pair is also stored with
        /// add_spool_SF. Both combo texts must be decimal numbers.
        /// </summary>
        private void btnAdd_Click(Object sender, EventArgs e) {

            this.lstFunction.Items.Add(cbFunction.Text);

            Int32 spool_st;
            Int32 spool_fu;

            spool_st = Convert.ToInt32(cbStream.Text, 10);
            spool_fu = Convert.ToInt32(cbFunction.Text, 10);

            this.local_sf_list.add_spool_SF(spool_st, spool_fu);
        }

        /// <summary>
        /// The stream number is used directly as the stre_list index, so stream 15 reads
        /// stre_list[15]. A null entry leaves the list empty.
        /// </summary>
        private void btnRefresh_Click(Object sender, EventArgs e) {

            lstFunction.Items.Clear();

            Int32 spool_st;
            Int32 spool_fu;

            spool_st = Convert.ToInt32(cbStream.Text, 10);

            if (this.local_sf_list.stre_list[spool_st] == null) {
                return;
            }

            // Only the first f_count entries of func_list are shown. Entries past f_count are
            // ignored.
            for (spool_fu = 0; spool_fu < this.local_sf_list.stre_list[spool_st].f_count; spool_fu++) {
                lstFunction.Items.Add(this.local_sf_list.stre_list[spool_st].func_list[spool_fu].ToString());
            }
        }

        private void btnErase_Click(Object sender, EventArgs e) {

            this.lstFunction.Items.Clear();

            Int32 spool_st;

            spool_st = Convert.ToInt32(cbStream.Text, 10);

            // Zeroing f_count empties the list, and clear(spool_st) then clears that stream in
            // req_class as well.
            this.local_sf_list.stre_list[spool_st].f_count = 0;

            req_class.clear(spool_st);
        }

        private void btnSet_Click(Object sender, EventArgs e) {

            Int32 spool_st;

            spool_st = Convert.ToInt32(cbStream.Text, 10);

            // Copies the stream entry reference, not its contents. The result is then logged from
            // req_class.
            req_class.stre_list[spool_st] = this.local_sf_list.stre_list[spool_st];

            OutLog("  req_class.set() OK");

            disp_spool_info(spool_st);
        }

        private void btnGet_Click(Object sender, EventArgs e) {

            Int32 spool_st;

            spool_st = Convert.ToInt32(cbStream.Text, 10);

            // Takes the stream entry back, then redraws lstFunction and logs it.
            local_sf_list.stre_list[spool_st] = req_class.stre_list[spool_st];

            OutLog("  req_class.get() OK");

            btnRefresh_Click(sender, e);

            disp_spool_info(spool_st);
        }

        /// <summary>
        /// Reads a stream from req_class into a 128-entry buffer. A negative count returns -1 and
        /// leaves local_sf_list alone. Otherwise it copies the count and that many function numbers
        /// into local_sf_list and returns 0.
        /// </summary>
        private Int32 get_a_stream(Int32 s)
        {
            Int32[] f_list = new Int32[128];
            Int32 f_count;

            f_count = req_class.get(s, f_list);
            if (f_count < 0) {
                return (-1);
            }
            local_sf_list.stre_list[s].f_count = f_count;

            if (f_count > 0)
            {
                for (Int32 i = 0; i < f_count; i++)
                {
                    local_sf_list.stre_list[s].func_list[i] = f_list[i];
                }
            }

            return (0);
        }

        /// <summary>
        /// Logs one stream as req_class.get reports it. A negative count logs "none". For a count
        /// of 2 holding functions 1 and 3, it logs "0. 1" and "1. 3".
        /// </summary>
        void disp_spool_info(Int32 s)
        {

            Int32 f_count;
            Int32[] f_list = new Int32[128];

            f_count = req_class.get(s, f_list);

            if (f_count < 0) {
                OutLog("----- S" + s.ToString() + " - none");
            } else {
                OutLog("----- S" + s.ToString() + " - Spool info -----");
                OutLog("    f count   = " + f_count.ToString());

                if (f_count > 0) {
                    for (Int32 f = 0; f < f_count; f++) {
                        OutLog("    " + f.ToString() + ". " + f_list[f].ToString());
                    }
                }
            }
            OutLog("");
        }

        /// <summary>
        /// Both handlers assign the whole object reference, then redraw the selected stream.
        /// </summary>
        private void btnSetAll_Click(Object sender, EventArgs e) {

            this.req_class = this.local_sf_list;
            btnRefresh_Click(sender, e);
        }

        private void btnGetAll_Click(Object sender, EventArgs e) {

            this.local_sf_list = this.req_class;
            this.btnRefresh_Click(sender, e);
        }

        private void btnReset_Click(Object sender, EventArgs e) {

            Int32 spool_st;

            spool_st = Convert.ToInt32(cbStream.Text, 10);

            // Changes only the local count. The function numbers stay in func_list, but Refresh no
            // longer shows them.
            this.local_sf_list.stre_list[spool_st].f_count = 0;

            btnRefresh_Click(sender, e);
        }

        private void btnResetAll_Click(Object sender, EventArgs e) {

            this.local_sf_list.clear();

            btnRefresh_Click(sender, e);
        }

        private void btnResetInfo_Click(Object sender, EventArgs e) {

            // Convert.ToInt32 with no base parses the count text.
            this.w_count = Convert.ToInt32(this.txtScount.Text);

            this.send_class = new TSPOOL_INFO();
        }

        private void btnAddInfo_Click(Object sender, EventArgs e) {

            int stre_n;

            stre_n = Convert.ToInt32(cbStream.Text, 10);

            OutLog("  stream S" + stre_n.ToString() + " set OK");
        }

        /// <summary>
        /// Logs req_class before sending, so the log shows what was submitted. ei is the immediate
        /// send result; the reply arrives later through callback_S2F43.
        /// </summary>
        private void btnS2F43_Click(Object sender, EventArgs e) {

            Int32 ei;

            disp_spool.disp_TSPOOL_INFO(this.req_class);

            class_SendS2F43 classS2F43 = new class_SendS2F43();

            ei = classS2F43.SendS2F43(this.req_class, cback_s2f43, 243);

            OutLog("  s2f43_class.send ei = " + ei.ToString());
        }

        /// <summary>
        /// Error information is displayed only when end_status is 0.
        /// </summary>
        private static Int32 callback_S2F43(Int32 end_status, TSPOOL_ERR_INFO errinfo, UInt32 upara)
        {
            DshLog.log("  ! send_class send_S2F43 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");

            if (end_status == 0) {
                disp_spool.disp_TSPOOL_ERR_INFO(errinfo);
            }

            return 0;
        }

        private void btnS6F23_Click(Object sender, EventArgs e) {

            // rsdc is the selected index of cbRsdc, which is 0 or 1 for its two entries.
            Int32 rsdc = this.cbRsdc.SelectedIndex;
            class_SendS6F23 classS6F23 = new class_SendS6F23();

            Int32 ei = classS6F23.SendS6F23(rsdc, cback_s6f23, 623);
        }

        /// <summary>
        /// rsda is logged only when end_status is 0.
        /// </summary>
        private static Int32 callback_S6F23(Int32 end_status, Int32 rsda, UInt32 upara) {

            DshLog.log("  ! send_class send_S6F23 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");

            if (end_status == 0) {

                DshLog.log("----- Request Spooled Data S6F23 response -----");
                DshLog.log("    rsda  = " + rsda.ToString());
            }

            return 0;
        }

        protected override void Dispose(Boolean disposing) {
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. It creates the controls, wires the click, Load and FormClosing
        /// handlers, and puts the S2F43/S6F23 controls inside gbSxFy, which Load may disable.
        /// </summary>
        private void InitializeComponent() {
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnResetAll = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnGetAll = new System.Windows.Forms.Button();
            this.btnSetAll = new System.Windows.Forms.Button();
            this.btnGet = new System.Windows.Forms.Button();
            this.btnSet = new System.Windows.Forms.Button();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.btnAdd = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.lstFunction = new System.Windows.Forms.ListBox();
            this.cbFunction = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbStream = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbSxFy = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.cbRsdc = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.txtScount = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.btnS6F23 = new System.Windows.Forms.Button();
            this.btnS2F43 = new System.Windows.Forms.Button();
            this.btnAddInfo = new System.Windows.Forms.Button();
            this.btnResetInfo = new System.Windows.Forms.Button();
            this.gbSxFy.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(211, 455);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(49, 24);
            this.btnQuit.TabIndex = 67;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnResetAll
            // 
            this.btnResetAll.Location = new System.Drawing.Point(132, 206);
            this.btnResetAll.Name = "btnResetAll";
            this.btnResetAll.Size = new System.Drawing.Size(112, 24);
            this.btnResetAll.TabIndex = 66;
            this.btnResetAll.Text = "全ｽﾌﾟｰﾙ情報ﾘｾｯﾄ";
            this.btnResetAll.Click += new System.EventHandler(this.btnResetAll_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(12, 206);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(108, 24);
            this.btnReset.TabIndex = 65;
            this.btnReset.Text = "ｽﾌﾟｰﾙ情報ﾘｾｯﾄ";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnGetAll
            // 
            this.btnGetAll.Location = new System.Drawing.Point(132, 174);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new System.Drawing.Size(112, 24);
            this.btnGetAll.TabIndex = 64;
            this.btnGetAll.Text = "全ｽﾌﾟｰﾙ情報取得";
            this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
            // 
            // btnSetAll
            // 
            this.btnSetAll.Location = new System.Drawing.Point(12, 174);
            this.btnSetAll.Name = "btnSetAll";
            this.btnSetAll.Size = new System.Drawing.Size(108, 24);
            this.btnSetAll.TabIndex = 63;
            this.btnSetAll.Text = "全ｽﾌﾟｰﾙ情報設定";
            this.btnSetAll.Click += new System.EventHandler(this.btnSetAll_Click);
            // 
            // btnGet
            // 
            this.btnGet.Location = new System.Drawing.Point(132, 142);
            this.btnGet.Name = "btnGet";
            this.btnGet.Size = new System.Drawing.Size(112, 24);
            this.btnGet.TabIndex = 62;
            this.btnGet.Text = "ｽﾌﾟｰﾙ情報取得";
            this.btnGet.Click += new System.EventHandler(this.btnGet_Click);
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(12, 142);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(108, 24);
            this.btnSet.TabIndex = 61;
            this.btnSet.Text = "Spool情報設定";
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(12, 102);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(136, 24);
            this.btnErase.TabIndex = 60;
            this.btnErase.Text = "Func List消去";
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(12, 70);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(136, 24);
            this.btnRefresh.TabIndex = 59;
            this.btnRefresh.Text = "取込済みFunc List表示";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(164, 46);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(24, 16);
            this.label4.TabIndex = 58;
            this.label4.Text = "==>";
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(100, 38);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(64, 24);
            this.btnAdd.TabIndex = 57;
            this.btnAdd.Text = "Add Func";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(172, 6);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(72, 16);
            this.label3.TabIndex = 56;
            this.label3.Text = "Function list";
            // 
            // lstFunction
            // 
            this.lstFunction.ItemHeight = 12;
            this.lstFunction.Location = new System.Drawing.Point(188, 22);
            this.lstFunction.Name = "lstFunction";
            this.lstFunction.ScrollAlwaysVisible = true;
            this.lstFunction.Size = new System.Drawing.Size(56, 112);
            this.lstFunction.TabIndex = 55;
            // 
            // cbFunction
            // 
            this.cbFunction.Items.AddRange(new object[] {
            "1",
            "3",
            "5",
            "7",
            "9",
            "11",
            "13",
            "15",
            "17",
            "19",
            "21",
            "23",
            "25",
            "27",
            "29",
            "31",
            "33",
            "35",
            "37",
            "39",
            "41",
            "43",
            "45",
            "47",
            "49",
            "51",
            "53",
            "55",
            "57",
            "59"});
            this.cbFunction.Location = new System.Drawing.Point(52, 38);
            this.cbFunction.Name = "cbFunction";
            this.cbFunction.Size = new System.Drawing.Size(40, 20);
            this.cbFunction.TabIndex = 54;
            this.cbFunction.Text = "comboBox1";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 38);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 16);
            this.label2.TabIndex = 53;
            this.label2.Text = "Function";
            // 
            // cbStream
            // 
            this.cbStream.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "15"});
            this.cbStream.Location = new System.Drawing.Point(52, 6);
            this.cbStream.Name = "cbStream";
            this.cbStream.Size = new System.Drawing.Size(40, 20);
            this.cbStream.TabIndex = 52;
            this.cbStream.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 6);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 51;
            this.label1.Text = "Stream";
            // 
            // gbSxFy
            // 
            this.gbSxFy.Controls.Add(this.label8);
            this.gbSxFy.Controls.Add(this.cbRsdc);
            this.gbSxFy.Controls.Add(this.label7);
            this.gbSxFy.Controls.Add(this.label6);
            this.gbSxFy.Controls.Add(this.txtScount);
            this.gbSxFy.Controls.Add(this.label5);
            this.gbSxFy.Controls.Add(this.btnS6F23);
            this.gbSxFy.Controls.Add(this.btnS2F43);
            this.gbSxFy.Controls.Add(this.btnAddInfo);
            this.gbSxFy.Controls.Add(this.btnResetInfo);
            this.gbSxFy.Location = new System.Drawing.Point(6, 236);
            this.gbSxFy.Name = "gbSxFy";
            this.gbSxFy.Size = new System.Drawing.Size(260, 213);
            this.gbSxFy.TabIndex = 69;
            this.gbSxFy.TabStop = false;
            this.gbSxFy.Text = "S2F43(設定） S6F23(要求）送信";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(25, 153);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(89, 15);
            this.label8.TabIndex = 108;
            this.label8.Text = "SPOOLﾃﾞｰﾀ要求";
            // 
            // cbRsdc
            // 
            this.cbRsdc.Items.AddRange(new object[] {
            "転送要求",
            "削除要求"});
            this.cbRsdc.Location = new System.Drawing.Point(118, 173);
            this.cbRsdc.Name = "cbRsdc";
            this.cbRsdc.Size = new System.Drawing.Size(109, 20);
            this.cbRsdc.TabIndex = 107;
            this.cbRsdc.Text = "comboBox1";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(28, 100);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(82, 15);
            this.label7.TabIndex = 106;
            this.label7.Text = "SPOOLの設定";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(139, 58);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(115, 32);
            this.label6.TabIndex = 105;
            this.label6.Text = "上の画面のStream,\r\nFunction Listの内容";
            // 
            // txtScount
            // 
            this.txtScount.Location = new System.Drawing.Point(172, 29);
            this.txtScount.Name = "txtScount";
            this.txtScount.Size = new System.Drawing.Size(39, 19);
            this.txtScount.TabIndex = 104;
            this.txtScount.Text = "1";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(170, 15);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(61, 18);
            this.label5.TabIndex = 103;
            this.label5.Text = "Stream数";
            // 
            // btnS6F23
            // 
            this.btnS6F23.Location = new System.Drawing.Point(6, 171);
            this.btnS6F23.Name = "btnS6F23";
            this.btnS6F23.Size = new System.Drawing.Size(104, 23);
            this.btnS6F23.TabIndex = 102;
            this.btnS6F23.Text = "S6F23送信";
            this.btnS6F23.Click += new System.EventHandler(this.btnS6F23_Click);
            // 
            // btnS2F43
            // 
            this.btnS2F43.Location = new System.Drawing.Point(6, 115);
            this.btnS2F43.Name = "btnS2F43";
            this.btnS2F43.Size = new System.Drawing.Size(104, 23);
            this.btnS2F43.TabIndex = 101;
            this.btnS2F43.Text = "S2F43送信";
            this.btnS2F43.Click += new System.EventHandler(this.btnS2F43_Click);
            // 
            // btnAddInfo
            // 
            this.btnAddInfo.Location = new System.Drawing.Point(9, 58);
            this.btnAddInfo.Name = "btnAddInfo";
            this.btnAddInfo.Size = new System.Drawing.Size(127, 23);
            this.btnAddInfo.TabIndex = 100;
            this.btnAddInfo.Text = "TSPOOL_INFOへ追加";
            this.btnAddInfo.Click += new System.EventHandler(this.btnAddInfo_Click);
            // 
            // btnResetInfo
            // 
            this.btnResetInfo.Location = new System.Drawing.Point(9, 25);
            this.btnResetInfo.Name = "btnResetInfo";
            this.btnResetInfo.Size = new System.Drawing.Size(127, 23);
            this.btnResetInfo.TabIndex = 99;
            this.btnResetInfo.Text = "TSPOOL_INFOのﾘｾｯﾄ";
            this.btnResetInfo.Click += new System.EventHandler(this.btnResetInfo_Click);
            // 
            // formSPOOL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(269, 480);
            this.Controls.Add(this.gbSxFy);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnResetAll);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnGetAll);
            this.Controls.Add(this.btnSetAll);
            this.Controls.Add(this.btnGet);
            this.Controls.Add(this.btnSet);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.lstFunction);
            this.Controls.Add(this.cbFunction);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbStream);
            this.Controls.Add(this.label1);
            this.Name = "formSPOOL";
            this.Text = "formSPOOL";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSPOOL_FormClosing);
            this.Load += new System.EventHandler(this.formSPOOL_Load);
            this.gbSxFy.ResumeLayout(false);
            this.gbSxFy.PerformLayout();
            this.ResumeLayout(false);

        }

    }
}
