/*
 * Builds and sends an S2F49 remote command from a form: the user picks a command in cbCmd, adds
 * its parameters one at a time, then sends. The selected index of cbCmd drives three parallel
 * switches, so they must stay in step for every index. setup_cp_name lists the parameter names,
 * set_cp_val shows the matching value boxes, and set_para_info reads those boxes into cmd_info.
 * The counter next links the steps: btnCpName_Click adds the selected parameter and advances it,
 * and btnSend_Click refuses to send until next equals the number of names. The string fields keep
 * the last values entered, which seed the value boxes for later parameters and commands, and both
 * send paths reset next and clear cmd_info afterwards.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using CYVADOR;
namespace PrinoRix
{
    /// <summary>
    /// S2F49送信の  Formクラス
    /// </summary>
    public class formS2F49 : Form
    {
        /// <summary>
        /// Capacity of carid_list and carname_list, also passed to get_id_list as the most IDs it
        /// may return.
        /// </summary>
        const int MAX_ID = 256;
        public int eqid = 0;  // 装置番号
        /// <summary>
        /// Number of IDs get_id_list wrote in setup_list; only the first carid_count entries of
        /// carid_list are filled.
        /// </summary>
        int carid_count;
        /// <summary>
        /// Index of the chosen command in cbCmd, used as the case in setup_cp_name, set_cp_val and
        /// set_para_info; it follows the item order set in InitializeComponent, where 0 is ABORT, 7
        /// is TRANSFER and 10 is STOP.
        /// </summary>
        int cmd_index;
        /// <summary>
        /// Each case in setup_cp_name may set this, but it is then replaced by the number of names
        /// in cbCpName, which is what txtCount shows.
        /// </summary>
        int cp_count;
        /// <summary>
        /// Carrier ID read from cbCarid.Text each time set_cp_val runs, then overwritten from the
        /// value box when a carrier parameter is added.
        /// </summary>
        string carid;
        string[] carid_list = new string[MAX_ID];
        string[] carname_list = new string[MAX_ID];
        /// <summary>
        /// This field and the strings below are the remembered parameter values: init_cmd_para
        /// seeds them, set_cp_val copies them into the value boxes, and set_para_info stores back
        /// whatever the boxes held when a parameter was added.
        /// </summary>
        string command_id;
        string priority;
        string replace;
        string source_port;
        string dest_port;
        string no_blocking_time;
        string expected_duration;
        string wait_timeout;
        string stage_id1;
        string stage_id2;
        string stage_id3;
        //*** デリゲートで使用 ***
        private static CYVADOR.class_CALLBACK.callback_S2F50 cback_s2f49
                                 = new CYVADOR.class_CALLBACK.callback_S2F50(callback_s2f49);
        //
        string objspec = "";
        /// <summary>
        /// Number of parameters already added to cmd_info for the current command; 0 means the next
        /// Add click starts a fresh list. It is mirrored in txtCountX, which btnSend_Click reads
        /// back.
        /// </summary>
        int next;            // 次に変更するPara番号（MAX lenght)
        string cmd_string = "";
        /// <summary>
        /// Parameter list being built; setup_cp_name replaces it with a new instance for each
        /// command and btnSend_Click empties it after each send.
        /// </summary>
        CYVADOR.TERCMD_INFO cmd_info = new CYVADOR.TERCMD_INFO();
        /// <summary>
        /// Reply holder for the waiting send mode, created anew in btnSend_Click before each send.
        /// </summary>
        CYVADOR.TRCMD_ERR_INFO rsp_info;
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ComboBox cbCmd;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnCmdSet;
        private System.Windows.Forms.ComboBox cbCpName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btnCpName;
        private System.Windows.Forms.TextBox txtCount;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txtObjSpec;
        private System.Windows.Forms.ComboBox cbCarid;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Button btnQuit;
        private System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label labV6;
        private System.Windows.Forms.TextBox txtCpVal6;
        private System.Windows.Forms.TextBox txtCpVal5;
        private System.Windows.Forms.Label labV5;
        private System.Windows.Forms.TextBox txtCpVal4;
        private System.Windows.Forms.Label labV4;
        private System.Windows.Forms.Label labV3;
        private System.Windows.Forms.TextBox txtCpVal3;
        private System.Windows.Forms.TextBox txtCpVal2;
        private System.Windows.Forms.Label labV2;
        private System.Windows.Forms.TextBox txtCpVal;
        private System.Windows.Forms.Label labV;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox txtCountX;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        /** コンストラクタ ******/
        public formS2F49()
        {
            InitializeComponent();
        }
        #region メッセージ表示
        /*** Disp1単独で使用したい場合 *********/
        static void OutLog(string str)
        {
            // Writes to the log and then calls CrLf on the shared main form instance, so
            // formMain.fm must exist whenever a log line is written.
            DshLog.log(str);
            formMain.fm.CrLf();
        }
        #endregion
        #region フォーム 開く・閉じる時の処理
        /// <summary>
        /// Positions the form, loads the carrier list, seeds default values and starts on the
        /// TRANSFER command.
        /// </summary>
        private void formS2F49_Load(object sender, EventArgs e)
        {
            // Places the form at the top of the screen just right of the main form: with the main
            // form at Left 100 and Width 400, this form's Left becomes 500.
            Top = 0;
            Left = formMain.fm.Left + formMain.fm.Width;
            // Order matters here: the carrier list is loaded before any value box is filled
            // because set_cp_val reads cbCarid.Text, and init_cmd_para runs before the command is
            // chosen so its defaults reach the boxes.
            setup_list();
            clear_cp_val();
            init_cmd_para();
            txtObjSpec.Text = "ObjSpec";
            // Setting SelectedIndex from -1 to 7 raises SelectedIndexChanged, which runs
            // btnCmdSet_Click and so sets up TRANSFER with next at 0, using the ObjSpec text set
            // just above; the next two lines then set up the same index again directly.
            cbCmd.SelectedIndex = 7;
            cmd_index = 7;
            setup_cp_name(cmd_index);
        }
        /** リスト設定 ******/
        private  void setup_list()
        {
            CYVADOR.TCAR_INFO cari = new CYVADOR.TCAR_INFO();
            // get_id_list fills carid_list with up to MAX_ID IDs and returns how many it wrote.
            carid_count = CYVADOR.EngAPI.M_CAR.get_id_list(carid_list, MAX_ID);
            // Clearing removes the designer's placeholder items; if no IDs come back, nothing is
            // selected and the text "----" stays, which set_cp_val then takes as carid.
            cbCarid.Items.Clear();  cbCarid.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++)
                {
                    cbCarid.Items.Add(carid_list[i]);
                }
                // The first ID becomes the default carrier that set_cp_val copies into carid.
                cbCarid.SelectedIndex = 0;
            }
        }
        private void formS2F49_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Releases the current parameter list before the form reference is dropped.
            cmd_info.Dispose();
            // Clearing the shared form reference and re-enabling the main form's S2F49 button lets
            // the main form open a new instance after this one closes.
            class_formid.fS2F49 = null;
            formMain.fm.btnS2F49.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_S2F49);
        }
        private void btnQuit_Click(object sender, EventArgs e)
        {
            // Close raises FormClosing, so the cleanup in formS2F49_FormClosing runs on this path
            // as well.
            this.Close();
        }
        #endregion
        #region コマンド送信データのセット
        private void init_cmd_para()
        {
            // Sample values that seed the value boxes; priority, replace and the three time values
            // are held as text that set_para_info later converts to U2 items.
            command_id = "command_id";
            priority = "2";
            replace = "3";
            source_port = "source_port";
            dest_port = "dest_port";
            no_blocking_time = "234";
            expected_duration = "200";
            wait_timeout = "300";
            stage_id1 = "stage_id1";
            stage_id2 = "stage_id2";
            stage_id3 = "stage_id3";

        }
        private void btnCmdSet_Click(object sender, EventArgs e)
        {
            // Reads ObjSpec and the chosen command, rebuilds the parameter names and a new
            // cmd_info, and restarts the count at 0, so any half-built list for the previous
            // command is left behind.
            objspec = txtObjSpec.Text.Trim();
            cmd_index = cbCmd.SelectedIndex;
            setup_cp_name(cmd_index);
            next = 0;
            txtCountX.Text = next.ToString();
            OutLog("  ** cmd  = " + cbCmd.Text);
        }
        /** CpName の設定 *****/
        private void setup_cp_name(int x)
        {
            // Lists the parameter names the chosen command takes; x follows the cbCmd item order,
            // and cases 3 and 4 (PAUSE, RESUME) add none.
            cbCpName.Items.Clear();
            clear_cp_val();
            cp_count = 0;
            switch (x)
            {
                case 0:
                    cbCpName.Items.Add("COMMANDID");
                    labV.Visible = true;
                    // set_cp_val runs at the end of this method and replaces this text with
                    // command_id.
                    txtCpVal.Text = "commandid10";
                    cp_count = 1;
                    break;
                case 1:
                    cbCpName.Items.Add("COMMANDID");
                    labV.Visible = true;
                    txtCpVal.Text = "commandid10";
                    cp_count = 1;
                    break;
                case 2:
                    cbCpName.Items.Add("CARRIERID");
                    cp_count = 1;
                    break;
                case 3: break;
                case 4: break;
                case 5:
                    cbCpName.Items.Add("STAGEINFO");
                    cbCpName.Items.Add("TRANSFERINFO");
                    break;
                case 6:
                    cbCpName.Items.Add("STAGEID");
                    break;
                case 7:
                    cbCpName.Items.Add("COMMANDINFO");
                    cbCpName.Items.Add("TRANSFERINFO");
                    cbCpName.Items.Add("STAGEIDLIST");
                    break;
                case 8:
                    cbCpName.Items.Add("CARRIERID");
                    cp_count = 1; break;
                case 9:
                    cbCpName.Items.Add("CARRIERID");
                    cp_count = 1;
                    break;
                case 10:
                    cbCpName.Items.Add("CARRIERID");
                    cp_count = 1;
                    break;
            }
            // The count shown and used later is the number of names listed, whatever cp_count a
            // case set: TRANSFER gives 3, and PAUSE and RESUME give 0.
            cp_count = cbCpName.Items.Count;
            txtCount.Text = cp_count.ToString();
            // Selecting the first name makes set_cp_val and the first Add click work on parameter
            // 0.
            if (cp_count > 0) cbCpName.SelectedIndex = 0;
            // A fresh command object is made from the ObjSpec text and the command name taken by
            // index from the items of cbCmd; btnCpName_Click sets objspec and rcmd again before
            // each add.
            cmd_info = new CYVADOR.TERCMD_INFO(txtObjSpec.Text, cbCmd.Items[cmd_index].ToString());
            set_cp_val(cmd_index);
        }
        /**  cp_valを消去する ***/
        private void clear_cp_val()
        {
            // Hides all six label and value pairs, so callers show only the ones a parameter uses.
            labV.Visible = false;
            labV2.Visible = false;
            labV3.Visible = false;
            labV4.Visible = false;
            labV5.Visible = false;
            labV6.Visible = false;
            //
            txtCpVal.Visible = false;
            txtCpVal2.Visible = false;
            txtCpVal3.Visible = false;
            txtCpVal4.Visible = false;
            txtCpVal5.Visible = false;
            txtCpVal6.Visible = false;
        }
        /** CpValの設定 ******/
        private void set_cp_val(int x)
        {
            // Commands without parameters (PAUSE, RESUME) leave every value box hidden.
            if (cbCpName.Items.Count == 0) return;
            // Refreshes carid from the carrier box on each call, so a carrier chosen after the
            // command still reaches carrier parameters.
            carid = cbCarid.Text;
            clear_cp_val();
            // The set of boxes shown depends on both the command and which of its names is
            // selected.
            int sel = cbCpName.SelectedIndex;
            switch (x)
            {
                case 0:
                    labV.Text = "commandid"; labV.Visible = true;
                    txtCpVal.Text = command_id; txtCpVal.Visible = true;
                    break;
                case 1:
                    labV.Text = "commandid"; labV.Visible = true;
                    txtCpVal.Text = command_id; txtCpVal.Visible = true;
                    break;
                case 2:
                    labV.Text = "carrierid"; labV.Visible = true;
                    txtCpVal.Text = carid; txtCpVal.Visible = true;
                    break;
                case 3: break;
                case 4: break;
                case 5:
                    // For STAGE, STAGEINFO needs six values (a stage ID, then five numbers) and
                    // TRANSFERINFO needs three strings.
                    switch (sel)
                    {
                        case 0:
                            labV.Text = "stageid"; labV2.Text = "priority";
                            labV3.Text = "replace"; labV4.Text = "expectedduration";
                            labV5.Text = "noblockingtime"; labV6.Text = "waittimeout";
                            //
                            txtCpVal.Text = stage_id1; txtCpVal2.Text = priority;
                            txtCpVal3.Text = replace; txtCpVal4.Text = expected_duration;
                            txtCpVal5.Text = no_blocking_time; txtCpVal6.Text = wait_timeout;
                            //
                            labV.Visible = true; labV2.Visible = true;
                            labV3.Visible = true; labV4.Visible = true;
                            labV5.Visible = true;
                            labV6.Visible = true;
                            //
                            txtCpVal.Visible = true; txtCpVal2.Visible = true;
                            txtCpVal3.Visible = true; txtCpVal4.Visible = true;
                            txtCpVal5.Visible = true; txtCpVal6.Visible = true;
                            break;
                        case 1:
                            labV.Text = "carrierid";
                            labV2.Text = "sourceport";
                            labV3.Text = "destport";
                            txtCpVal.Text = carid; txtCpVal2.Text=source_port;
                            txtCpVal3.Text=dest_port;
                            labV.Visible = true; labV2.Visible = true;
                            labV3.Visible = true;
                            txtCpVal.Visible = true; txtCpVal2.Visible = true;
                            txtCpVal3.Visible = true;
                            break;
                    }
                    break;
                case 6:
                    labV.Text = "stageid";
                    labV.Visible = true;
                    txtCpVal.Text = stage_id1;
                    txtCpVal.Visible = true;
                    break;
                case 7:
                    // For TRANSFER, each of its three list parameters uses three boxes, filled
                    // from the remembered fields.
                    switch (sel)
                    {
                        case 0:
                            labV.Text = "commandid"; labV2.Text = "priority";
                            labV3.Text = "replace";
                            txtCpVal.Text = command_id; txtCpVal2.Text = priority;
                            txtCpVal3.Text = replace;
                            labV.Visible = true; labV2.Visible = true; labV3.Visible = true;
                            txtCpVal.Visible = true; txtCpVal2.Visible = true; txtCpVal3.Visible = true;
                            break;
                        case 1:
                            labV.Text = "carrierid";
                            labV2.Text = "sourceport";
                            labV3.Text = "destport";
                            txtCpVal.Text = carid; txtCpVal2.Text = source_port;
                            txtCpVal3.Text = dest_port;
                            labV.Visible = true; labV2.Visible = true; labV3.Visible = true;
                            txtCpVal.Visible = true; txtCpVal2.Visible = true; txtCpVal3.Visible = true;
                            break;
                        case 2:
                            labV.Text = "stageid1";
                            labV2.Text = "stageid2";
                            labV3.Text = "stageid3";
                            txtCpVal.Text = stage_id1; txtCpVal2.Text = stage_id2;
                            txtCpVal3.Text = stage_id3;
                            labV.Visible = true; labV2.Visible = true; labV3.Visible = true;
                            txtCpVal.Visible = true; txtCpVal2.Visible = true; 
                            txtCpVal3.Visible = true;
                            break;
                    }
                    break;
                case 8:
                    labV.Text = "carrierid"; labV.Visible = true;
                    txtCpVal.Text = carid; txtCpVal.Visible = true;
                    break;
                case 9:
                    labV.Text = "carrierid"; labV.Visible = true;
                    txtCpVal.Text = carid; txtCpVal.Visible = true;
                    break;
                case 10:
                    labV.Text = "carrierid"; labV.Visible = true;
                    txtCpVal.Text = carid; txtCpVal.Visible = true;
                    break;
            }
        }
        /** CpNameをセットする ******/
        private void btnCpName_Click(object sender, EventArgs e)
        {
            // Objspec and rcmd are written again on every click, so a change to ObjSpec or to the
            // command text takes effect; the list is emptied only before its first parameter.
            if (next == 0) cmd_info.clear();
            // Both values are refreshed before the early returns below, so they are updated even
            // when there is nothing left to add.
            objspec = txtObjSpec.Text.Trim();
            cmd_info.objspec = objspec;
            cmd_string = cbCmd.Text.Trim();
            cmd_info.rcmd = cmd_string;
            // Nothing more happens when there are no names (PAUSE, RESUME) or when all names have
            // already been added.
            int count = cbCpName.Items.Count;
            if (count == 0) return;
            if (next >= count)
            {          // 設定終わったら抜ける
                return;
            }
            int sel = cbCpName.SelectedIndex;  // 選択中のﾊﾟﾗﾒｰﾀ番号
            OutLog("  ** para name = " + cbCpName.Text);
            // Adds the value or values of the currently selected name; this is normally index
            // next, but differs if the user picked another name in the box.
            int ret = set_para_info(cmd_index);
            if (ret == 0) OutLog("    *Add para OK " + next.ToString());
            else OutLog("  ?Add Error " + next.ToString());
            // Advances even when the add is logged as an error, so txtCountX counts attempts;
            // three clicks on TRANSFER make it 3.
            next++;
            txtCountX.Text = next.ToString();
            if (next >= count)
            {          // 設定終わったら抜ける
                return;
            }
            // Moves to the next name and shows its value boxes, so the user only edits them and
            // clicks again.
            cbCpName.SelectedIndex = next;
            set_cp_val(cmd_index);
        }
        /** コマンド情報にCpを追加していく ******/
        private int set_para_info(int x)
        {
            int rc = 0;
            byte[] userdata = new byte[128];
            byte[] cp_val = new byte[10];
            // sel picks the branch for list parameters, and sname is the name sent with the
            // parameter; sname stays empty only if the name box has no items.
            int sel = cbCpName.SelectedIndex;
            string sname = "";
            if (cbCpName.Items.Count > 0)
            {
                sname = cbCpName.Items[sel].ToString();
            }
            switch (x)
            {
                case 0:
                    {
                        // Each single-value case stores the box text back into its field, so later
                        // displays reuse it, and adds one name and text pair with add_para.
                        command_id = txtCpVal.Text;
                        cmd_info.add_para(sname, command_id);
                        break;
                    }
                case 1:
                    {
                        command_id = txtCpVal.Text;
                        cmd_info.add_para(sname, command_id);
                        break;
                    }
                case 2:
                    {
                        carid = txtCpVal.Text;
                        cmd_info.add_para(sname, carid);
                        break;
                    }
                case 3: break;
                case 4: break;
                case 5:
                    {
                        switch (sel)
                        {
                            case 0:
                                {
                                    // set_para_case_2 opens a list parameter with the given
                                    // element count, and the add_para_data_case_2 calls that
                                    // follow fill it; six calls follow here, one string and five
                                    // numbers, matching the 6.
                                    cmd_info.set_para_case_2(sname, 6);
                                    cmd_info.add_para_data_case_2(txtCpVal.Text);
                                    priority = txtCpVal2.Text;
                                    // The text is turned into a U2 item by StringToFormatData,
                                    // passed with count 1, and the returned memory is released
                                    // with FreeCoTaskMem right after the add; the same pattern
                                    // repeats for each number below.
                                    IntPtr mem = class_dsh_lib.StringToFormatData(txtCpVal2.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    //
                                    replace = txtCpVal3.Text;
                                    mem = class_dsh_lib.StringToFormatData(txtCpVal3.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    //
                                    expected_duration = txtCpVal4.Text;
                                    mem = class_dsh_lib.StringToFormatData(txtCpVal4.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    //
                                    no_blocking_time = txtCpVal5.Text;
                                    mem = class_dsh_lib.StringToFormatData(txtCpVal5.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    //
                                    wait_timeout = txtCpVal6.Text;
                                    mem = class_dsh_lib.StringToFormatData(txtCpVal6.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    break;
                                }
                            case 1:
                                {  
                                    // Three string elements follow, matching the declared count of
                                    // 3.
                                    cmd_info.set_para_case_2(sname, 3);
                                    carid = txtCpVal.Text;
                                    cmd_info.add_para_data_case_2(carid);
                                    source_port = txtCpVal2.Text;
                                    cmd_info.add_para_data_case_2(source_port);
                                    dest_port = txtCpVal3.Text;
                                    cmd_info.add_para_data_case_2(dest_port);
                                }
                                break;
                        }
                    }
                    break;   
                case 6:
                    {
                        // STAGEDELETE sends a single stage ID as a plain name and value parameter.
                        stage_id1 = txtCpVal.Text;
                        cmd_info.add_para(sname, stage_id1);
                        break;
                    }
                case 7:
                    {
                        switch (sel)
                        {
                            case 0:
                                {
                                    // COMMANDINFO holds one string and two U2 numbers, the three
                                    // elements declared.
                                    cmd_info.set_para_case_2(sname, 3);
                                    command_id = txtCpVal.Text;
                                    cmd_info.add_para_data_case_2(command_id);
                                    priority = txtCpVal2.Text;
                                    IntPtr mem = class_dsh_lib.StringToFormatData(txtCpVal2.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    //
                                    replace = txtCpVal3.Text;
                                    mem = class_dsh_lib.StringToFormatData(txtCpVal3.Text, HSMS.ICODE_U2);
                                    cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, mem);
                                    Marshal.FreeCoTaskMem(mem);
                                    break;
                                }
                            case 1:
                                {
                                    cmd_info.set_para_case_2(sname, 3);
                                    carid = txtCpVal.Text;
                                    cmd_info.add_para_data_case_2(carid);
                                    source_port = txtCpVal2.Text;
                                    cmd_info.add_para_data_case_2(source_port);
                                    dest_port = txtCpVal3.Text;
                                    cmd_info.add_para_data_case_2(dest_port);
                                }
                                break;
                            case 2:
                                {
                                    // STAGEIDLIST holds three stage ID strings, the three elements
                                    // declared.
                                    cmd_info.set_para_case_2(sname, 3);
                                    stage_id1 = txtCpVal.Text;
                                    cmd_info.add_para_data_case_2(stage_id1);
                                    stage_id2 = txtCpVal2.Text;
                                    cmd_info.add_para_data_case_2(stage_id2);
                                    stage_id3 = txtCpVal3.Text;
                                    cmd_info.add_para_data_case_2(stage_id3);
                                }
                                break;
                        }
                    }
                    break;
                case 8:
                    {
                        // PP_SELECT, START and STOP each send the carrier ID as one plain
                        // parameter.
                        carid = txtCpVal.Text;
                        cmd_info.add_para(sname, carid);
                        break;
                    }
                case 9:
                    {
                        carid = txtCpVal.Text;
                        cmd_info.add_para(sname, carid);
                        break;
                    }
                case 10:
                    {
                        carid = txtCpVal.Text;
                        cmd_info.add_para(sname, carid);
                        break;
                    }
            }
            return rc;
        }
        #endregion
        /// <summary>
        /// Choosing a command in the list acts like pressing the set button, so the parameter names
        /// and the counter follow the selection at once.
        /// </summary>
        private void cbCmd_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnCmdSet_Click(sender, e);
        }
        /// ************* Callback ***************
        private static int callback_s2f49(int end_status, TRCMD_ERR_INFO rspinfo, UInt32 upara)
        {
            // Static, so it reaches no form fields; it logs the end status, shows the reply only
            // when the status is 0, and always disposes the reply object before returning 0.
            DshLog.log("  ! s2f49_info.send_S2f49 end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {
                disp_rc_info.disp_TRCMD_ERR_INFO(rspinfo);
            }
            rspinfo.Dispose();
            return 0;
        }
        private void btnSend_Click(object sender, EventArgs e)
        {
            // Sending is allowed only when every listed name has been added: for TRANSFER's 3
            // names, txtCountX must read 3. Convert.ToInt32 throws FormatException if that box
            // holds non-numeric text.
            int count = cbCpName.Items.Count;
            int added = Convert.ToInt32(txtCountX.Text);
            if (count != added)
            {           /* ﾊﾟﾗﾒｰﾀの設定が未完了 */
                MessageBox.Show("!! 全ﾊﾟﾗﾒｰﾀの設定が未完了です。", "please set parameter", MessageBoxButtons.OK, 
                  MessageBoxIcon.Exclamation);
                return;
            }
            // Shows the command about to be sent.
            disp_erc_info.disp_TERCMD_INFO(cmd_info);
            rsp_info = new CYVADOR.TRCMD_ERR_INFO();
            //***********  S2F49 を send ******
            CYVADOR.class_SendS2F49 s2f49_info = new CYVADOR.class_SendS2F49();
            int ei = 0;
            // Send mode 0 sends with the static callback delegate, which handles the reply later;
            // any other mode blocks in SendS2F49_wait until rsp_info is filled.
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s2f49_info.SendS2F49(cmd_info, cback_s2f49, 249);
                OutLog("  s2f49_info.sends2f49() ei = " + ei.ToString());
            }
            else
            {
                ei = s2f49_info.SendS2F49_wait(cmd_info, ref rsp_info);
                OutLog("  S2F49 send_wait() ei = " + ei.ToString());
                // The reply is shown and disposed only when the wait returned 0.
                if (ei == 0)
                {
                    //調査中には下記メソッドで取得した値を使う  
                    disp_rc_info.disp_TRCMD_ERR_INFO(rsp_info);
                    rsp_info.Dispose();
                }
            }
            // In both modes, whether or not the send succeeded, the count restarts and cmd_info is
            // emptied, so the next send needs every parameter added again; the next Add click sets
            // ObjSpec and rcmd again.
            next = 0;
            txtCountX.Text = next.ToString();
            cmd_info.clear();
        }
        /// <summary>
        /// Disposes the designer components only when called with disposing true, then lets the
        /// base Form release its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Designer layout: the order of the cbCmd items here fixes the command indexes used by the
        /// three switches, and the items given to cbCpName and cbCarid are placeholders that
        /// setup_cp_name and setup_list clear.
        /// </summary>
        private void InitializeComponent()
        {
            this.cbCmd = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnCmdSet = new System.Windows.Forms.Button();
            this.cbCpName = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnCpName = new System.Windows.Forms.Button();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.txtObjSpec = new System.Windows.Forms.TextBox();
            this.cbCarid = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSend = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.labV6 = new System.Windows.Forms.Label();
            this.txtCpVal6 = new System.Windows.Forms.TextBox();
            this.txtCpVal5 = new System.Windows.Forms.TextBox();
            this.labV5 = new System.Windows.Forms.Label();
            this.txtCpVal4 = new System.Windows.Forms.TextBox();
            this.labV4 = new System.Windows.Forms.Label();
            this.labV3 = new System.Windows.Forms.Label();
            this.txtCpVal3 = new System.Windows.Forms.TextBox();
            this.txtCpVal2 = new System.Windows.Forms.TextBox();
            this.labV2 = new System.Windows.Forms.Label();
            this.txtCpVal = new System.Windows.Forms.TextBox();
            this.labV = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtCountX = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // cbCmd
            // 
            this.cbCmd.FormattingEnabled = true;
            this.cbCmd.Items.AddRange(new object[] {
            "ABORT",
            "CANCEL",
            "INFOUPDATE",
            "PAUSE",
            "RESUME",
            "STAGE",
            "STAGEDELETE",
            "TRANSFER",
            "PP_SELECT",
            "START",
            "STOP"});
            this.cbCmd.Location = new System.Drawing.Point(90, 97);
            this.cbCmd.Name = "cbCmd";
            this.cbCmd.Size = new System.Drawing.Size(128, 20);
            this.cbCmd.TabIndex = 0;
            this.cbCmd.SelectedIndexChanged += new System.EventHandler(this.cbCmd_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 101);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(67, 24);
            this.label1.TabIndex = 1;
            this.label1.Text = "Remote \r\n   Command\r\n";
            // 
            // btnCmdSet
            // 
            this.btnCmdSet.Location = new System.Drawing.Point(234, 100);
            this.btnCmdSet.Name = "btnCmdSet";
            this.btnCmdSet.Size = new System.Drawing.Size(74, 19);
            this.btnCmdSet.TabIndex = 2;
            this.btnCmdSet.Text = "ｺﾏﾝﾄﾞ確定";
            this.btnCmdSet.UseVisualStyleBackColor = true;
            this.btnCmdSet.Click += new System.EventHandler(this.btnCmdSet_Click);
            // 
            // cbCpName
            // 
            this.cbCpName.FormattingEnabled = true;
            this.cbCpName.Items.AddRange(new object[] {
            "ABORT",
            "CANCEL",
            "INFOUPDATE",
            "PAUSE",
            "RESUME",
            "STAGE",
            "STAGEDELETE",
            "TRANSFER"});
            this.cbCpName.Location = new System.Drawing.Point(90, 161);
            this.cbCpName.Name = "cbCpName";
            this.cbCpName.Size = new System.Drawing.Size(128, 20);
            this.cbCpName.TabIndex = 3;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(5, 169);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 12);
            this.label2.TabIndex = 4;
            this.label2.Text = "CpName";
            // 
            // btnCpName
            // 
            this.btnCpName.Location = new System.Drawing.Point(234, 162);
            this.btnCpName.Name = "btnCpName";
            this.btnCpName.Size = new System.Drawing.Size(85, 19);
            this.btnCpName.TabIndex = 7;
            this.btnCpName.Text = "ﾊﾟﾗﾒｰﾀ追加";
            this.btnCpName.UseVisualStyleBackColor = true;
            this.btnCpName.Click += new System.EventHandler(this.btnCpName_Click);
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(103, 132);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(29, 19);
            this.txtCount.TabIndex = 8;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(42, 135);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(55, 12);
            this.label3.TabIndex = 9;
            this.label3.Text = "ﾊﾟﾗﾒｰﾀ数";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(8, 38);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(47, 12);
            this.label4.TabIndex = 16;
            this.label4.Text = "ObjSpec";
            // 
            // txtObjSpec
            // 
            this.txtObjSpec.Location = new System.Drawing.Point(90, 37);
            this.txtObjSpec.Name = "txtObjSpec";
            this.txtObjSpec.Size = new System.Drawing.Size(163, 19);
            this.txtObjSpec.TabIndex = 17;
            // 
            // cbCarid
            // 
            this.cbCarid.FormattingEnabled = true;
            this.cbCarid.Items.AddRange(new object[] {
            "PP-Select",
            "PP-Start"});
            this.cbCarid.Location = new System.Drawing.Point(91, 7);
            this.cbCarid.Name = "cbCarid";
            this.cbCarid.Size = new System.Drawing.Size(162, 20);
            this.cbCarid.TabIndex = 18;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(7, 10);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(49, 12);
            this.label5.TabIndex = 19;
            this.label5.Text = "CarrierId";
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(247, 429);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(61, 21);
            this.btnQuit.TabIndex = 27;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSend
            // 
            this.btnSend.Location = new System.Drawing.Point(72, 429);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(78, 21);
            this.btnSend.TabIndex = 26;
            this.btnSend.Text = "S2F49送信";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.labV6);
            this.groupBox1.Controls.Add(this.txtCpVal6);
            this.groupBox1.Controls.Add(this.txtCpVal5);
            this.groupBox1.Controls.Add(this.labV5);
            this.groupBox1.Controls.Add(this.txtCpVal4);
            this.groupBox1.Controls.Add(this.labV4);
            this.groupBox1.Controls.Add(this.labV3);
            this.groupBox1.Controls.Add(this.txtCpVal3);
            this.groupBox1.Controls.Add(this.txtCpVal2);
            this.groupBox1.Controls.Add(this.labV2);
            this.groupBox1.Controls.Add(this.txtCpVal);
            this.groupBox1.Controls.Add(this.labV);
            this.groupBox1.Location = new System.Drawing.Point(14, 209);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(318, 214);
            this.groupBox1.TabIndex = 28;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "CpName CpVal";
            // 
            // labV6
            // 
            this.labV6.AutoSize = true;
            this.labV6.Location = new System.Drawing.Point(7, 176);
            this.labV6.Name = "labV6";
            this.labV6.Size = new System.Drawing.Size(39, 12);
            this.labV6.TabIndex = 37;
            this.labV6.Text = "CpVa6";
            // 
            // txtCpVal6
            // 
            this.txtCpVal6.Location = new System.Drawing.Point(99, 176);
            this.txtCpVal6.Name = "txtCpVal6";
            this.txtCpVal6.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal6.TabIndex = 36;
            // 
            // txtCpVal5
            // 
            this.txtCpVal5.Location = new System.Drawing.Point(99, 144);
            this.txtCpVal5.Name = "txtCpVal5";
            this.txtCpVal5.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal5.TabIndex = 35;
            // 
            // labV5
            // 
            this.labV5.AutoSize = true;
            this.labV5.Location = new System.Drawing.Point(7, 146);
            this.labV5.Name = "labV5";
            this.labV5.Size = new System.Drawing.Size(39, 12);
            this.labV5.TabIndex = 34;
            this.labV5.Text = "CpVa5";
            // 
            // txtCpVal4
            // 
            this.txtCpVal4.Location = new System.Drawing.Point(99, 112);
            this.txtCpVal4.Name = "txtCpVal4";
            this.txtCpVal4.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal4.TabIndex = 33;
            // 
            // labV4
            // 
            this.labV4.AutoSize = true;
            this.labV4.Location = new System.Drawing.Point(7, 115);
            this.labV4.Name = "labV4";
            this.labV4.Size = new System.Drawing.Size(42, 12);
            this.labV4.TabIndex = 32;
            this.labV4.Text = "CpVal4";
            // 
            // labV3
            // 
            this.labV3.AutoSize = true;
            this.labV3.Location = new System.Drawing.Point(7, 82);
            this.labV3.Name = "labV3";
            this.labV3.Size = new System.Drawing.Size(39, 12);
            this.labV3.TabIndex = 31;
            this.labV3.Text = "CpVa3";
            // 
            // txtCpVal3
            // 
            this.txtCpVal3.Location = new System.Drawing.Point(99, 80);
            this.txtCpVal3.Name = "txtCpVal3";
            this.txtCpVal3.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal3.TabIndex = 30;
            // 
            // txtCpVal2
            // 
            this.txtCpVal2.Location = new System.Drawing.Point(99, 49);
            this.txtCpVal2.Name = "txtCpVal2";
            this.txtCpVal2.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal2.TabIndex = 29;
            // 
            // labV2
            // 
            this.labV2.AutoSize = true;
            this.labV2.Location = new System.Drawing.Point(7, 51);
            this.labV2.Name = "labV2";
            this.labV2.Size = new System.Drawing.Size(42, 12);
            this.labV2.TabIndex = 28;
            this.labV2.Text = "CpVal2";
            // 
            // txtCpVal
            // 
            this.txtCpVal.Location = new System.Drawing.Point(99, 19);
            this.txtCpVal.Name = "txtCpVal";
            this.txtCpVal.Size = new System.Drawing.Size(198, 19);
            this.txtCpVal.TabIndex = 27;
            // 
            // labV
            // 
            this.labV.AutoSize = true;
            this.labV.Location = new System.Drawing.Point(7, 23);
            this.labV.Name = "labV";
            this.labV.Size = new System.Drawing.Size(36, 12);
            this.labV.TabIndex = 26;
            this.labV.Text = "CpVal";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(95, 184);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(109, 12);
            this.label6.TabIndex = 29;
            this.label6.Text = "（変えないでください。）";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(151, 138);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(102, 12);
            this.label7.TabIndex = 31;
            this.label7.Text = "設定済みﾊﾟﾗﾒｰﾀ数";
            // 
            // txtCountX
            // 
            this.txtCountX.Location = new System.Drawing.Point(259, 135);
            this.txtCountX.Name = "txtCountX";
            this.txtCountX.Size = new System.Drawing.Size(29, 19);
            this.txtCountX.TabIndex = 30;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(33, 73);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(299, 12);
            this.label8.TabIndex = 32;
            this.label8.Text = "Remote Commandを選択し、順にﾊﾟﾗﾒｰﾀを設定してください。\r\n";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(224, 184);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(104, 12);
            this.label9.TabIndex = 33;
            this.label9.Text = "（自動的に進みます）";
            // 
            // formS2F49
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(342, 455);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.txtCountX);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.cbCarid);
            this.Controls.Add(this.txtObjSpec);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txtCount);
            this.Controls.Add(this.btnCpName);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbCpName);
            this.Controls.Add(this.btnCmdSet);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cbCmd);
            this.Name = "formS2F49";
            this.Text = "formS2F49";
            this.Load += new System.EventHandler(this.formS2F49_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formS2F49_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
