/*
 * A Windows Forms panel for reading and writing substrate records held by EngAPI.M_SUBST. One
 * working record, obj_info, sits at the centre: the per-field Set buttons edit it and the Get
 * buttons log it, but neither touches the store. SetInfo rebuilds the record from the controls and
 * writes it to the store, and GetInfo reads it back. cbId lists the IDs fetched from the store,
 * and setup_list refreshes it after an allocate or delete. A separate pending location history,
 * h_list, is built from the Loc History group and only joins the record when SetInfo runs. Closing
 * the form clears its static registration and re-enables the main form's button.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
	public class formSUBST : System.Windows.Forms.Form
	{
		/// <summary>
		/// Main form, taken from formMain.fm on Load; used to place this window and to re-enable
		/// btnSubst on close.
		/// </summary>
		private formMain fm;
		/// <summary>
		/// Capacity of id_list, passed to get_id_list as the most IDs it may return.
		/// </summary>
		private const int MAX_ID = 256;
		/// <summary>
		/// Filled by get_id_list; only the first id_count entries are current, and later slots keep
		/// older values.
		/// </summary>
		private string[]	id_list	= new string[MAX_ID];
		private string[]	name_list = new string[MAX_ID];
		/// <summary>
		/// Zero makes get_id return "", which SetInfo and GetInfo treat as no ID available.
		/// </summary>
		private int			id_count;
		/// <summary>
		/// Working record that the field buttons edit and log. get_id, SetInfo and GetInfo replace
		/// or refill it.
		/// </summary>
		private TSUBST_INFO obj_info = new TSUBST_INFO();
		/// <summary>
		/// Always equals h_list.Length: Add grows the array by exactly one and Reset sets both back
		/// to zero.
		/// </summary>
		private int h_count = 0;
		private TSUBST_LOC_HIST[] h_list = new TSUBST_LOC_HIST[0];
		/// <summary>
		/// Static, so the LOCID numbering is shared by every instance and keeps counting when the
		/// form is reopened.
		/// </summary>
		private static int loc_no=0;

		internal System.Windows.Forms.Button btnSetUsage;
		internal System.Windows.Forms.Button btnGetType;
		internal System.Windows.Forms.Button btnSetType;
		internal System.Windows.Forms.Button btnSetLocStat;
		internal System.Windows.Forms.Button btnGetProcState;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Button btnSetProcState;
		internal System.Windows.Forms.Button btnSetLocId;
		internal System.Windows.Forms.Button btnGetAcqID;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Button btnGetLotId;
		internal System.Windows.Forms.Button btnGetLocId;
		internal System.Windows.Forms.Button btnSetLotId;
		internal System.Windows.Forms.Label label15;
		internal System.Windows.Forms.Label label14;
		internal System.Windows.Forms.Label label16;
		internal System.Windows.Forms.Button btnGetLocStat;
		internal System.Windows.Forms.Button btnGetMateStat;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.Button btnSetMateStat;
		internal System.Windows.Forms.Button btnSetAcqID;
		internal System.Windows.Forms.Button btnGetState;
		internal System.Windows.Forms.Button btnSetState;
		internal System.Windows.Forms.Button btnDelIno;
		internal System.Windows.Forms.Button btnGetInfo;
		internal System.Windows.Forms.Label label11;
		internal System.Windows.Forms.Button btnSetInfo;
		internal System.Windows.Forms.Label label9;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.TextBox txtAcqID;
		internal System.Windows.Forms.Button btnGetIdStatus;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.Button btnGetUsage;
		internal System.Windows.Forms.Button btnSetPosInBat;
		internal System.Windows.Forms.Button btnGetDest;
		internal System.Windows.Forms.TextBox txtLotId;
		internal System.Windows.Forms.Button btnGetBatchLoc;
		internal System.Windows.Forms.TextBox txtBatchLocID;
		internal System.Windows.Forms.Button btnSetIdStatus;
		internal System.Windows.Forms.Button btnGetPosInBat;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Button btnSetDest;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Button btnGetSource;
		internal System.Windows.Forms.TextBox txtPosInBatch;
		internal System.Windows.Forms.Button btnSetSource;
		internal System.Windows.Forms.Button btnSetBatchLoc;
		internal System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.ComboBox cbUsage;
		internal System.Windows.Forms.ComboBox cbType;
		internal System.Windows.Forms.ComboBox cbLocState;
		internal System.Windows.Forms.ComboBox cbProcState;
		internal System.Windows.Forms.ComboBox cbMaterialStatus;
		internal System.Windows.Forms.ComboBox cbIdStatus;
		internal System.Windows.Forms.ComboBox cbStatus;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.ComboBox cbSubstLoc;
		internal System.Windows.Forms.ComboBox cbDest;
		internal System.Windows.Forms.ComboBox cbSource;
		internal System.Windows.Forms.GroupBox groupBox3;
		internal System.Windows.Forms.ComboBox cbHLocId;
		internal System.Windows.Forms.TextBox txtTimeOut;
		internal System.Windows.Forms.Label label17;
		internal System.Windows.Forms.TextBox txtTimeIn;
		internal System.Windows.Forms.Label label18;
		internal System.Windows.Forms.Label label19;
		internal System.Windows.Forms.Button btnUpdateOut;
		internal System.Windows.Forms.Button btnUpdateIn;
		internal System.Windows.Forms.Button btnGetHistCount;
		internal System.Windows.Forms.Button btnGetLocHist;
		internal System.Windows.Forms.Button btnAddLocHist;
		internal System.Windows.Forms.Button btnResetLocHist;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public formSUBST()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		/// <summary>
		/// Docks the window at the top of the screen, just right of the main form; e.g. main Left
		/// 100 and Width 400 put this form at Left 500. setup_state_list must run before the
		/// double-click seeding, because the seeded LOCID text overwrites the LOC-2 it selects in
		/// cbHLocId.
		/// </summary>
		private void formSUBST_Load(object sender, System.EventArgs e)
		{
			fm = formMain.fm;
			this.Top  = 0;
			this.Left = fm.Left + fm.Width;

			obj_info = new TSUBST_INFO(" ");		// initialize
			setup_list();
			setup_state_list();
			// Calls the double-click handlers directly to seed the history fields. It uses the
			// unsuffixed handlers (the TimeIn/TimeOut boxes are wired to the _1 copies). The first LOCID is
			// therefore LOCID-1, because loc_no is incremented before it is used.
			txtHLocId_DoubleClick(sender,e);
			txtTimeIn_DoubleClick(sender,e);
			txtTimeOut_DoubleClick(sender,e);
		}

		/// <summary>
		/// Clearing class_formid.fSUBST and re-enabling btnSubst lets the main form open a new
		/// instance; the form-info slot for FX_SUBST is reset too.
		/// </summary>
		private void formSUBST_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			class_formid.fSUBST = null;
			fm.btnSubst.Enabled = true;

			class_form_info.reset_form_info(class_form_info.FX_SUBST);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		//-----------------------------------------------------------------
		// Subset of functions
		//-----------------------------------------------------------------
		private void setup_list()
		{
			// The returned count bounds every loop over id_list, so it is relied on to stay within
			// MAX_ID.
			id_count = EngAPI.M_SUBST.get_id_list(id_list, MAX_ID);

			cbId.Items.Clear();
			// Placeholder text when the store returns no IDs; get_id still returns "" in that case
			// because it checks id_count, not the text.
			cbId.Text = "----";
			if( id_count>0 ) {
				for(int i=0;i<id_count;i++){
					cbId.Items.Add(id_list[i]);
				}
				// Selecting index 0 sets cbId.Text to the first ID, which get_id and Delete read.
				cbId.SelectedIndex = 0;		// first ID selected
			}
		}

		/// <summary>
		/// Returns cbId.Text and, as a side effect, reloads obj_info from the store for that ID. It
		/// reads the text rather than SelectedIndex, so a typed ID is used as is. The result of get
		/// is ignored, and substid is stamped with the text even when the lookup finds nothing.
		/// </summary>
		private string get_id()
		{
			if( id_count==0 ) {
				obj_info = new TSUBST_INFO();	// reset !
				return "";
			}
			obj_info.clear();
			EngAPI.M_SUBST.get(cbId.Text, ref this.obj_info);
			obj_info.substid = cbId.Text;
			return cbId.Text;
		}

		private void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}
		//-------------------------------------------------------
		// Subset of function with dialog
		//-------------------------------------------------------
		private void disp_obj_info()
		{
			disp_substrate_info.disp_TSUBST_INFO(obj_info);
			OutLog("");
		}

		/// <summary>
		/// Asks for an ID and continues only when the dialog returns 0. After allocate_id it
		/// reloads the list and selects the new ID if the store now lists it. Otherwise obj_info is
		/// cleared and tagged with the requested ID, so field edits apply to it.
		/// </summary>
		private void btnAlloc_Click(object sender, System.EventArgs e)
		{
			string substid ="";
			int ei = dlg_id.DlgBox("Allocate SUBSTID " , "AllocateするSUBSTIDを入力してください。", "SUBSTID001", ref substid );
			if( ei==0 ){
				ei = EngAPI.M_SUBST.allocate_id(substid);
				OutLog("  obj_info.alloc_id() ei = " + ei.ToString());
				setup_list();
				for(int i=0;i<id_count;i++){
					if( id_list[i]==substid ) {
						cbId.SelectedIndex = i; 
						return;
					}
				}
				// new ID ?
				obj_info.clear();
				obj_info.substid = substid;
			}
		}

		/// <summary>
		/// Logs each ID with its index padded to three characters, e.g. index 7 prints "  7. = "
		/// and the ID. It then calls setup_list, which fetches the list again.
		/// </summary>
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			id_count = EngAPI.M_SUBST.get_id_list(id_list, MAX_ID);
			OutLog("  GetList() id_count = " + id_count.ToString());
			for(int i=0;i<id_count;i++){
				OutLog("   " + i.ToString().PadLeft(3)
					+ ". = "  + id_list[i] + "\n");
			}
			setup_list();
		}

		private void btnSetInfo_Click(object sender, System.EventArgs e)
		{
			// Besides fetching the ID, this refills obj_info, but the next step discards that.
			string id = get_id();
			if( id=="" ){
				OutLog(" !! no ID available");
				return;
			}
			// A fresh record means values set earlier with the single-field buttons do not carry
			// over. Every field comes from the current controls in setup_subst_info.
			obj_info =  new TSUBST_INFO(id);
			setup_subst_info();
			int ei = EngAPI.M_SUBST.set(id, obj_info);
			OutLog("  set()  ei=" + ei.ToString());
			disp_obj_info();
		}

		private void btnGetInfo_Click(object sender, System.EventArgs e)
		{	// get  id/lot_id/pinno/source/destination/state/mstate/pstate
			string id = get_id();
			if( id=="" ){
				OutLog(" !! no ID available");
				return;
			}
			// Reads into a local so obj_info is left as get_id set it when the lookup fails.
			TSUBST_INFO info = new TSUBST_INFO();
			int ei = EngAPI.M_SUBST.get(id, ref info);
			// Negative means not found, and obj_info holds only the ID that get_id set. A positive
			// code still copies the data but skips the display.
			if( ei<0 ){
				OutLog(" !! " + id + " not found");
				return;
			}
			obj_info.clear();
            TSUBST_INFO.copy(ref obj_info, info);
			if( ei==0 ){
				disp_obj_info();
			}
		}

//-------------------------------------------------------
// Subset of functions(ok)
//-------------------------------------------------------
		private void btnDelIno_Click(object sender, System.EventArgs e)
		{	// delete_id
			// Uses cbId.Text without checking id_count, so with an empty list the placeholder text
			// is what gets passed to delete.
			EngAPI.M_SUBST.delete(cbId.Text);
			OutLog("  " + cbId.Text+ "  obj_info.delete()  ");
			setup_list();
		}

		private void btnSetAcqID_Click(object sender, System.EventArgs e)
		{
			// This and the other single-field Set handlers change only the in-memory obj_info; the
			// store sees them only if a later path sends obj_info, and SetInfo builds a new record
			// instead.
			obj_info.acquired_id = txtAcqID.Text;
			OutLog("  obj_info.acquired_id(set) = " + obj_info.acquired_id);
		}

		private void btnGetAcqID_Click(object sender, System.EventArgs e)
		{
			// Get handlers log obj_info as left by the last get_id, GetInfo, SetInfo, Allocate or
			// field Set.
			OutLog("  obj_info.acquired_id(get) = " + obj_info.acquired_id);
		}

		private void btnSetLotId_Click(object sender, System.EventArgs e)
		{
			obj_info.lotid = txtLotId.Text;
			OutLog("  obj_info.lot_id(set) = " + obj_info.lotid);
		}

		private void btnGetLotId_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.lot_id(get) = " + obj_info.lotid);
		}

		private void btnSetLocId_Click(object sender, System.EventArgs e)
		{
			obj_info.location = cbSubstLoc.Text;
			OutLog("  obj_info.location(set) = " + obj_info.location);
		}

		private void btnGetLocId_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.location(get) = " + obj_info.location);
		}

		private void btnSetSource_Click(object sender, System.EventArgs e)
		{
			obj_info.source = cbSource.Text;
			OutLog("  obj_info.source(set) = " + obj_info.source);
		}

		private void btnGetSource_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.source(get) = " + obj_info.source);
		}

		private void btnSetDest_Click(object sender, System.EventArgs e)
		{
			obj_info.destination = cbDest.Text;
			OutLog("  obj_info.destination(set) = " + obj_info.destination);
		}

		private void btnGetDest_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.destination(get) = " + obj_info.destination);
		}

		private void btnSetBatchLoc_Click(object sender, System.EventArgs e)
		{
			obj_info.batch_location = txtBatchLocID.Text;
			OutLog("  obj_info.batch_location(set) = " + obj_info.batch_location);
		}

		private void btnGetBatchLoc_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.batch_location(set) = " + obj_info.batch_location);
		}

		private void btnSetPosInBat_Click(object sender, System.EventArgs e)
		{
			obj_info.pos_in_batch = txtPosInBatch.Text;
			OutLog("  obj_info.pos_in_batch(set) = " + obj_info.pos_in_batch);
		}

		private void btnGetPosInBat_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.pos_in_batch(get) = " + obj_info.pos_in_batch);
		}

		private void btnSetState_Click(object sender, System.EventArgs e)
		{
			// Stores the position in the list built by setup_state_list, so the Items.Add order
			// defines the number, e.g. AtWork gives 1. SelectedIndex is -1 when no item is
			// selected.
			obj_info.state = cbStatus.SelectedIndex;
			OutLog("  obj_info.state(set) = " + obj_info.state.ToString());
		}

		private void btnGetState_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.state(get) = " + obj_info.state.ToString());
		}

		private void btnSetIdStatus_Click(object sender, System.EventArgs e)
		{
			obj_info.id_status = cbIdStatus.SelectedIndex;
			OutLog("  obj_info.id_status(set) = " + obj_info.id_status.ToString());
		}

		private void btnGetIdStatus_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.id_status(get) = " + obj_info.id_status.ToString());
		}

		private void btnSetMateStat_Click(object sender, System.EventArgs e)
		{
			obj_info.material_status = cbMaterialStatus.SelectedIndex;
			OutLog("  obj_info.material_status(set) = " + obj_info.material_status.ToString());
		}

		private void btnGetMateStat_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.material_status(get) = " + obj_info.material_status.ToString());
		}

		private void btnSetProcState_Click(object sender, System.EventArgs e)
		{
			obj_info.proc_state = cbProcState.SelectedIndex;
			OutLog("  obj_info.proc_state(set) = " + obj_info.proc_state.ToString());
		}

		private void btnGetProcState_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.proc_state(get) = " + obj_info.proc_state.ToString());
		}

		private void btnSetLocStat_Click(object sender, System.EventArgs e)
		{
			obj_info.loc_state = cbLocState.SelectedIndex;
			OutLog("  obj_info.loc_state(set) = " + obj_info.loc_state.ToString());
		}

		private void btnGetLocStat_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.loc_state(get) = " + obj_info.loc_state.ToString());
		}

		private void btnSetType_Click(object sender, System.EventArgs e)
		{
			// As with the other combo-backed fields, the value is an index, e.g. Mask gives 3.
			obj_info.type = cbType.SelectedIndex;
			OutLog("  obj_info.type(set) = " + obj_info.type.ToString());
		}

		private void btnGetType_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.type(get) = " + obj_info.type.ToString());
		}

		private void btnSetUsage_Click(object sender, System.EventArgs e)
		{
			obj_info.usage = cbUsage.SelectedIndex;
			OutLog("  obj_info.usage(set) = " + obj_info.usage.ToString());
		}

		private void btnGetUsage_Click(object sender, System.EventArgs e)
		{
			OutLog("  obj_info.usage(get) = " + obj_info.usage.ToString());
		}
		private void btnResetLocHist_Click(object sender, System.EventArgs e)
		{
			// Clears only the pending list; history already copied into obj_info stays until the
			// record is rebuilt or reloaded.
			h_count = 0;
			h_list = new TSUBST_LOC_HIST[0];
		}

		private void btnAddLocHist_Click(object sender, System.EventArgs e)
		{
			string loc    = cbHLocId.Text;
			string intime = txtTimeIn.Text;
			string outtime= txtTimeOut.Text;
			// Grows the array by one and fills the new last slot, e.g. h_count 2 resizes to 3,
			// writes index 2, then h_count becomes 3. The texts are taken as typed, without
			// checking.
			Array.Resize(ref this.h_list, this.h_count+1);
			this.h_list[this.h_count] = new  TSUBST_LOC_HIST();
			this.h_list[h_count].location = loc;
			this.h_list[h_count].time_in  = intime;
			this.h_list[h_count].time_out = outtime;
			this.h_count ++;
		}

		private void btnGetLocHist_Click(object sender, System.EventArgs e)
		{
			// Shows obj_info's history, not h_list; pending entries appear here only after SetInfo
			// or a GetInfo that returns them.
			disp_substrate_info.disp_TSUBST_LOC_HIST(obj_info);
			OutLog("");
		}

		private void btnGetHistCount_Click(object sender, System.EventArgs e)
		{
			// Reports the record's count, which can differ from the pending h_count.
			OutLog("  obj_info.hist_count = " + obj_info.hist_count.ToString());
		}

		private void txtTimeIn_DoubleClick(object sender, System.EventArgs e)
		{
			TSUBST_LOC_HIST history = new TSUBST_LOC_HIST();
			txtTimeIn.Text = history.GetTime();
		}

		private void txtTimeOut_DoubleClick(object sender, System.EventArgs e)
		{
			TSUBST_LOC_HIST history = new TSUBST_LOC_HIST();
			txtTimeOut.Text = history.GetTime();
		}

		/// <summary>
		/// Wired to cbHLocId.DoubleClick; increments before formatting, e.g. the second call shows
		/// LOCID-2.
		/// </summary>
		private void txtHLocId_DoubleClick(object sender, System.EventArgs e)
		{
			loc_no++;
			cbHLocId.Text = "LOCID-" + loc_no.ToString();
		}

		/// <summary>
		/// Reads every control into locals first, then assigns them to obj_info. Combo-backed
		/// fields get SelectedIndex values, not text.
		/// </summary>
		private void setup_subst_info()
		{
			string acq_id		= txtAcqID.Text;
			string lot_id		= txtLotId.Text;
			string loc_id		= cbSubstLoc.Text;
			string source		= cbSource.Text;
			string destination	= cbDest.Text;
			string batloc		= txtBatchLocID.Text;
			string posinbatch	= txtPosInBatch.Text;
			int state			= cbStatus.SelectedIndex;
			int mate_stat		= cbMaterialStatus.SelectedIndex;
			int pro_state		= cbProcState.SelectedIndex;
			int loc_state		= cbLocState.SelectedIndex;
			int usage			= cbUsage.SelectedIndex;
			int type			= cbType.SelectedIndex;
			int idstatus			= cbIdStatus.SelectedIndex;
			//--------------------------------
			obj_info.acquired_id	= acq_id;
			obj_info.lotid			= lot_id;
			obj_info.location		= loc_id;
			obj_info.source			= source;
			obj_info.destination	= destination;
			obj_info.batch_location	= batloc;
			obj_info.pos_in_batch	= posinbatch;
			obj_info.state			= state;
			obj_info.material_status= mate_stat;
			obj_info.proc_state		= pro_state;
			obj_info.loc_state		= loc_state;
			obj_info.usage			= usage;
			obj_info.type			= type;
			obj_info.id_status		= idstatus;
			//-----------------------------------------
			if( h_count>0 ){
				obj_info.set_TSUBST_LOC_HIST_list(h_list, h_count);
			}
		}

		/// <summary>
		/// The order of each Items.Add is the numeric code saved by SetInfo and the Set buttons;
		/// inserting or reordering items changes the stored values.
		/// </summary>
		private void setup_state_list()
		{
			cbStatus.Items.Clear();
			cbStatus.Items.Add("AtSource");
			cbStatus.Items.Add("AtWork");
			cbStatus.Items.Add("AtDestination");
			cbStatus.SelectedIndex = 0;

			cbMaterialStatus.Items.Clear();
			cbMaterialStatus.Items.Add("State-0");
			cbMaterialStatus.Items.Add("State-1");
			cbMaterialStatus.Items.Add("State-2");
			cbMaterialStatus.SelectedIndex = 0;

			cbProcState.Items.Clear();
			cbProcState.Items.Add("NeedsProcessing");
			cbProcState.Items.Add("InProcess");
			cbProcState.Items.Add("Processed");
			cbProcState.Items.Add("Aborted");
			cbProcState.Items.Add("Stopped");
			cbProcState.Items.Add("Rejected");
			cbProcState.Items.Add("Lost");
			cbProcState.SelectedIndex = 0;

			cbLocState.Items.Clear();
			cbLocState.Items.Add("Unoccupied");
			cbLocState.Items.Add("Occupied");
			cbLocState.SelectedIndex = 0;

			cbUsage.Items.Clear();
			cbUsage.Items.Add("Product");
			cbUsage.Items.Add("Test");
			cbUsage.Items.Add("Filler");
			cbUsage.SelectedIndex = 0;

			cbType.Items.Clear();
			cbType.Items.Add("Wafer");
			cbType.Items.Add("FlatPanel");
			cbType.Items.Add("CD");
			cbType.Items.Add("Mask");
			cbType.SelectedIndex = 0;

			cbIdStatus.Items.Clear();
			cbIdStatus.Items.Add("NotConfirmed");
			cbIdStatus.Items.Add("WaitingForHost");
			cbIdStatus.Items.Add("Confirmed");
			cbIdStatus.Items.Add("ConfirmationFailed");
			cbIdStatus.SelectedIndex = 0;

			cbSubstLoc.Items.Clear();
			// LOC-0 to LOC-9 fill all four location combos. The defaults select LOC-2 for the
			// substrate and history location, LOC-0 for source and LOC-3 for destination.
			for( int i=0; i<10; i++ ){
				cbSubstLoc.Items.Add("LOC-" + i.ToString());
			}
			cbSubstLoc.SelectedIndex = 2;

			cbHLocId.Items.Clear();
			for( int i=0; i<10; i++ ){
				cbHLocId.Items.Add("LOC-" + i.ToString());
			}
			cbHLocId.SelectedIndex = 2;
			
			cbSource.Items.Clear();
			for( int i=0; i<10; i++ ){
				cbSource.Items.Add("LOC-" + i.ToString());
			}
			cbSource.SelectedIndex = 0;

			cbDest.Items.Clear();
			for( int i=0; i<10; i++ ){
				cbDest.Items.Add("LOC-" + i.ToString());
			}
			cbDest.SelectedIndex = 3;
		}

		/// <summary>
		/// Despite the name it sets nothing: it makes a throwaway history entry only to call
		/// GetTime and return that string.
		/// </summary>
		private string get_and_set_time()
		{
			TSUBST_LOC_HIST history = new TSUBST_LOC_HIST();
			return history.GetTime();
		}
		
		private void btnUpdateIn_Click(object sender, System.EventArgs e)
		{
			txtTimeIn.Text = get_and_set_time();
		}

		private void btnUpdateOut_Click(object sender, System.EventArgs e)
		{
			txtTimeOut.Text = get_and_set_time();
		}

		/// <summary>
		/// These _1 handlers are the ones the designer wires to the TimeIn and TimeOut boxes; they
		/// use get_and_set_time, as the Update buttons do.
		/// </summary>
		private void txtTimeIn_DoubleClick_1(object sender, System.EventArgs e)
		{
			txtTimeIn.Text = get_and_set_time();
		}

		private void txtTimeOut_DoubleClick_1(object sender, System.EventArgs e)
		{
			txtTimeOut.Text = get_and_set_time();
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Designer components are released only on an explicit Dispose, not from the finalizer
			// path.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.btnSetUsage = new System.Windows.Forms.Button();
			this.btnGetType = new System.Windows.Forms.Button();
			this.btnSetType = new System.Windows.Forms.Button();
			this.btnSetLocStat = new System.Windows.Forms.Button();
			this.btnGetProcState = new System.Windows.Forms.Button();
			this.label12 = new System.Windows.Forms.Label();
			this.btnSetProcState = new System.Windows.Forms.Button();
			this.btnSetLocId = new System.Windows.Forms.Button();
			this.btnGetAcqID = new System.Windows.Forms.Button();
			this.label13 = new System.Windows.Forms.Label();
			this.btnGetLotId = new System.Windows.Forms.Button();
			this.btnGetLocId = new System.Windows.Forms.Button();
			this.btnSetLotId = new System.Windows.Forms.Button();
			this.label15 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.label16 = new System.Windows.Forms.Label();
			this.btnGetLocStat = new System.Windows.Forms.Button();
			this.btnGetMateStat = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.btnSetMateStat = new System.Windows.Forms.Button();
			this.btnSetAcqID = new System.Windows.Forms.Button();
			this.btnGetState = new System.Windows.Forms.Button();
			this.btnSetState = new System.Windows.Forms.Button();
			this.btnDelIno = new System.Windows.Forms.Button();
			this.btnGetInfo = new System.Windows.Forms.Button();
			this.label11 = new System.Windows.Forms.Label();
			this.btnSetInfo = new System.Windows.Forms.Button();
			this.label9 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.txtAcqID = new System.Windows.Forms.TextBox();
			this.btnGetIdStatus = new System.Windows.Forms.Button();
			this.btnQuit = new System.Windows.Forms.Button();
			this.label5 = new System.Windows.Forms.Label();
			this.btnGetUsage = new System.Windows.Forms.Button();
			this.btnSetPosInBat = new System.Windows.Forms.Button();
			this.btnGetDest = new System.Windows.Forms.Button();
			this.txtLotId = new System.Windows.Forms.TextBox();
			this.btnGetBatchLoc = new System.Windows.Forms.Button();
			this.txtBatchLocID = new System.Windows.Forms.TextBox();
			this.btnSetIdStatus = new System.Windows.Forms.Button();
			this.btnGetPosInBat = new System.Windows.Forms.Button();
			this.label2 = new System.Windows.Forms.Label();
			this.btnSetDest = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.btnGetSource = new System.Windows.Forms.Button();
			this.txtPosInBatch = new System.Windows.Forms.TextBox();
			this.btnSetSource = new System.Windows.Forms.Button();
			this.btnSetBatchLoc = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cbDest = new System.Windows.Forms.ComboBox();
			this.cbSource = new System.Windows.Forms.ComboBox();
			this.cbSubstLoc = new System.Windows.Forms.ComboBox();
			this.cbUsage = new System.Windows.Forms.ComboBox();
			this.cbType = new System.Windows.Forms.ComboBox();
			this.cbLocState = new System.Windows.Forms.ComboBox();
			this.cbProcState = new System.Windows.Forms.ComboBox();
			this.cbMaterialStatus = new System.Windows.Forms.ComboBox();
			this.cbIdStatus = new System.Windows.Forms.ComboBox();
			this.cbStatus = new System.Windows.Forms.ComboBox();
			this.label10 = new System.Windows.Forms.Label();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.btnGetList = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.cbHLocId = new System.Windows.Forms.ComboBox();
			this.txtTimeOut = new System.Windows.Forms.TextBox();
			this.label17 = new System.Windows.Forms.Label();
			this.txtTimeIn = new System.Windows.Forms.TextBox();
			this.label18 = new System.Windows.Forms.Label();
			this.label19 = new System.Windows.Forms.Label();
			this.btnUpdateOut = new System.Windows.Forms.Button();
			this.btnUpdateIn = new System.Windows.Forms.Button();
			this.btnGetHistCount = new System.Windows.Forms.Button();
			this.btnGetLocHist = new System.Windows.Forms.Button();
			this.btnAddLocHist = new System.Windows.Forms.Button();
			this.btnResetLocHist = new System.Windows.Forms.Button();
			this.groupBox1.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnSetUsage
			// 
			this.btnSetUsage.Location = new System.Drawing.Point(134, 648);
			this.btnSetUsage.Name = "btnSetUsage";
			this.btnSetUsage.Size = new System.Drawing.Size(104, 23);
			this.btnSetUsage.TabIndex = 379;
			this.btnSetUsage.Text = "Usage設定";
			this.btnSetUsage.Click += new System.EventHandler(this.btnSetUsage_Click);
			// 
			// btnGetType
			// 
			this.btnGetType.Location = new System.Drawing.Point(134, 616);
			this.btnGetType.Name = "btnGetType";
			this.btnGetType.Size = new System.Drawing.Size(104, 23);
			this.btnGetType.TabIndex = 377;
			this.btnGetType.Text = "Type取得";
			this.btnGetType.Click += new System.EventHandler(this.btnGetType_Click);
			// 
			// btnSetType
			// 
			this.btnSetType.Location = new System.Drawing.Point(134, 592);
			this.btnSetType.Name = "btnSetType";
			this.btnSetType.Size = new System.Drawing.Size(104, 23);
			this.btnSetType.TabIndex = 375;
			this.btnSetType.Text = "Type設定";
			this.btnSetType.Click += new System.EventHandler(this.btnSetType_Click);
			// 
			// btnSetLocStat
			// 
			this.btnSetLocStat.Location = new System.Drawing.Point(134, 536);
			this.btnSetLocStat.Name = "btnSetLocStat";
			this.btnSetLocStat.Size = new System.Drawing.Size(104, 23);
			this.btnSetLocStat.TabIndex = 371;
			this.btnSetLocStat.Text = "LocStat設定";
			this.btnSetLocStat.Click += new System.EventHandler(this.btnSetLocStat_Click);
			// 
			// btnGetProcState
			// 
			this.btnGetProcState.Location = new System.Drawing.Point(134, 504);
			this.btnGetProcState.Name = "btnGetProcState";
			this.btnGetProcState.Size = new System.Drawing.Size(104, 23);
			this.btnGetProcState.TabIndex = 369;
			this.btnGetProcState.Text = "ProcStat取得";
			this.btnGetProcState.Click += new System.EventHandler(this.btnGetProcState_Click);
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(160, 112);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(64, 16);
			this.label12.TabIndex = 116;
			this.label12.Text = "LocState";
			// 
			// btnSetProcState
			// 
			this.btnSetProcState.Location = new System.Drawing.Point(134, 480);
			this.btnSetProcState.Name = "btnSetProcState";
			this.btnSetProcState.Size = new System.Drawing.Size(104, 23);
			this.btnSetProcState.TabIndex = 367;
			this.btnSetProcState.Text = "ProcStat設定";
			this.btnSetProcState.Click += new System.EventHandler(this.btnSetProcState_Click);
			// 
			// btnSetLocId
			// 
			this.btnSetLocId.Location = new System.Drawing.Point(13, 483);
			this.btnSetLocId.Name = "btnSetLocId";
			this.btnSetLocId.Size = new System.Drawing.Size(104, 23);
			this.btnSetLocId.TabIndex = 334;
			this.btnSetLocId.Text = "SubstLocId設定";
			this.btnSetLocId.Click += new System.EventHandler(this.btnSetLocId_Click);
			// 
			// btnGetAcqID
			// 
			this.btnGetAcqID.Location = new System.Drawing.Point(13, 395);
			this.btnGetAcqID.Name = "btnGetAcqID";
			this.btnGetAcqID.Size = new System.Drawing.Size(104, 23);
			this.btnGetAcqID.TabIndex = 332;
			this.btnGetAcqID.Text = "AcquiredId取得";
			this.btnGetAcqID.Click += new System.EventHandler(this.btnGetAcqID_Click);
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(160, 88);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(64, 16);
			this.label13.TabIndex = 111;
			this.label13.Text = "ProcState";
			// 
			// btnGetLotId
			// 
			this.btnGetLotId.Location = new System.Drawing.Point(13, 451);
			this.btnGetLotId.Name = "btnGetLotId";
			this.btnGetLotId.Size = new System.Drawing.Size(104, 23);
			this.btnGetLotId.TabIndex = 340;
			this.btnGetLotId.Text = "SubstLotId取得";
			this.btnGetLotId.Click += new System.EventHandler(this.btnGetLotId_Click);
			// 
			// btnGetLocId
			// 
			this.btnGetLocId.Location = new System.Drawing.Point(13, 507);
			this.btnGetLocId.Name = "btnGetLocId";
			this.btnGetLocId.Size = new System.Drawing.Size(104, 23);
			this.btnGetLocId.TabIndex = 336;
			this.btnGetLocId.Text = "SubstLocId取得";
			this.btnGetLocId.Click += new System.EventHandler(this.btnGetLocId_Click);
			// 
			// btnSetLotId
			// 
			this.btnSetLotId.Location = new System.Drawing.Point(13, 427);
			this.btnSetLotId.Name = "btnSetLotId";
			this.btnSetLotId.Size = new System.Drawing.Size(104, 23);
			this.btnSetLotId.TabIndex = 338;
			this.btnSetLotId.Text = "SubstLotId設定";
			this.btnSetLotId.Click += new System.EventHandler(this.btnSetLotId_Click);
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(160, 40);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(64, 16);
			this.label15.TabIndex = 107;
			this.label15.Text = "IDStatus";
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(160, 64);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(64, 16);
			this.label14.TabIndex = 109;
			this.label14.Text = "Material";
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(160, 16);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(64, 16);
			this.label16.TabIndex = 105;
			this.label16.Text = "State";
			// 
			// btnGetLocStat
			// 
			this.btnGetLocStat.Location = new System.Drawing.Point(134, 560);
			this.btnGetLocStat.Name = "btnGetLocStat";
			this.btnGetLocStat.Size = new System.Drawing.Size(104, 23);
			this.btnGetLocStat.TabIndex = 373;
			this.btnGetLocStat.Text = "LocStat取得";
			this.btnGetLocStat.Click += new System.EventHandler(this.btnGetLocStat_Click);
			// 
			// btnGetMateStat
			// 
			this.btnGetMateStat.Location = new System.Drawing.Point(134, 448);
			this.btnGetMateStat.Name = "btnGetMateStat";
			this.btnGetMateStat.Size = new System.Drawing.Size(104, 23);
			this.btnGetMateStat.TabIndex = 345;
			this.btnGetMateStat.Text = "MaterialStat取得";
			this.btnGetMateStat.Click += new System.EventHandler(this.btnGetMateStat_Click);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 160);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(64, 16);
			this.label7.TabIndex = 104;
			this.label7.Text = "PosInBatch";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(8, 136);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(64, 16);
			this.label8.TabIndex = 103;
			this.label8.Text = "BachLocID";
			// 
			// btnSetMateStat
			// 
			this.btnSetMateStat.Location = new System.Drawing.Point(134, 424);
			this.btnSetMateStat.Name = "btnSetMateStat";
			this.btnSetMateStat.Size = new System.Drawing.Size(104, 23);
			this.btnSetMateStat.TabIndex = 343;
			this.btnSetMateStat.Text = "MaterialStat設定";
			this.btnSetMateStat.Click += new System.EventHandler(this.btnSetMateStat_Click);
			// 
			// btnSetAcqID
			// 
			this.btnSetAcqID.Location = new System.Drawing.Point(13, 371);
			this.btnSetAcqID.Name = "btnSetAcqID";
			this.btnSetAcqID.Size = new System.Drawing.Size(104, 23);
			this.btnSetAcqID.TabIndex = 330;
			this.btnSetAcqID.Text = "AcquiredId設定";
			this.btnSetAcqID.Click += new System.EventHandler(this.btnSetAcqID_Click);
			// 
			// btnGetState
			// 
			this.btnGetState.Location = new System.Drawing.Point(134, 336);
			this.btnGetState.Name = "btnGetState";
			this.btnGetState.Size = new System.Drawing.Size(104, 23);
			this.btnGetState.TabIndex = 326;
			this.btnGetState.Text = "State取得";
			this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
			// 
			// btnSetState
			// 
			this.btnSetState.Location = new System.Drawing.Point(134, 312);
			this.btnSetState.Name = "btnSetState";
			this.btnSetState.Size = new System.Drawing.Size(104, 23);
			this.btnSetState.TabIndex = 324;
			this.btnSetState.Text = "State設定";
			this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
			// 
			// btnDelIno
			// 
			this.btnDelIno.Location = new System.Drawing.Point(14, 311);
			this.btnDelIno.Name = "btnDelIno";
			this.btnDelIno.Size = new System.Drawing.Size(104, 23);
			this.btnDelIno.TabIndex = 322;
			this.btnDelIno.Text = "SubstID削除";
			this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
			// 
			// btnGetInfo
			// 
			this.btnGetInfo.Location = new System.Drawing.Point(13, 282);
			this.btnGetInfo.Name = "btnGetInfo";
			this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnGetInfo.TabIndex = 320;
			this.btnGetInfo.Text = "Subst情報取得";
			this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(160, 136);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(64, 16);
			this.label11.TabIndex = 117;
			this.label11.Text = "Type";
			// 
			// btnSetInfo
			// 
			this.btnSetInfo.Location = new System.Drawing.Point(14, 256);
			this.btnSetInfo.Name = "btnSetInfo";
			this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnSetInfo.TabIndex = 318;
			this.btnSetInfo.Text = "Subst情報設定";
			this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(8, 112);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(64, 16);
			this.label9.TabIndex = 102;
			this.label9.Text = "Destination";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 40);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(64, 16);
			this.label6.TabIndex = 93;
			this.label6.Text = "LotID";
			// 
			// txtAcqID
			// 
			this.txtAcqID.Location = new System.Drawing.Point(72, 16);
			this.txtAcqID.Name = "txtAcqID";
			this.txtAcqID.Size = new System.Drawing.Size(80, 19);
			this.txtAcqID.TabIndex = 92;
			this.txtAcqID.Text = "SUBST100";
			// 
			// btnGetIdStatus
			// 
			this.btnGetIdStatus.Location = new System.Drawing.Point(134, 392);
			this.btnGetIdStatus.Name = "btnGetIdStatus";
			this.btnGetIdStatus.Size = new System.Drawing.Size(104, 23);
			this.btnGetIdStatus.TabIndex = 365;
			this.btnGetIdStatus.Text = "IdStatus取得";
			this.btnGetIdStatus.Click += new System.EventHandler(this.btnGetIdStatus_Click);
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(373, 661);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(54, 24);
			this.btnQuit.TabIndex = 383;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 16);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(64, 16);
			this.label5.TabIndex = 91;
			this.label5.Text = "AcquiredID";
			// 
			// btnGetUsage
			// 
			this.btnGetUsage.Location = new System.Drawing.Point(134, 672);
			this.btnGetUsage.Name = "btnGetUsage";
			this.btnGetUsage.Size = new System.Drawing.Size(104, 23);
			this.btnGetUsage.TabIndex = 381;
			this.btnGetUsage.Text = "Usage取得";
			this.btnGetUsage.Click += new System.EventHandler(this.btnGetUsage_Click);
			// 
			// btnSetPosInBat
			// 
			this.btnSetPosInBat.Location = new System.Drawing.Point(134, 256);
			this.btnSetPosInBat.Name = "btnSetPosInBat";
			this.btnSetPosInBat.Size = new System.Drawing.Size(104, 23);
			this.btnSetPosInBat.TabIndex = 359;
			this.btnSetPosInBat.Text = "PosInBat設定";
			this.btnSetPosInBat.Click += new System.EventHandler(this.btnSetPosInBat_Click);
			// 
			// btnGetDest
			// 
			this.btnGetDest.Location = new System.Drawing.Point(13, 617);
			this.btnGetDest.Name = "btnGetDest";
			this.btnGetDest.Size = new System.Drawing.Size(104, 23);
			this.btnGetDest.TabIndex = 357;
			this.btnGetDest.Text = "DestLoc取得";
			this.btnGetDest.Click += new System.EventHandler(this.btnGetDest_Click);
			// 
			// txtLotId
			// 
			this.txtLotId.Location = new System.Drawing.Point(72, 40);
			this.txtLotId.Name = "txtLotId";
			this.txtLotId.Size = new System.Drawing.Size(80, 19);
			this.txtLotId.TabIndex = 94;
			this.txtLotId.Text = "LOT-111";
			// 
			// btnGetBatchLoc
			// 
			this.btnGetBatchLoc.Location = new System.Drawing.Point(13, 673);
			this.btnGetBatchLoc.Name = "btnGetBatchLoc";
			this.btnGetBatchLoc.Size = new System.Drawing.Size(104, 23);
			this.btnGetBatchLoc.TabIndex = 349;
			this.btnGetBatchLoc.Text = "BatchLoc取得";
			this.btnGetBatchLoc.Click += new System.EventHandler(this.btnGetBatchLoc_Click);
			// 
			// txtBatchLocID
			// 
			this.txtBatchLocID.Location = new System.Drawing.Point(72, 136);
			this.txtBatchLocID.Name = "txtBatchLocID";
			this.txtBatchLocID.Size = new System.Drawing.Size(80, 19);
			this.txtBatchLocID.TabIndex = 100;
			this.txtBatchLocID.Text = "BLOC-01";
			// 
			// btnSetIdStatus
			// 
			this.btnSetIdStatus.Location = new System.Drawing.Point(134, 368);
			this.btnSetIdStatus.Name = "btnSetIdStatus";
			this.btnSetIdStatus.Size = new System.Drawing.Size(104, 23);
			this.btnSetIdStatus.TabIndex = 363;
			this.btnSetIdStatus.Text = "IdStatus設定";
			this.btnSetIdStatus.Click += new System.EventHandler(this.btnSetIdStatus_Click);
			// 
			// btnGetPosInBat
			// 
			this.btnGetPosInBat.Location = new System.Drawing.Point(134, 280);
			this.btnGetPosInBat.Name = "btnGetPosInBat";
			this.btnGetPosInBat.Size = new System.Drawing.Size(104, 23);
			this.btnGetPosInBat.TabIndex = 361;
			this.btnGetPosInBat.Text = "PosInBat取得";
			this.btnGetPosInBat.Click += new System.EventHandler(this.btnGetPosInBat_Click);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 88);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 97;
			this.label2.Text = "Source";
			// 
			// btnSetDest
			// 
			this.btnSetDest.Location = new System.Drawing.Point(13, 593);
			this.btnSetDest.Name = "btnSetDest";
			this.btnSetDest.Size = new System.Drawing.Size(104, 23);
			this.btnSetDest.TabIndex = 355;
			this.btnSetDest.Text = "DestLoc設定";
			this.btnSetDest.Click += new System.EventHandler(this.btnSetDest_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 64);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 95;
			this.label4.Text = "SubstLocID";
			// 
			// btnGetSource
			// 
			this.btnGetSource.Location = new System.Drawing.Point(13, 562);
			this.btnGetSource.Name = "btnGetSource";
			this.btnGetSource.Size = new System.Drawing.Size(104, 23);
			this.btnGetSource.TabIndex = 353;
			this.btnGetSource.Text = "SourceLoc取得";
			this.btnGetSource.Click += new System.EventHandler(this.btnGetSource_Click);
			// 
			// txtPosInBatch
			// 
			this.txtPosInBatch.Location = new System.Drawing.Point(72, 160);
			this.txtPosInBatch.Name = "txtPosInBatch";
			this.txtPosInBatch.Size = new System.Drawing.Size(80, 19);
			this.txtPosInBatch.TabIndex = 101;
			this.txtPosInBatch.Text = "POS-001";
			// 
			// btnSetSource
			// 
			this.btnSetSource.Location = new System.Drawing.Point(13, 538);
			this.btnSetSource.Name = "btnSetSource";
			this.btnSetSource.Size = new System.Drawing.Size(104, 23);
			this.btnSetSource.TabIndex = 351;
			this.btnSetSource.Text = "SourceLoc設定";
			this.btnSetSource.Click += new System.EventHandler(this.btnSetSource_Click);
			// 
			// btnSetBatchLoc
			// 
			this.btnSetBatchLoc.Location = new System.Drawing.Point(13, 649);
			this.btnSetBatchLoc.Name = "btnSetBatchLoc";
			this.btnSetBatchLoc.Size = new System.Drawing.Size(104, 23);
			this.btnSetBatchLoc.TabIndex = 347;
			this.btnSetBatchLoc.Text = "BatchLoc設定";
			this.btnSetBatchLoc.Click += new System.EventHandler(this.btnSetBatchLoc_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.cbDest);
			this.groupBox1.Controls.Add(this.cbSource);
			this.groupBox1.Controls.Add(this.cbSubstLoc);
			this.groupBox1.Controls.Add(this.cbUsage);
			this.groupBox1.Controls.Add(this.cbType);
			this.groupBox1.Controls.Add(this.cbLocState);
			this.groupBox1.Controls.Add(this.cbProcState);
			this.groupBox1.Controls.Add(this.cbMaterialStatus);
			this.groupBox1.Controls.Add(this.cbIdStatus);
			this.groupBox1.Controls.Add(this.cbStatus);
			this.groupBox1.Controls.Add(this.label10);
			this.groupBox1.Controls.Add(this.label11);
			this.groupBox1.Controls.Add(this.label12);
			this.groupBox1.Controls.Add(this.label13);
			this.groupBox1.Controls.Add(this.label14);
			this.groupBox1.Controls.Add(this.label15);
			this.groupBox1.Controls.Add(this.label16);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.txtPosInBatch);
			this.groupBox1.Controls.Add(this.txtBatchLocID);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.txtLotId);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.txtAcqID);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Location = new System.Drawing.Point(6, 34);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(312, 184);
			this.groupBox1.TabIndex = 317;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "設定情報";
			// 
			// cbDest
			// 
			this.cbDest.Location = new System.Drawing.Point(72, 112);
			this.cbDest.Name = "cbDest";
			this.cbDest.Size = new System.Drawing.Size(80, 20);
			this.cbDest.TabIndex = 128;
			this.cbDest.Text = "comboBox1";
			// 
			// cbSource
			// 
			this.cbSource.Location = new System.Drawing.Point(72, 87);
			this.cbSource.Name = "cbSource";
			this.cbSource.Size = new System.Drawing.Size(80, 20);
			this.cbSource.TabIndex = 127;
			this.cbSource.Text = "comboBox1";
			// 
			// cbSubstLoc
			// 
			this.cbSubstLoc.Location = new System.Drawing.Point(72, 62);
			this.cbSubstLoc.Name = "cbSubstLoc";
			this.cbSubstLoc.Size = new System.Drawing.Size(80, 20);
			this.cbSubstLoc.TabIndex = 126;
			this.cbSubstLoc.Text = "comboBox1";
			// 
			// cbUsage
			// 
			this.cbUsage.Location = new System.Drawing.Point(216, 160);
			this.cbUsage.Name = "cbUsage";
			this.cbUsage.Size = new System.Drawing.Size(88, 20);
			this.cbUsage.TabIndex = 125;
			this.cbUsage.Text = "comboBox7";
			// 
			// cbType
			// 
			this.cbType.Location = new System.Drawing.Point(216, 136);
			this.cbType.Name = "cbType";
			this.cbType.Size = new System.Drawing.Size(88, 20);
			this.cbType.TabIndex = 124;
			this.cbType.Text = "comboBox5";
			// 
			// cbLocState
			// 
			this.cbLocState.Location = new System.Drawing.Point(216, 112);
			this.cbLocState.Name = "cbLocState";
			this.cbLocState.Size = new System.Drawing.Size(88, 20);
			this.cbLocState.TabIndex = 123;
			this.cbLocState.Text = "comboBox6";
			// 
			// cbProcState
			// 
			this.cbProcState.Location = new System.Drawing.Point(216, 88);
			this.cbProcState.Name = "cbProcState";
			this.cbProcState.Size = new System.Drawing.Size(88, 20);
			this.cbProcState.TabIndex = 122;
			this.cbProcState.Text = "comboBox3";
			// 
			// cbMaterialStatus
			// 
			this.cbMaterialStatus.Location = new System.Drawing.Point(216, 64);
			this.cbMaterialStatus.Name = "cbMaterialStatus";
			this.cbMaterialStatus.Size = new System.Drawing.Size(88, 20);
			this.cbMaterialStatus.TabIndex = 121;
			this.cbMaterialStatus.Text = "comboBox4";
			// 
			// cbIdStatus
			// 
			this.cbIdStatus.Location = new System.Drawing.Point(216, 40);
			this.cbIdStatus.Name = "cbIdStatus";
			this.cbIdStatus.Size = new System.Drawing.Size(88, 20);
			this.cbIdStatus.TabIndex = 120;
			this.cbIdStatus.Text = "comboBox2";
			// 
			// cbStatus
			// 
			this.cbStatus.Location = new System.Drawing.Point(216, 16);
			this.cbStatus.Name = "cbStatus";
			this.cbStatus.Size = new System.Drawing.Size(88, 20);
			this.cbStatus.TabIndex = 119;
			this.cbStatus.Text = "comboBox1";
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(160, 160);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(64, 16);
			this.label10.TabIndex = 118;
			this.label10.Text = "Usage";
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(14, 225);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(104, 24);
			this.btnAlloc.TabIndex = 316;
			this.btnAlloc.Text = "新規ID登録";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(86, 10);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(152, 20);
			this.cbId.TabIndex = 312;
			this.cbId.Text = "comboBox1";
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(134, 227);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 315;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(14, 10);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(88, 16);
			this.label1.TabIndex = 311;
			this.label1.Text = "SubstID選択";
			// 
			// groupBox3
			// 
			this.groupBox3.BackColor = System.Drawing.SystemColors.Control;
			this.groupBox3.Controls.Add(this.cbHLocId);
			this.groupBox3.Controls.Add(this.txtTimeOut);
			this.groupBox3.Controls.Add(this.label17);
			this.groupBox3.Controls.Add(this.txtTimeIn);
			this.groupBox3.Controls.Add(this.label18);
			this.groupBox3.Controls.Add(this.label19);
			this.groupBox3.Location = new System.Drawing.Point(252, 256);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(180, 88);
			this.groupBox3.TabIndex = 384;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Loc History";
			// 
			// cbHLocId
			// 
			this.cbHLocId.Location = new System.Drawing.Point(56, 13);
			this.cbHLocId.Name = "cbHLocId";
			this.cbHLocId.Size = new System.Drawing.Size(120, 20);
			this.cbHLocId.TabIndex = 120;
			this.cbHLocId.Text = "comboBox1";
			this.cbHLocId.DoubleClick += new System.EventHandler(this.txtHLocId_DoubleClick);
			// 
			// txtTimeOut
			// 
			this.txtTimeOut.Location = new System.Drawing.Point(56, 64);
			this.txtTimeOut.Name = "txtTimeOut";
			this.txtTimeOut.Size = new System.Drawing.Size(120, 19);
			this.txtTimeOut.TabIndex = 102;
			this.txtTimeOut.Text = "TEXT2";
			this.txtTimeOut.DoubleClick += new System.EventHandler(this.txtTimeOut_DoubleClick_1);
			// 
			// label17
			// 
			this.label17.Location = new System.Drawing.Point(8, 64);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(64, 16);
			this.label17.TabIndex = 101;
			this.label17.Text = "TimeOut";
			// 
			// txtTimeIn
			// 
			this.txtTimeIn.Location = new System.Drawing.Point(56, 40);
			this.txtTimeIn.Name = "txtTimeIn";
			this.txtTimeIn.Size = new System.Drawing.Size(120, 19);
			this.txtTimeIn.TabIndex = 100;
			this.txtTimeIn.Text = "TEXT2";
			this.txtTimeIn.DoubleClick += new System.EventHandler(this.txtTimeIn_DoubleClick_1);
			// 
			// label18
			// 
			this.label18.Location = new System.Drawing.Point(8, 40);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(64, 16);
			this.label18.TabIndex = 99;
			this.label18.Text = "TimeIn";
			// 
			// label19
			// 
			this.label19.Location = new System.Drawing.Point(8, 16);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(64, 16);
			this.label19.TabIndex = 97;
			this.label19.Text = "locID";
			// 
			// btnUpdateOut
			// 
			this.btnUpdateOut.BackColor = System.Drawing.SystemColors.Control;
			this.btnUpdateOut.Location = new System.Drawing.Point(344, 350);
			this.btnUpdateOut.Name = "btnUpdateOut";
			this.btnUpdateOut.Size = new System.Drawing.Size(88, 23);
			this.btnUpdateOut.TabIndex = 390;
			this.btnUpdateOut.Text = "TimeOut更新";
			this.btnUpdateOut.UseVisualStyleBackColor = false;
			this.btnUpdateOut.Click += new System.EventHandler(this.btnUpdateOut_Click);
			// 
			// btnUpdateIn
			// 
			this.btnUpdateIn.BackColor = System.Drawing.SystemColors.Control;
			this.btnUpdateIn.Location = new System.Drawing.Point(253, 350);
			this.btnUpdateIn.Name = "btnUpdateIn";
			this.btnUpdateIn.Size = new System.Drawing.Size(88, 23);
			this.btnUpdateIn.TabIndex = 389;
			this.btnUpdateIn.Text = "TimeIn更新";
			this.btnUpdateIn.UseVisualStyleBackColor = false;
			this.btnUpdateIn.Click += new System.EventHandler(this.btnUpdateIn_Click);
			// 
			// btnGetHistCount
			// 
			this.btnGetHistCount.BackColor = System.Drawing.SystemColors.Control;
			this.btnGetHistCount.Location = new System.Drawing.Point(344, 438);
			this.btnGetHistCount.Name = "btnGetHistCount";
			this.btnGetHistCount.Size = new System.Drawing.Size(88, 23);
			this.btnGetHistCount.TabIndex = 388;
			this.btnGetHistCount.Text = "HistCount取得";
			this.btnGetHistCount.UseVisualStyleBackColor = false;
			this.btnGetHistCount.Click += new System.EventHandler(this.btnGetHistCount_Click);
			// 
			// btnGetLocHist
			// 
			this.btnGetLocHist.BackColor = System.Drawing.SystemColors.Control;
			this.btnGetLocHist.Location = new System.Drawing.Point(344, 409);
			this.btnGetLocHist.Name = "btnGetLocHist";
			this.btnGetLocHist.Size = new System.Drawing.Size(88, 23);
			this.btnGetLocHist.TabIndex = 387;
			this.btnGetLocHist.Text = "LocHist取得";
			this.btnGetLocHist.UseVisualStyleBackColor = false;
			this.btnGetLocHist.Click += new System.EventHandler(this.btnGetLocHist_Click);
			// 
			// btnAddLocHist
			// 
			this.btnAddLocHist.BackColor = System.Drawing.SystemColors.Control;
			this.btnAddLocHist.Location = new System.Drawing.Point(344, 379);
			this.btnAddLocHist.Name = "btnAddLocHist";
			this.btnAddLocHist.Size = new System.Drawing.Size(88, 23);
			this.btnAddLocHist.TabIndex = 386;
			this.btnAddLocHist.Text = "LocHist追加";
			this.btnAddLocHist.UseVisualStyleBackColor = false;
			this.btnAddLocHist.Click += new System.EventHandler(this.btnAddLocHist_Click);
			// 
			// btnResetLocHist
			// 
			this.btnResetLocHist.BackColor = System.Drawing.SystemColors.Control;
			this.btnResetLocHist.Location = new System.Drawing.Point(253, 379);
			this.btnResetLocHist.Name = "btnResetLocHist";
			this.btnResetLocHist.Size = new System.Drawing.Size(88, 23);
			this.btnResetLocHist.TabIndex = 385;
			this.btnResetLocHist.Text = "LocHistﾘｾｯﾄ";
			this.btnResetLocHist.UseVisualStyleBackColor = false;
			this.btnResetLocHist.Click += new System.EventHandler(this.btnResetLocHist_Click);
			// 
			// formSUBST
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(439, 697);
			this.Controls.Add(this.btnUpdateOut);
			this.Controls.Add(this.btnUpdateIn);
			this.Controls.Add(this.btnGetHistCount);
			this.Controls.Add(this.btnGetLocHist);
			this.Controls.Add(this.btnAddLocHist);
			this.Controls.Add(this.btnResetLocHist);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.btnSetUsage);
			this.Controls.Add(this.btnGetType);
			this.Controls.Add(this.btnSetType);
			this.Controls.Add(this.btnSetLocStat);
			this.Controls.Add(this.btnGetProcState);
			this.Controls.Add(this.btnSetProcState);
			this.Controls.Add(this.btnSetLocId);
			this.Controls.Add(this.btnGetAcqID);
			this.Controls.Add(this.btnGetLotId);
			this.Controls.Add(this.btnGetLocId);
			this.Controls.Add(this.btnSetLotId);
			this.Controls.Add(this.btnGetLocStat);
			this.Controls.Add(this.btnGetMateStat);
			this.Controls.Add(this.btnSetMateStat);
			this.Controls.Add(this.btnSetAcqID);
			this.Controls.Add(this.btnGetState);
			this.Controls.Add(this.btnSetState);
			this.Controls.Add(this.btnDelIno);
			this.Controls.Add(this.btnGetInfo);
			this.Controls.Add(this.btnSetInfo);
			this.Controls.Add(this.btnGetIdStatus);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetUsage);
			this.Controls.Add(this.btnSetPosInBat);
			this.Controls.Add(this.btnGetDest);
			this.Controls.Add(this.btnGetBatchLoc);
			this.Controls.Add(this.btnSetIdStatus);
			this.Controls.Add(this.btnGetPosInBat);
			this.Controls.Add(this.btnSetDest);
			this.Controls.Add(this.btnGetSource);
			this.Controls.Add(this.btnSetSource);
			this.Controls.Add(this.btnSetBatchLoc);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnAlloc);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.label1);
			this.Name = "formSUBST";
			this.Text = "formSUBST";
			this.Load += new System.EventHandler(this.formSUBST_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSUBST_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

	}
}
