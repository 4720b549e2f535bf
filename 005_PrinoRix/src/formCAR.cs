/*
 * Provides a test window for carrier records held by EngAPI.M_CAR: it lists carrier ids, allocates
 * and deletes them, reads a record and writes one built from the text boxes. On load the form
 * creates 25 slot-id text boxes and fills the id combo. Selecting an entry pulls that record
 * through refresh_val into the edit boxes. obj_info is the single working record every button
 * reads or edits. The per-field Set buttons change it only in memory, while btnSetInfo rebuilds it
 * from the boxes and sends it with M_CAR.set. Results and return codes go to DshLog through
 * OutLog.
 */
using CYVADOR;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PrinoRix
{
    public class formCAR : Form
    {
        private const int MAX_ID = 256;
        private const int MAX_SLOT = 25;
        public int eqid;
        private formMain fm;
        /// <summary>
        /// Receives the ids returned by get_id_list; the 256 passed with it is this array's length,
        /// and only the first id_count entries are meaningful.
        /// </summary>
        private string[] id_list = new string[256];
        private int id_count;
        private string[] name_list = new string[256];
        /// <summary>
        /// Working record shared by all handlers; replaced on load, on a successful get, and by
        /// btnSetInfo.
        /// </summary>
        private TCAR_INFO obj_info = new TCAR_INFO();
        /// <summary>
        /// Slot ids parsed from slot_text_blk by set_slot_id; they stay at their last parsed values
        /// until the next btnSetInfo.
        /// </summary>
        private int[] car_slot_id = new int[25];
        /// <summary>
        /// Built at run time by init_slot_text rather than in InitializeComponent, so it must run
        /// before setup_slotid or disp_info touch these boxes.
        /// </summary>
        private TextBox[] slot_text_blk = new TextBox[25];
        internal TextBox txtSlotPos;
        internal Label label12;
        internal Label label11;
        internal Button btnQuit;
        internal Button btnGetAccStatus;
        internal Button btnSetAccStatus;
        internal Button btnGetSlotMap;
        internal Button btnSetSlotMap;
        internal Button btnGetUsage;
        internal Button btnSetUsage;
        internal Button btnGetLocation;
        internal Button btnSetLocation;
        internal Button btnGetMapStatus;
        internal Button btnSetMapStatus;
        internal Button btnGetState;
        internal Button btnSetIdState;
        internal Button btnDelIno;
        internal Button btnGetInfo;
        internal Button btnSetInfo;
        internal Button btnAlloc;
        internal Button btnGetList;
        internal ComboBox cbId;
        internal Label label1;
        private GroupBox groupBox1;
        internal TextBox txtSubstid;
        internal TextBox txtMid;
        internal TextBox txtSlotCount;
        internal TextBox txtUsage;
        internal TextBox txtLocation;
        internal TextBox txtAccStatus;
        internal TextBox txtMapStatus;
        internal TextBox txtIdStatus;
        internal Label label8;
        internal Label label9;
        internal Label label10;
        internal Label label7;
        internal Label label6;
        internal Label label5;
        internal Label label4;
        internal Label label2;
        private IContainer components;

        public formCAR() => this.InitializeComponent();

        /// <summary>
        /// Order matters: the slot boxes must exist before setup_list selects index 0, because that
        /// selection raises cbId_SelectedIndexChanged and disp_info writes into them.
        /// </summary>
        private void formCAR_Load(object sender, EventArgs e)
        {
            this.fm = formMain.fm;
            this.Top = 0;
            // Docks the window to the right edge of the main form, at the top of the screen.
            this.Left = this.fm.Left + this.fm.Width;
            this.obj_info = new TCAR_INFO(" ");
            this.init_slot_text();
            this.setup_list();
            this.setup_slotid();
            this.refresh_val();
        }

        /// <summary>
        /// Releases the form's registration so the main form's car button can open a new instance.
        /// </summary>
        private void formCAR_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fCAR = null;
            this.fm.btnCar.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_CAR);
        }

        private void btnQuit_Click(object sender, EventArgs e) => this.Close();

        /// <summary>
        /// Rebuilds the combo from the engine. When ids exist, setting SelectedIndex to 0 fires
        /// refresh_val. When none exist, the combo shows "----" with nothing selected.
        /// </summary>
        private void setup_list()
        {
            this.id_count = EngAPI.M_CAR.get_id_list(this.id_list, 256);
            this.cbId.Items.Clear();
            this.cbId.Text = "----";
            if (this.id_count <= 0)
                return;
            for (int index = 0; index < this.id_count; ++index)
                this.cbId.Items.Add(this.id_list[index]);
            this.cbId.SelectedIndex = 0;
        }

        private void OutLog(string str) => DshLog.log(str + "\n");

        public void disp_obj_info()
        {
            disp_car_info.disp_TCAR_INFO(ref this.obj_info);
            this.OutLog("");
        }

        /// <summary>
        /// A nonzero dialog result is treated as cancel. After allocating, the list is reloaded and
        /// the new id selected if the engine now reports it, which also loads its record.
        /// </summary>
        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string repl = "";
            if (dlg_id.DlgBox("Allocate CARID ", "AllocateするCARIDを入力してください。", "CARID001", ref repl) != 0)
                return;
            int ei = EngAPI.M_CAR.allocate_id(repl);
            this.OutLog("  obj_info.alloc_id() ei = " + ei.ToString());
            this.setup_list();
            for (int index = 0; index < this.id_count; ++index)
            {
                if (this.id_list[index] == repl)
                {
                    this.cbId.SelectedIndex = index;
                    break;
                }
            }
        }

        /// <summary>
        /// Logs the freshly fetched ids, then setup_list fetches them again to refill the combo.
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e)
        {
            this.id_count = EngAPI.M_CAR.get_id_list(this.id_list, 256);
            this.OutLog("  GetList() id_count = " + this.id_count.ToString());
            for (int index = 0; index < this.id_count; ++index)
                this.OutLog("   " + index.ToString().PadLeft(3) + ". = " + this.id_list[index] + "\n");
            this.setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            // Starts from a fresh record keyed by the combo text, so edits made with the per-field
            // Set buttons are discarded here.
            this.obj_info = new TCAR_INFO(this.cbId.Text);
            // setup_car_info returns 0 on every path it has, so this return is never taken. A
            // non-numeric box makes it throw instead.
            if (this.setup_car_info() != 0)
                return;
            int ei = EngAPI.M_CAR.set(this.obj_info.carid, this.obj_info);
            this.OutLog("  obj_info.set()  ei=" + ei.ToString());
            this.disp_obj_info();
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            // A local receives the result so obj_info is replaced only when get returns 0.
            TCAR_INFO pout = new TCAR_INFO();
            if (this.cbId.SelectedIndex == -1)
            {
                this.OutLog("!!  no carrier available");
            }
            else
            {
                string carid = this.cbId.Text;
                int ei = EngAPI.M_CAR.get(carid, ref pout);
                this.OutLog("  get()  carid = " + this.cbId.Text + "  ei=" + ei.ToString());
                if (ei != 0)
                    return;
                this.obj_info = pout;
                this.disp_obj_info();
            }
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            if (this.cbId.SelectedIndex == -1)
            {
                this.OutLog("!!  no carrier available");
            }
            else
            {
                string carid = this.cbId.Text;
                // The delete result is not checked; the list reload shows whether the id is gone.
                EngAPI.M_CAR.delete(carid);
                this.OutLog("  " + carid + " deleted");
                this.setup_list();
            }
        }

        private void btnSetIdState_Click(object sender, EventArgs e)
        {
            // Changes only obj_info in memory; Convert.ToInt32 throws FormatException for
            // non-numeric text. The MapStatus and AccStatus setters below behave the same way.
            this.obj_info.id_status = Convert.ToInt32(this.txtIdStatus.Text);
            this.OutLog("  obj_info.id_status = " + this.obj_info.id_status.ToString());
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            this.OutLog("  obj_info.id_status");
            this.OutLog("    IdStatus = " + this.obj_info.id_status.ToString());
        }

        private void btnSetMapStatus_Click(object sender, EventArgs e)
        {
            this.obj_info.map_status = Convert.ToInt32(this.txtMapStatus.Text);
            this.OutLog("  obj_info.map_status = " + this.obj_info.map_status.ToString());
        }

        private void btnGetMapStatus_Click(object sender, EventArgs e)
        {
            this.OutLog("  obj_info.map_status");
            this.OutLog("    MapStatus = " + this.obj_info.map_status.ToString());
        }

        private void btnSetAccStatus_Click(object sender, EventArgs e)
        {
            this.obj_info.acc_status = Convert.ToInt32(this.txtAccStatus.Text);
            this.OutLog("  obj_acc_status = " + this.obj_info.acc_status.ToString());
        }

        private void btnGetAccStatus_Click(object sender, EventArgs e)
        {
            this.OutLog("  obj_info.acc_status");
            this.OutLog("    AccessStatus = " + this.obj_info.acc_status.ToString());
        }

        private void btnSetLocation_Click(object sender, EventArgs e)
        {
            this.obj_info.location = this.txtLocation.Text;
            this.OutLog("  obj_info.location = " + this.obj_info.location);
        }

        private void btnGetLocation_Click(object sender, EventArgs e)
        {
            this.OutLog("  obj_info.locatin");
            this.OutLog("    location = " + this.obj_info.location);
        }

        private void btnSetUsage_Click(object sender, EventArgs e)
        {
            this.obj_info.usage = this.txtUsage.Text;
            this.OutLog("  obj_info.usage = " + this.obj_info.usage);
        }

        private void btnGetUsage_Click(object sender, EventArgs e)
        {
            this.OutLog("  obj_info.usage");
            this.OutLog("    usage    = " + this.obj_info.usage);
        }

        private void btnSetSlotMap_Click(object sender, EventArgs e)
        {
            int slotId = this.get_slot_id();
            if (slotId == -1)
                return;
            // Copies the slot id last parsed by set_slot_id, not the current box text, into the
            // chosen slot, then shows that slot.
            this.obj_info.slot_list[slotId].slotid = this.car_slot_id[slotId];
            disp_car_info.disp_slot_info(slotId, ref this.obj_info.slot_list[slotId]);
        }

        private void btnGetSlotMap_Click(object sender, EventArgs e)
        {
            int slotId = this.get_slot_id();
            if (slotId == -1)
                return;
            this.OutLog("  obj_info.slot_list[" + slotId.ToString() + "]");
            disp_car_info.disp_slot_info(slotId, ref this.obj_info.slot_list[slotId]);
        }

        private void btnSetContent_Click(object sender, EventArgs e)
        {
        }

        private void btnGetContent_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Clamps the slot count to 1..25, for example 0 or 30 becomes 25 and the box is rewritten.
        /// It then always initialises the record with 25 as capacity and appends slot_count slots.
        /// Each slot shares the same SubstId, Mid and Location text.
        /// </summary>
        private int setup_car_info()
        {
            int slot_count = Convert.ToInt32(this.txtSlotCount.Text);
            if (slot_count <= 0 || slot_count > 25)
            {
                slot_count = 25;
                this.txtSlotCount.Text = slot_count.ToString();
            }
            this.set_slot_id();
            int max_slot = 25;
            string usage = this.txtUsage.Text;
            string location = this.txtLocation.Text;
            int map_status = Convert.ToInt32(this.txtMapStatus.Text);
            int id_status = Convert.ToInt32(this.txtIdStatus.Text);
            int acc_status = Convert.ToInt32(this.txtAccStatus.Text);
            this.obj_info.initial_set(this.cbId.Text, max_slot, usage, map_status, id_status, acc_status, location);
            for (int index = 0; index < slot_count; ++index)
            {
                TSLOT_INFO pin = new TSLOT_INFO(this.car_slot_id[index], this.txtSubstid.Text, this.txtMid.Text, this.txtLocation.Text);
                this.obj_info.add_slot(pin);
            }
            return 0;
        }

        private void setup_slotid()
        {
            for (int index = 0; index < 25; ++index)
                this.slot_text_blk[index].Text = (index + 1).ToString();
        }

        private void init_slot_text()
        {
            for (int index = 0; index < 25; ++index)
            {
                this.slot_text_blk[index] = new TextBox();
                Controls.Add(this.slot_text_blk[index]);
                this.slot_text_blk[index].Name = "txtSlot_" + (index + 1).ToString();
                this.slot_text_blk[index].Text = (index + 1).ToString();
                this.slot_text_blk[index].Width = 32;
                // Lays the boxes out in columns of ten: index/10 picks the column and index%10 the
                // row. For example, index 12 lands at x 277, y 238.
                this.slot_text_blk[index].Location = new Point(237 + index / 10 * 40, 190 + index % 10 * 24);
                this.slot_text_blk[index].TextAlign = HorizontalAlignment.Right;
            }
        }

        /// <summary>
        /// Reads all 25 boxes regardless of slot count; any non-numeric box makes Convert.ToInt32
        /// throw.
        /// </summary>
        private void set_slot_id()
        {
            for (int index = 0; index < 25; ++index)
                this.car_slot_id[index] = Convert.ToInt32(this.slot_text_blk[index].Text);
        }

        private void disp_slot_id()
        {
        }

        /// <summary>
        /// Returns a zero-based slot index that must be below obj_info.slot_count, or -1 after
        /// logging. With 10 slots, 0 to 9 are accepted and 10 is rejected.
        /// </summary>
        private int get_slot_id()
        {
            int slot_pos = Convert.ToInt32(this.txtSlotPos.Text, 10);
            if (slot_pos >= 0 && slot_pos < this.obj_info.slot_count)
                return slot_pos;
            this.OutLog(" !! slot pos error(0-24) \n");
            return -1;
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e) => this.refresh_val();

        /// <summary>
        /// Passes obj_info by ref, so the engine writes straight into the working record. The boxes
        /// are refreshed only when the result is not negative.
        /// </summary>
        private void refresh_val()
        {
            if (this.id_count == 0)
                return;
            string carid = this.cbId.Text;
            int ei = EngAPI.M_CAR.get(carid, ref this.obj_info);
            if (ei < 0)
                return;
            this.disp_info(this.obj_info);
        }

        /// <summary>
        /// Copies record fields into the edit boxes. Only the first slot_count slot boxes are
        /// overwritten, so the rest keep their earlier text.
        /// </summary>
        public void disp_info(TCAR_INFO info)
        {
            this.txtUsage.Text = info.usage;
            this.txtIdStatus.Text = info.id_status.ToString();
            this.txtAccStatus.Text = info.acc_status.ToString();
            this.txtMapStatus.Text = info.map_status.ToString();
            this.txtSlotCount.Text = info.slot_count.ToString();
            this.txtLocation.Text = info.location;
            if (info.slot_count <= 0)
                return;
            for (int index = 0; index < info.slot_count; ++index)
                this.slot_text_blk[index].Text = info.slot_list[index].slotid.ToString();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the fixed controls, positions them and wires every button, the combo and the
        /// form's Load and FormClosing events to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            this.txtSlotPos = new TextBox();
            this.label12 = new Label();
            this.label11 = new Label();
            this.btnQuit = new Button();
            this.btnGetAccStatus = new Button();
            this.btnSetAccStatus = new Button();
            this.btnGetSlotMap = new Button();
            this.btnSetSlotMap = new Button();
            this.btnGetUsage = new Button();
            this.btnSetUsage = new Button();
            this.btnGetLocation = new Button();
            this.btnSetLocation = new Button();
            this.btnGetMapStatus = new Button();
            this.btnSetMapStatus = new Button();
            this.btnGetState = new Button();
            this.btnSetIdState = new Button();
            this.btnDelIno = new Button();
            this.btnGetInfo = new Button();
            this.btnSetInfo = new Button();
            this.btnAlloc = new Button();
            this.btnGetList = new Button();
            this.cbId = new ComboBox();
            this.label1 = new Label();
            this.groupBox1 = new GroupBox();
            this.txtSubstid = new TextBox();
            this.txtMid = new TextBox();
            this.txtSlotCount = new TextBox();
            this.txtUsage = new TextBox();
            this.txtLocation = new TextBox();
            this.txtAccStatus = new TextBox();
            this.txtMapStatus = new TextBox();
            this.txtIdStatus = new TextBox();
            this.label8 = new Label();
            this.label9 = new Label();
            this.label10 = new Label();
            this.label7 = new Label();
            this.label6 = new Label();
            this.label5 = new Label();
            this.label4 = new Label();
            this.label2 = new Label();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            this.txtSlotPos.Location = new Point(112, 482);
            this.txtSlotPos.Name = "txtSlotPos";
            this.txtSlotPos.Size = new Size(32, 19);
            this.txtSlotPos.TabIndex = 387;
            this.txtSlotPos.Text = "0";
            this.txtSlotPos.TextAlign = HorizontalAlignment.Right;
            this.label12.Location = new Point(16, 482);
            this.label12.Name = "label12";
            this.label12.Size = new Size(96, 16);
            this.label12.TabIndex = 386;
            this.label12.Text = "slot pos(1,2...,25)";
            this.label11.Location = new Point(285, 174);
            this.label11.Name = "label11";
            this.label11.Size = new Size(40, 16);
            this.label11.TabIndex = 385;
            this.label11.Text = "slot id";
            this.btnQuit.Location = new Point(311, 482);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new Size(54, 24);
            this.btnQuit.TabIndex = 384;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new EventHandler(this.btnQuit_Click);
            this.btnGetAccStatus.Location = new Point(120, 398);
            this.btnGetAccStatus.Name = "btnGetAccStatus";
            this.btnGetAccStatus.Size = new Size(104, 23);
            this.btnGetAccStatus.TabIndex = 353;
            this.btnGetAccStatus.Text = "AccStatus取得";
            this.btnGetAccStatus.Click += new EventHandler(this.btnGetAccStatus_Click);
            this.btnSetAccStatus.Location = new Point(8, 398);
            this.btnSetAccStatus.Name = "btnSetAccStatus";
            this.btnSetAccStatus.Size = new Size(104, 23);
            this.btnSetAccStatus.TabIndex = 351;
            this.btnSetAccStatus.Text = "AccStatus設定";
            this.btnSetAccStatus.Click += new EventHandler(this.btnSetAccStatus_Click);
            this.btnGetSlotMap.Location = new Point(120, 438);
            this.btnGetSlotMap.Name = "btnGetSlotMap";
            this.btnGetSlotMap.Size = new Size(104, 23);
            this.btnGetSlotMap.TabIndex = 349;
            this.btnGetSlotMap.Text = "SlotMap取得";
            this.btnGetSlotMap.Click += new EventHandler(this.btnGetSlotMap_Click);
            this.btnSetSlotMap.Location = new Point(8, 438);
            this.btnSetSlotMap.Name = "btnSetSlotMap";
            this.btnSetSlotMap.Size = new Size(104, 23);
            this.btnSetSlotMap.TabIndex = 347;
            this.btnSetSlotMap.Text = "SlotMap設定";
            this.btnSetSlotMap.Click += new EventHandler(this.btnSetSlotMap_Click);
            this.btnGetUsage.Location = new Point(120, 365);
            this.btnGetUsage.Name = "btnGetUsage";
            this.btnGetUsage.Size = new Size(104, 23);
            this.btnGetUsage.TabIndex = 345;
            this.btnGetUsage.Text = "Usage取得";
            this.btnGetUsage.Click += new EventHandler(this.btnGetUsage_Click);
            this.btnSetUsage.Location = new Point(8, 365);
            this.btnSetUsage.Name = "btnSetUsage";
            this.btnSetUsage.Size = new Size(104, 23);
            this.btnSetUsage.TabIndex = 343;
            this.btnSetUsage.Text = "Usage設定";
            this.btnSetUsage.Click += new EventHandler(this.btnSetUsage_Click);
            this.btnGetLocation.Location = new Point(120, 334);
            this.btnGetLocation.Name = "btnGetLocation";
            this.btnGetLocation.Size = new Size(104, 23);
            this.btnGetLocation.TabIndex = 341;
            this.btnGetLocation.Text = "Location取得";
            this.btnGetLocation.Click += new EventHandler(this.btnGetLocation_Click);
            this.btnSetLocation.Location = new Point(8, 334);
            this.btnSetLocation.Name = "btnSetLocation";
            this.btnSetLocation.Size = new Size(104, 23);
            this.btnSetLocation.TabIndex = 339;
            this.btnSetLocation.Text = "Location設定";
            this.btnSetLocation.Click += new EventHandler(this.btnSetLocation_Click);
            this.btnGetMapStatus.Location = new Point(120, 302);
            this.btnGetMapStatus.Name = "btnGetMapStatus";
            this.btnGetMapStatus.Size = new Size(104, 23);
            this.btnGetMapStatus.TabIndex = 337;
            this.btnGetMapStatus.Text = "MapStatus取得";
            this.btnGetMapStatus.Click += new EventHandler(this.btnGetMapStatus_Click);
            this.btnSetMapStatus.Location = new Point(8, 302);
            this.btnSetMapStatus.Name = "btnSetMapStatus";
            this.btnSetMapStatus.Size = new Size(104, 23);
            this.btnSetMapStatus.TabIndex = 335;
            this.btnSetMapStatus.Text = "MapStatus設定";
            this.btnSetMapStatus.Click += new EventHandler(this.btnSetMapStatus_Click);
            this.btnGetState.Location = new Point(120, 270);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new Size(104, 23);
            this.btnGetState.TabIndex = 333;
            this.btnGetState.Text = "IdStatus取得";
            this.btnGetState.Click += new EventHandler(this.btnGetState_Click);
            this.btnSetIdState.Location = new Point(8, 270);
            this.btnSetIdState.Name = "btnSetIdState";
            this.btnSetIdState.Size = new Size(104, 23);
            this.btnSetIdState.TabIndex = 331;
            this.btnSetIdState.Text = "IdStatus設定";
            this.btnSetIdState.Click += new EventHandler(this.btnSetIdState_Click);
            this.btnDelIno.Location = new Point(8, 238);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new Size(104, 23);
            this.btnDelIno.TabIndex = 329;
            this.btnDelIno.Text = "ｷｬﾘｱID削除";
            this.btnDelIno.Click += new EventHandler(this.btnDelIno_Click);
            this.btnGetInfo.Location = new Point(120, 206);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new Size(104, 23);
            this.btnGetInfo.TabIndex = 327;
            this.btnGetInfo.Text = "ｷｬﾘｱ情報取得";
            this.btnGetInfo.Click += new EventHandler(this.btnGetInfo_Click);
            this.btnSetInfo.Location = new Point(8, 206);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new Size(104, 23);
            this.btnSetInfo.TabIndex = 325;
            this.btnSetInfo.Text = "ｷｬﾘｱ情報設定";
            this.btnSetInfo.Click += new EventHandler(this.btnSetInfo_Click);
            this.btnAlloc.Location = new Point(8, 174);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new Size(104, 24);
            this.btnAlloc.TabIndex = 324;
            this.btnAlloc.Text = "新規ID登録";
            this.btnAlloc.Click += new EventHandler(this.btnAlloc_Click);
            this.btnGetList.Location = new Point(120, 174);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new Size(104, 23);
            this.btnGetList.TabIndex = 323;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new EventHandler(this.btnGetList_Click);
            this.cbId.Location = new Point(64, 6);
            this.cbId.Name = "cbId";
            this.cbId.Size = new Size(152, 20);
            this.cbId.TabIndex = 304;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new EventHandler(this.cbId_SelectedIndexChanged);
            this.label1.Location = new Point(7, 6);
            this.label1.Name = "label1";
            this.label1.Size = new Size(64, 16);
            this.label1.TabIndex = 303;
            this.label1.Text = "CarID選択";
            this.groupBox1.Controls.Add(this.txtSubstid);
            this.groupBox1.Controls.Add(this.txtMid);
            this.groupBox1.Controls.Add(this.txtSlotCount);
            this.groupBox1.Controls.Add(this.txtUsage);
            this.groupBox1.Controls.Add(this.txtLocation);
            this.groupBox1.Controls.Add(this.txtAccStatus);
            this.groupBox1.Controls.Add(this.txtMapStatus);
            this.groupBox1.Controls.Add(this.txtIdStatus);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label10);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new Point(9, 29);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(347, 139);
            this.groupBox1.TabIndex = 388;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "設定情報";
            this.txtSubstid.Location = new Point(219, 89);
            this.txtSubstid.Name = "txtSubstid";
            this.txtSubstid.Size = new Size(80, 19);
            this.txtSubstid.TabIndex = 338;
            this.txtSubstid.Text = "K1234";
            this.txtMid.Location = new Point(67, 89);
            this.txtMid.Name = "txtMid";
            this.txtMid.Size = new Size(80, 19);
            this.txtMid.TabIndex = 336;
            this.txtMid.Text = "K1234";
            this.txtSlotCount.Location = new Point(67, 114);
            this.txtSlotCount.Name = "txtSlotCount";
            this.txtSlotCount.Size = new Size(80, 19);
            this.txtSlotCount.TabIndex = 334;
            this.txtSlotCount.Text = "0";
            this.txtSlotCount.TextAlign = HorizontalAlignment.Right;
            this.txtUsage.Location = new Point(67, 64);
            this.txtUsage.Name = "txtUsage";
            this.txtUsage.Size = new Size(80, 19);
            this.txtUsage.TabIndex = 332;
            this.txtUsage.Text = "PRODUCT";
            this.txtLocation.Location = new Point(219, 67);
            this.txtLocation.Name = "txtLocation";
            this.txtLocation.Size = new Size(80, 19);
            this.txtLocation.TabIndex = 330;
            this.txtLocation.Text = "SOURCE";
            this.txtAccStatus.Location = new Point(67, 39);
            this.txtAccStatus.Name = "txtAccStatus";
            this.txtAccStatus.Size = new Size(80, 19);
            this.txtAccStatus.TabIndex = 328;
            this.txtAccStatus.Text = "0";
            this.txtAccStatus.TextAlign = HorizontalAlignment.Right;
            this.txtMapStatus.Location = new Point(219, 14);
            this.txtMapStatus.Name = "txtMapStatus";
            this.txtMapStatus.Size = new Size(80, 19);
            this.txtMapStatus.TabIndex = 326;
            this.txtMapStatus.Text = "0";
            this.txtMapStatus.TextAlign = HorizontalAlignment.Right;
            this.txtIdStatus.Location = new Point(67, 14);
            this.txtIdStatus.Name = "txtIdStatus";
            this.txtIdStatus.Size = new Size(80, 19);
            this.txtIdStatus.TabIndex = 324;
            this.txtIdStatus.Text = "0";
            this.txtIdStatus.TextAlign = HorizontalAlignment.Right;
            this.label8.Location = new Point(163, 89);
            this.label8.Name = "label8";
            this.label8.Size = new Size(64, 16);
            this.label8.TabIndex = 337;
            this.label8.Text = "SubstId";
            this.label9.Location = new Point(11, 89);
            this.label9.Name = "label9";
            this.label9.Size = new Size(32, 16);
            this.label9.TabIndex = 335;
            this.label9.Text = "Mid";
            this.label10.Location = new Point(11, 114);
            this.label10.Name = "label10";
            this.label10.Size = new Size(56, 16);
            this.label10.TabIndex = 333;
            this.label10.Text = "SlotCount";
            this.label7.Location = new Point(13, 64);
            this.label7.Name = "label7";
            this.label7.Size = new Size(48, 16);
            this.label7.TabIndex = 331;
            this.label7.Text = "Usage";
            this.label6.Location = new Point(163, 67);
            this.label6.Name = "label6";
            this.label6.Size = new Size(56, 16);
            this.label6.TabIndex = 329;
            this.label6.Text = "Location";
            this.label5.Location = new Point(11, 39);
            this.label5.Name = "label5";
            this.label5.Size = new Size(64, 16);
            this.label5.TabIndex = 327;
            this.label5.Text = "AccStatus";
            this.label4.Location = new Point(163, 14);
            this.label4.Name = "label4";
            this.label4.Size = new Size(64, 16);
            this.label4.TabIndex = 325;
            this.label4.Text = "MapStatus";
            this.label2.Location = new Point(11, 14);
            this.label2.Name = "label2";
            this.label2.Size = new Size(48, 16);
            this.label2.TabIndex = 323;
            this.label2.Text = "IdStatus";
            this.AutoScaleDimensions = new SizeF(6f, 12f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(368, 509);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.txtSlotPos);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetAccStatus);
            this.Controls.Add(this.btnSetAccStatus);
            this.Controls.Add(this.btnGetSlotMap);
            this.Controls.Add(this.btnSetSlotMap);
            this.Controls.Add(this.btnGetUsage);
            this.Controls.Add(this.btnSetUsage);
            this.Controls.Add(this.btnGetLocation);
            this.Controls.Add(this.btnSetLocation);
            this.Controls.Add(this.btnGetMapStatus);
            this.Controls.Add(this.btnSetMapStatus);
            this.Controls.Add(this.btnGetState);
            this.Controls.Add(this.btnSetIdState);
            this.Controls.Add(this.btnDelIno);
            this.Controls.Add(this.btnGetInfo);
            this.Controls.Add(this.btnSetInfo);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = nameof(formCAR);
            this.Text = nameof(formCAR);
            this.Load += new EventHandler(this.formCAR_Load);
            this.FormClosing += new FormClosingEventHandler(this.formCAR_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
