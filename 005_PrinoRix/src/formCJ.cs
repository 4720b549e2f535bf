/*
 * A Windows Forms screen that creates, stores, reads and deletes CJ objects through
 * CYVADOR.EngAPI.M_CJ, and sends S14F9, S14F11 and S16F27 messages for the CJID chosen in cbId. On
 * load it fills its combo boxes from the engine's CJ, carrier, PRJ and CE ID lists. setup_cj_info
 * turns the form's fields into the TCJ_INFO attribute list that btnSetInfo_Click stores. Each send
 * either blocks or returns at once and finishes in a static callback, depending on
 * fm.get_send_mode(). Continuous S14F9 sending chains timer1, the send and window messages 3000
 * and 3001 sent to the static handle h_this. The static cont_flag, ready_flag and send_count are
 * shared between the form instance and the static callbacks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;

using CYVADOR;

namespace PrinoRix
{
	public class formCJ : System.Windows.Forms.Form
	{
		/// <summary>
		/// Size of every ID array below and the capacity passed to each engine list call, so one
		/// list holds at most 512 entries.
		/// </summary>
		private const int MAX_ID = 512;


		public int eqid;
		
		/// <summary>
		/// Filled by setup_list and btnGetList_Click. Entries 0 to id_count-1 line up one-to-one
		/// with cbId's items, which is why handlers index id_list with cbId.SelectedIndex.
		/// </summary>
		private string [] id_list = new string[MAX_ID];
		private string [] name_list = new string[MAX_ID];

		/// <summary>
		/// Shared source for the four carrier combo boxes; only the first carid_count entries are
		/// valid.
		/// </summary>
		private string [] carid_list = new string[MAX_ID];
		private string [] carname_list = new string[MAX_ID];

		/// <summary>
		/// Shared source for the three PRJ combo boxes; only the first prjid_count entries are
		/// valid.
		/// </summary>
		private string [] prjid_list = new string[MAX_ID];
		private string [] prjname_list = new string[MAX_ID];
	
		/// <summary>
		/// Parallel arrays: cbCeid shows cename_list[i], while setup_cj_info reads ceid_list at the
		/// same index, so both must keep the order returned by get_id_name_list.
		/// </summary>
		private uint [] ceid_list = new uint[MAX_ID];
		private string [] cename_list = new string[MAX_ID];

		/// <summary>
		/// Taken from formMain.fm in formCJ_Load; null before Load runs, so handlers that touch it
		/// depend on Load having happened.
		/// </summary>
		private formMain fm;
		
		/// <summary>
		/// Working object shared by the set, get, state and timer handlers. btnS14F9_Click and
		/// btnS14F11_Click declare a local of the same name and do not use this field.
		/// </summary>
		private CYVADOR.TCJ_INFO	obj_info = new TCJ_INFO();

		private int id_count;
		private int carid_count;
		private int prjid_count;
		private int ceid_count;
		
		internal System.Windows.Forms.Button btnGetInfo;
		internal System.Windows.Forms.Button btnSetInfo; 
		internal System.Windows.Forms.Button btnDelIno;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.Button btnSetState;
		internal System.Windows.Forms.Label label9;
		internal System.Windows.Forms.Button btnQuit;
		private System.ComponentModel.IContainer components = null;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.TextBox txtCollect;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.ComboBox cbState;
		internal System.Windows.Forms.Label label11;
		internal System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.TextBox txtObjtype;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.TextBox txtObjspec;
		internal System.Windows.Forms.Label label2;
		/// <summary>
		/// A new instance is created before each send. The blocking S14F9 and S14F11 paths fill
		/// these by ref, while the callback paths work on the errinfo argument they receive.
		/// </summary>
		private CYVADOR.TOBJ_S14_ERR_INFO	errinfo9;
		private CYVADOR.TOBJ_S14_ERR_INFO	errinfo11;
		private CYVADOR.TCJ_CMD_ERR_INFO	erinfo27;
		internal System.Windows.Forms.Button btnGetState;
		private System.Windows.Forms.ComboBox cbCaridInput;
		private System.Windows.Forms.ComboBox cbPrjidCurrent;
		private System.Windows.Forms.ComboBox cbCeid;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.ComboBox cbPrjidProc;
		internal System.Windows.Forms.Label label17;
		internal System.Windows.Forms.Label label19;
		internal System.Windows.Forms.TextBox txtControlName;
		internal System.Windows.Forms.Label label18;
		internal System.Windows.Forms.TextBox txtControlVal;
		internal System.Windows.Forms.TextBox txtOutputVal;
		internal System.Windows.Forms.Label label20;
		internal System.Windows.Forms.Label label21;
		private System.Windows.Forms.ComboBox cbOrderMgmt;
		private System.Windows.Forms.ComboBox cbJobStart;
		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.GroupBox groupBox3;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Label label16;
		private System.Windows.Forms.ComboBox cbMtrlStatus;
		private System.Windows.Forms.ComboBox cbCaridStatus;
		internal System.Windows.Forms.Label label15;
		private System.Windows.Forms.ComboBox cbCaridDst;
		internal System.Windows.Forms.Label label14;
		private System.Windows.Forms.ComboBox cbCaridSrc;
		private System.Windows.Forms.GroupBox groupBox5;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Label label22;
		private System.Windows.Forms.ComboBox cbPrjState;
		private System.Windows.Forms.ComboBox cbPrjidState;
		private System.Windows.Forms.ComboBox cbOutputStatus;
		internal System.Windows.Forms.Button btnS14F11;
		internal System.Windows.Forms.Button btnS14F9;
		private System.Windows.Forms.GroupBox gbS16F27;
		internal System.Windows.Forms.Button btnS16F27;
		private System.Windows.Forms.TextBox txtParaval;
		private System.Windows.Forms.TextBox txtParaname;
		private System.Windows.Forms.ComboBox cbCjCmd;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label25;
		private System.Windows.Forms.Label label27;
		private System.Windows.Forms.ComboBox cbCount;
		private System.Windows.Forms.Label label26;
		internal System.Windows.Forms.ComboBox cbInterval;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Button btnCont;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.Button btnClearCount;
		private System.Windows.Forms.Button btnGetCount;
		internal System.Windows.Forms.Button btnCheck;

		public formCJ()
		{
			InitializeComponent();
		}


		/// <summary>
		/// Places the form at the top of the screen just right of the main form. Saves the window
		/// handle for the static callbacks and fills every combo box before the user can press
		/// anything.
		/// </summary>
		private void formCJ_Load(object sender, System.EventArgs e)
		{
			fm = formMain.fm;
			
			this.Top = 0;
			this.Left = fm.Left + fm.Width;

			// Must be set before any send, because callback_S14F9 and the blocking S14F9 path send
			// window messages to this handle.
			h_this = this.Handle;
			
			// When fm.ck_equip() returns true, the S14F9, S14F11, S16F27 and continuous-send
			// controls are disabled.
			if ( fm.ck_equip() )
			{
				btnS14F9.Enabled = false;
				btnS14F11.Enabled = false;
				gbS16F27.Enabled = false;
				btnCont.Enabled = false;
			}

			obj_info = new CYVADOR.TCJ_INFO();
			

			setup_list();
			setup_state_list();
			setup_cj_cmd_list();

			// cbInterval's items are 10, 50, 100, 500, 1000 and so on, so index 4 selects 1000,
			// the default timer period in milliseconds used by btnCont_Click.
			cbInterval.SelectedIndex = 4;
			
		}

		/// <summary>
		/// Clears class_formid.fCJ, re-enables the main form's btnCj and resets the FX_CJ form info
		/// before the window goes away.
		/// </summary>
		private void formCJ_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			class_formid.fCJ = null;
			fm.btnCj.Enabled = true;
			
			class_form_info.reset_form_info(class_form_info.FX_CJ);
		}

		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		private void OutLog(string str)
		{
			DshLog.log((str + "\n"));
		}

		
		private void disp_obj_info()
		{
			disp_cj_info.disp_class_CJ( obj_info );
			OutLog("");
		}
		
		/// <summary>
		/// Returns cbId's text, or an empty string after logging when nothing is selected. Every
		/// caller treats the empty result as a reason to return early.
		/// </summary>
		private string get_id()
		{
			if ( cbId.SelectedIndex == -1 )
			{
				OutLog(" no cjid");
				return "";
			}
			return cbId.Text;
		}
		
		/// <summary>
		/// Queries the engine again for CJ, carrier, PRJ and CE IDs and rebuilds nine combo boxes.
		/// Each box except cbCeid first shows "----". A non-empty list then selects its first
		/// entry, so any earlier selection is lost on every refresh.
		/// </summary>
		private void setup_list()
		{
			// The return value is used as the count of valid entries. Zero leaves cbId empty with
			// SelectedIndex -1, and then get_id and the get and delete handlers do nothing.
			id_count = CYVADOR.EngAPI.M_CJ.get_id_list(id_list, MAX_ID);
			
			cbId.Items.Clear();
			cbId.Text = "----";
			if ( id_count > 0 )
			{
				for(int i=0 ; i<id_count ; i++ )
				{
					cbId.Items.Add(id_list[i]);
				}

				cbId.SelectedIndex = 0;
			}


			/// CARRID
			carid_count = CYVADOR.EngAPI.M_CAR.get_id_list( carid_list, MAX_ID );
			cbCaridInput.Items.Clear();
			cbCaridInput.Text = "----";
			if ( carid_count > 0 )
			{
				for(int i=0 ; i<carid_count ; i++ )
				{
					cbCaridInput.Items.Add(carid_list[i]);
				}

				cbCaridInput.SelectedIndex = 0;
			}
			
			cbCaridStatus.Items.Clear();
			cbCaridStatus.Text = "----";
			if ( carid_count > 0 )
			{
				for(int i=0 ; i<carid_count ; i++ )
				{
					cbCaridStatus.Items.Add(carid_list[i]);
				}

				cbCaridStatus.SelectedIndex = 0;
			}
			
			cbCaridSrc.Items.Clear();
			cbCaridSrc.Text = "----";
			if ( carid_count > 0 )
			{
				for(int i=0 ; i<carid_count ; i++ )
				{
					cbCaridSrc.Items.Add(carid_list[i]);
				}

				cbCaridSrc.SelectedIndex = 0;
			}
			
			cbCaridDst.Items.Clear();
			cbCaridDst.Text = "----";
			if ( carid_count > 0 )
			{
				for(int i=0 ; i<carid_count ; i++ )
				{
					cbCaridDst.Items.Add(carid_list[i]);
				}

				cbCaridDst.SelectedIndex = 0;
			}
			
			
			/// PRJOBID
			prjid_count = CYVADOR.EngAPI.M_PRJ.get_id_list(prjid_list, MAX_ID);
			
			cbPrjidCurrent.Items.Clear();
			cbPrjidCurrent.Text = "----";
			if ( prjid_count > 0 )
			{
				for(int i=0 ; i<prjid_count ; i++ )
				{
					cbPrjidCurrent.Items.Add(prjid_list[i]);
				}

				cbPrjidCurrent.SelectedIndex = 0;
			}
			
			cbPrjidProc.Items.Clear();
			cbPrjidProc.Text = "----";
			if ( prjid_count > 0 )
			{
				for(int i=0 ; i<prjid_count ; i++ )
				{
					cbPrjidProc.Items.Add(prjid_list[i]);
				}

				cbPrjidProc.SelectedIndex = 0;
			}
			
			cbPrjidState.Items.Clear();
			cbPrjidState.Text = "----";
			if ( prjid_count > 0 )
			{
				for(int i=0 ; i<prjid_count ; i++ )
				{
					cbPrjidState.Items.Add(prjid_list[i]);
				}

				cbPrjidState.SelectedIndex = 0;
			}
			
			
			/// CEID
			ceid_count = CYVADOR.EngAPI.M_CE.get_id_name_list(ceid_list, cename_list, MAX_ID);
			
			// cbCeid shows names, not numeric IDs; the item index is the only link back to
			// ceid_list.
			cbCeid.Items.Clear();
			if ( ceid_count > 0 )
			{
				for(int i=0 ; i<ceid_count ; i++ )
				{
					cbCeid.Items.Add(cename_list[i]);
				}
				cbCeid.SelectedIndex = 0;
			}

		}
		
		/// <summary>
		/// Asks for a new CJID, defaulting to CJID001. A dialog result of 0 allocates it, reloads
		/// all lists and searches id_list for the new ID so it becomes the selection. If the ID is
		/// not found, the first entry stays selected.
		/// </summary>
		private void btnAlloc_Click(object sender, System.EventArgs e)
		{
			int		ei;
			string	new_id = "";
			
			ei = dlg_id.DlgBox("Allocate CJID ",
							"AllocateするCJIDを入力してください。", "CJID001", ref new_id);
			if ( ei == 0 )
			{
				CYVADOR.EngAPI.M_CJ.allocate_id(new_id);
				
				OutLog("  obj_info.alloc_id() ei = " + ei.ToString() );
				
				setup_list();
				for ( int i=0 ; i < id_count ; i++ )
				{
					if ( id_list[i] == new_id )
					{
						cbId.SelectedIndex = i;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Logs each ID with its index right-aligned to three characters, so i=7 gives "  7. = "
		/// followed by the ID. It then rebuilds the combo boxes from a fresh query.
		/// </summary>
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			id_count = CYVADOR.EngAPI.M_CJ.get_id_list( id_list, MAX_ID );
			
			OutLog("  GetList() id_count = " + id_count.ToString() );
			
			for ( int i = 0; i < id_count; i++)
			{
				OutLog( "   " + i.ToString().PadLeft(3) + ". = " + id_list[i] + "\n");
			}

			setup_list();
		}

		/// <summary>
		/// setup_cj_info must return 0 first; it clears and refills obj_info. The object is then
		/// stored under its own cjid and displayed.
		/// </summary>
		private void btnSetInfo_Click(object sender, System.EventArgs e)
		{
			int ei;

			ei = setup_cj_info();
			if ( ei != 0 ) return;
			
			ei = CYVADOR.EngAPI.M_CJ.set( obj_info.cjid, obj_info );
			OutLog("  obj_info.set()  ei=" + ei.ToString() );

			disp_obj_info();
		}
		
		
		/// <summary>
		/// Reads the CJ selected in cbId into obj_info. A negative result is only logged, and
		/// nothing is displayed.
		/// </summary>
		private void btnGetInfo_Click(object sender, System.EventArgs e)
		{
			int ei;
			
			if ( cbId.SelectedIndex < 0 ) return;
			
			ei = CYVADOR.EngAPI.M_CJ.get( id_list[cbId.SelectedIndex], ref obj_info );
			OutLog("  obj_info.get() ei=" + ei.ToString() );
			
			if ( ei >= 0 )
			{
				disp_obj_info();
			}
		}

		/// <summary>
		/// Deletes the CJID selected in cbId, then rebuilds every list from the engine.
		/// </summary>
		private void btnDelIno_Click(object sender, System.EventArgs e)
		{
			if ( cbId.SelectedIndex < 0 ) return;
			
			CYVADOR.EngAPI.M_CJ.delete( id_list[cbId.SelectedIndex] );
			OutLog("  obj_info.delete() ");
			setup_list();
		}

		/// <summary>
		/// Writes only the in-memory obj_info; no engine call is made. The index follows
		/// setup_state_list's order, from Queued=0 to Completed=5.
		/// </summary>
		private void btnSetState_Click(object sender, System.EventArgs e)
		{
			obj_info.state = System.Convert.ToInt32(cbState.SelectedIndex);
		}
		

		/// <summary>
		/// Logs obj_info.state as it was last set by btnSetState_Click or read by btnGetInfo_Click.
		/// </summary>
		private void btnGetState_Click(object sender, System.EventArgs e)
		{
			int	state;
			
			state = obj_info.state;
			OutLog("    prjid = " + cbId.Text + "  state = " + state.ToString() );
			
		}
		/// <summary>
		/// Rebuilds obj_info from the form. It clears the object, sets cjid, objspec and objtype,
		/// then appends one attribute per block. Each block fills the same attr object, adds it and
		/// clears it. Blocks run in the order 0 to 8, then 10, then 9. Returns -1 without touching
		/// obj_info when no CJ IDs are loaded, otherwise 0.
		/// </summary>
		private int setup_cj_info()
		{
			/// cj_list入力
			if ( id_count == 0) return -1;
			// Takes the ID from id_list by index rather than from cbId.Text, so typed text in the
			// box is ignored.
			string kcjid = id_list[cbId.SelectedIndex];

			string kobjspec = txtObjspec.Text;		/// objspec
			string kobjtype = txtObjtype.Text;		/// objtype
			obj_info.clear();
			obj_info.init_set( kcjid, kobjspec, kobjtype );


			/// attr_index 0 : ObjID
			TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
			int	i;

			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_ID;
			// Each block sets attrid by looking up its attr_index through class_ObjTab, so only
			// attr_index is chosen per attribute.
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.cjid = kcjid;

			obj_info.add_attr(attr);			
			attr.clear();


			/// attr_index 1 : Carrier Input Spec
			string kcarid = cbCaridInput.Text;
			
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_INPUT_STREAM_SPEC;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.car_input_spec_list = new TOBJ_TEXT_INFO();

			attr.car_input_spec_list.text = attr.car_input_spec_list.text + kcarid;
			OutLog(" carid_input = " + kcarid + "  count=" + attr.car_input_spec_list.text_count.ToString() );
			
			obj_info.add_attr(attr);
			attr.clear();

			
			/// attr_index 2 : CurrentPrjobID
			string kprjid = cbPrjidCurrent.Text;
			
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_CURR_PROCESS_JOB_STREAM;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.curr_prjob_list = new TOBJ_TEXT_INFO();

			attr.curr_prjob_list.text = attr.curr_prjob_list.text + kprjid;

			obj_info.add_attr(attr);
			attr.clear();

			
			/// attr_index 3 : Set Data Collection Plan
			string	kdata_collect_plan;
			
			kdata_collect_plan = txtCollect.Text;
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_DATA_COLLECTION_PLAN;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.data_collect_plan = kdata_collect_plan;

			obj_info.add_attr(attr);
			attr.clear();
			
			/// attr_index 4 : Set MtrlOutByStatusReport
			{
				string kcarid_status = cbCaridStatus.Text;
				int kmtrl_status = cbMtrlStatus.SelectedIndex;
				
				attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_MTRL_OUT_LIST;
				attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
				
				attr.mtrl_out_state_list = new TMTRL_OUT_STAT_LIST();
				// The one-element array and count = 1 must agree, since the single entry is
				// written at index 0.
				attr.mtrl_out_state_list.mtr_list = new TMTRL_OUT_STAT[1];
				attr.mtrl_out_state_list.count = 1;

				attr.mtrl_out_state_list.mtr_list[0] = new TMTRL_OUT_STAT();
				attr.mtrl_out_state_list.mtr_list[0].initial_set( kmtrl_status, kcarid_status );

				attr.mtrl_out_state_list.mtr_list[0].slotid_list = new int[25];
				for ( i = 0; i < 25; i++ )
				{
					attr.mtrl_out_state_list.mtr_list[0].add_slotid_list(i + 1);
				}
			}
			
			obj_info.add_attr(attr);
			attr.clear();


			/// attr_index 5 : List Of MtrlOutSpec
			{				
				string src_carid = cbCaridSrc.Text;
			    string dst_carid = cbCaridDst.Text;
			    
				attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_MTRL_OUT_SPEC;
				attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
				
				attr.mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();
				attr.mtrl_out_spec_list.mtrs_list = new TMTRL_OUT_SPEC[0];
				
				TMTRL_OUT_SPEC	one_spec = new TMTRL_OUT_SPEC();
				
				one_spec.initial_set( src_carid, dst_carid );
				one_spec.src_slotid_list = new int[0];
				// Source slots are i+3, giving 3 to 27, and destination slots are i+5, giving 5 to
				// 29; each list gets 25 entries.
				for ( i = 0; i < 25; i++ )
				{
					one_spec.add_src_slotid_list(i + 3);
				}
				
				one_spec.dst_slotid_list = new int[0];
				for ( i = 0; i < 25; i++ )
				{
					one_spec.add_dst_slotid_list(i + 5);
				}

				attr.mtrl_out_spec_list.add(one_spec);
			}
			
			obj_info.add_attr(attr);
			attr.clear();


			/// attr_index 6 : PauseEvent
			uint kceid = ceid_list[cbCeid.SelectedIndex];
			
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_PAUSE_EVENT;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.pause_event_list = new TPAUSE_EVENT();

			attr.pause_event_list.ceid = attr.pause_event_list.ceid + kceid;

			obj_info.add_attr(attr);
			attr.clear();
			
			
			/// attr_index 7 : ProcessingCtrlSpec		///
			string	kprjid_pcs;
			string	kctrl_rule_name;
			string	kctrl_value;
			int		koutput_state;
			string	koutput_val;

			kprjid_pcs = cbPrjidProc.Text;
			kctrl_rule_name = txtControlName.Text;
			kctrl_value = txtControlVal.Text;
			koutput_state = cbOutputStatus.SelectedIndex;
			koutput_val = txtOutputVal.Text;

			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_PROCESSING_CONTROL_SPEC;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);			
			
		{
			TCTRL_SPEC	one_spec;

			one_spec = new TCTRL_SPEC();
			
			one_spec.prjid = kprjid_pcs;
			
			{
				TCTRL_RULE	one_rule;
				one_rule = new TCTRL_RULE();
				
				// The rule value and output value are each passed as a pointer to an ANSI copy in
				// CoTaskMem, together with the length that class_str.get_str_byte_length returns
				// for the same string.
				IntPtr ptr = Marshal.StringToCoTaskMemAnsi(kctrl_value);
				int ctrl_val_count = CYVADOR.class_str.get_str_byte_length( kctrl_value );
				
				one_rule.set( kctrl_rule_name, 16, ptr, ctrl_val_count );
				one_spec.add_ctrl_rule( one_rule );
				
				one_rule.clear();
			}
			
			{
				TOUT_RULE	one_outrule;
				one_outrule = new TOUT_RULE();
				
				IntPtr ptr = Marshal.StringToCoTaskMemAnsi(koutput_val);
				int otcount = CYVADOR.class_str.get_str_byte_length( koutput_val );
				
				one_outrule.set(koutput_state, 16, ptr, otcount );
				one_spec.add_out_rule( one_outrule );
				
				one_outrule.clear();
			}
			
			attr.ctrl_spec_list = new TCTRL_SPEC_LIST();
			attr.ctrl_spec_list.add(one_spec);

			one_spec.clear();
		}

			obj_info.add_attr(attr);
			attr.clear();

			
			
			
			
			/// attr_index 8 : Processing Order Mgmt		///
			int kpo_mgmt;
			
			// SelectedIndex is stored as-is: 0 for "---", 1 for ARRIVAL (the default), 2 for
			// OPTOIMIZE and 3 for LIST.
			kpo_mgmt = cbOrderMgmt.SelectedIndex;
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_PROCESSING_ORDER_MGMT;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.processing_order_mgmt = kpo_mgmt;

			obj_info.add_attr(attr);
			attr.clear();

			
			/// attr_index 10 : JobStartMethod		///
			int kjob_start;
			
			// Stored as the item index: 0 for FALSE, 1 for TRUE.
			kjob_start = cbJobStart.SelectedIndex;
			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_START_METHOD;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			attr.start_method = kjob_start;

			obj_info.add_attr(attr);
			attr.clear();
			
			
			/// attr_index 9 : Set PrJob 状態 lIST		
			string	kprjid_prj;
			int		kstate_prj;
			
			kprjid_prj = cbPrjidState.Text;
			// cbPrjState lists the digits 0 to 9 in order, so the stored index equals the number
			// shown.
			kstate_prj = cbPrjState.SelectedIndex;

			attr.attr_index = CYVADOR.OBJ_ATTR.CTRLJOB_PROCESS_START_STATE_LIST;
			attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index);
			
		{
			TPRJ_STATE	one_prj_state;

			one_prj_state = new TPRJ_STATE();
			
			one_prj_state.prjid = kprjid_prj;
			one_prj_state.state = kstate_prj;

			attr.prj_state_list = new TPRJ_STATE_LIST();
			attr.prj_state_list.add(one_prj_state);
		}

			obj_info.add_attr(attr);
			attr.clear();
			
			
			return 0;
		}

		/// <summary>
		/// Item order matters here: setup_cj_info and btnSetState_Click store SelectedIndex rather
		/// than text, so reordering items changes the values written.
		/// </summary>
		private void setup_state_list()
		{
			
			cbState.Items.Clear();
			cbState.Items.Add("Queued");
			cbState.Items.Add("Selected");
			cbState.Items.Add("WaitingForHost");
			cbState.Items.Add("Executing");
			cbState.Items.Add("Paused");
			cbState.Items.Add("Completed");

			cbState.SelectedIndex = 0;
			
			
			cbMtrlStatus.Items.Clear();
			
			for(int i=0 ; i<10 ; i++ )
			{
				cbMtrlStatus.Items.Add(i.ToString());
			}

			cbMtrlStatus.SelectedIndex = 0;
			
			
			cbOutputStatus.Items.Clear();

			for(int i=0 ; i<10 ; i++ )
			{
				cbOutputStatus.Items.Add(i.ToString());
			}

			cbOutputStatus.SelectedIndex = 0;
			
			
			cbPrjState.Items.Clear();
			
			for(int i=0 ; i<10 ; i++ )
			{
				cbPrjState.Items.Add(i.ToString());
			}

			cbPrjState.SelectedIndex = 0;
			

			cbOrderMgmt.Items.Clear();
			cbOrderMgmt.Items.Add("---");
			cbOrderMgmt.Items.Add("ARRIVAL");
			cbOrderMgmt.Items.Add("OPTOIMIZE");
			cbOrderMgmt.Items.Add("LIST");

			cbOrderMgmt.SelectedIndex = 1;
			
			cbJobStart.Items.Clear();
			cbJobStart.Items.Add("FALSE");
			cbJobStart.Items.Add("TRUE");
			cbJobStart.SelectedIndex = 0;
		}

		/// <summary>
		/// btnS16F27_Click sends cbCjCmd's index as the command, so CjStart is 0 and CJHOQ is 7.
		/// cbCount chooses 0 or 1 parameters, and the parameter boxes get a default name and value.
		/// </summary>
		private void setup_cj_cmd_list()
		{
			
			cbCjCmd.Items.Clear();
			cbCjCmd.Items.Add("CjStart");
			cbCjCmd.Items.Add("CjPause");
			cbCjCmd.Items.Add("CjResume");
			cbCjCmd.Items.Add("CjCancel");
			cbCjCmd.Items.Add("CjDeselect");
			cbCjCmd.Items.Add("CjStop");
			cbCjCmd.Items.Add("CjAbort");
			cbCjCmd.Items.Add("CJHOQ");

			cbCjCmd.SelectedIndex = 0;

			
			cbCount.Items.Clear();
			cbCount.Items.Add("0");			
			cbCount.Items.Add("1");
			cbCount.SelectedIndex = 0;
			
			txtParaname.Text = "S16F27Para";
			txtParaval.Text = "123456";
		}

		/// <summary>
		/// Fetches the selected CJ into a local TCJ_INFO and sends it. Mode 0 sends with
		/// cback_s14f9 and user value 1409 and leaves the button disabled until WM_btnS14F9 from
		/// the callback enables it. Other modes block in SendS14F9_wait and enable the button again
		/// before returning. A negative send result also re-enables it.
		/// </summary>
		private void btnS14F9_Click(object sender, System.EventArgs e)
		{
			CYVADOR.class_SendS14F9	send_class;
			int	ei;
			
			string cjid  = get_id();
			if ( cjid == "" ) return;

			TCJ_INFO	obj_info = new TCJ_INFO();

			ei = CYVADOR.EngAPI.M_CJ.get(cjid, ref obj_info );
			if ( ei < 0 )
			{
				OutLog("  ?? id not found");
			}
			else
			{
				// Disabled before sending so another click cannot start a second S14F9 while this
				// one is outstanding.
				btnS14F9.Enabled = false;
				send_class = new CYVADOR.class_SendS14F9();

				errinfo9 = new TOBJ_S14_ERR_INFO();
				if ( fm.get_send_mode() == 0 )
				{
					ei = send_class.SendS14F9(obj_info, cback_s14f9, 1409);
				}
				else
				{
			        ei = send_class.SendS14F9_wait( obj_info, ref errinfo9 );
					OutLog("  S14F9 send_wait() ei = " + ei.ToString() );
					if ( ei == 0 )
					{
						disp_cj_info.disp_TOBJ_S14_ERR_INFO(10, ref errinfo9 );
						
						errinfo9.Dispose();
						// In continuous mode the blocking path counts the send and sends
						// WM_s14f9_count itself, because no callback runs in this mode.
						if ( cont_flag == 1 )
						{
							send_count++;
							WinAPI.SendMessage(h_this, WM_s14f9_count, 0, 0);
						}
					}
					
					btnS14F9.Enabled = true;
				}
				OutLog("  send_class.send_S14F9() ei = " + ei.ToString() );

				if ( ei < 0 )
				{
					btnS14F9.Enabled = true;
					OutLog("    ! CJ情報が送信できませんでした。");
				}
				else
				{
					OutLog("    cjid = " + obj_info.cjid );
				}
				
				obj_info.Dispose();
			}
		}

		/// <summary>
		/// Static delegate fields keep the callback objects referenced for the life of the class.
		/// The callbacks are static, so they reach the form only through h_this and the static
		/// flags.
		/// </summary>
		private static CYVADOR.class_CALLBACK.callback_S14F10 cback_s14f9 = new CYVADOR.class_CALLBACK.callback_S14F10(callback_S14F9);
		/// <summary>
		/// When end_status is 0 it shows the result. In continuous mode it also increments
		/// send_count, sends WM_s14f9_count and sets ready_flag. Unless the display throws, it then
		/// sends WM_btnS14F9 with wParam 1, which enables btnS14F9, and disposes errinfo.
		/// </summary>
		private static int callback_S14F9(int end_status, CYVADOR.TOBJ_S14_ERR_INFO errinfo, uint upara)
		{
			DshLog.log("  ! send_class send_S14F9 Callback() end_status = " + end_status.ToString() + "\n");
			DshLog.log("    upara = " + upara.ToString() + "\n");
			
			if ( end_status == 0 )
			{
				try
				{
					disp_cj_info.disp_TOBJ_S14_ERR_INFO( 10, ref errinfo );
					if ( cont_flag == 1 )						
					{
						send_count++;
						// SendMessage returns only after WndProc has handled the message, so
						// txtCount is updated and timer1 is running again before this line
						// continues.
						WinAPI.SendMessage(h_this, WM_s14f9_count, 0, 0);
						
						ready_flag = 1;
					}
				}
				catch(Exception ex)
				{
					DshLog.log("ERROR-callback !!!!!");
					throw ex;
				}
			}
			
			WinAPI.SendMessage(h_this, WM_btnS14F9, 1, 0);
			
			errinfo.Dispose();

			return 0;
		}

		/// <summary>
		/// Sends only the cjid, not the fetched object. The local fetch acts as an existence check:
		/// a negative result stops the send. Mode 0 uses cback_s14f11 with user value 14011. Other
		/// modes block and display the reply with code 12.
		/// </summary>
		private void btnS14F11_Click(object sender, System.EventArgs e)
		{
			CYVADOR.class_SendS14F11	send_class;
			int	ei;
			
			string cjid  = get_id();
			if ( cjid == "" ) return;

			TCJ_INFO				obj_info = new TCJ_INFO();

			ei = CYVADOR.EngAPI.M_CJ.get(cjid, ref obj_info );
			if ( ei < 0 )
			{
				OutLog("  ?? id not found");
			}
			else
			{
				send_class = new CYVADOR.class_SendS14F11();

				errinfo11 = new TOBJ_S14_ERR_INFO();
				if ( fm.get_send_mode() == 0 )
				{
					ei = send_class.SendS14F11(cjid, cback_s14f11, 14011);
					OutLog("  send_class.send_s14f11() ei = " + ei.ToString() );

					if ( ei < 0 )
					{
						OutLog("    ! CJ情報が得られませんでした。");
					}
					else
					{
						OutLog("    cjid = " + obj_info.cjid );
					}
				}
				else
				{
			        ei = send_class.SendS14F11_wait( cjid, ref errinfo11 );
					OutLog("  S14F11 send_wait() ei = " + ei.ToString() );
					
					if ( ei == 0 )
					{
						disp_cj_info.disp_TOBJ_S14_ERR_INFO(12, ref errinfo11 );
						errinfo11.Dispose();
					}
				}
				
				obj_info.Dispose();
			}
		}
		
		private static CYVADOR.class_CALLBACK.callback_S14F12 cback_s14f11 = new CYVADOR.class_CALLBACK.callback_S14F12(callback_S14F11);
		private static int callback_S14F11(int end_status, CYVADOR.TOBJ_S14_ERR_INFO errinfo, uint upara)
		{
			DshLog.log("  ! send_class send_S14F11 Callback() end_status = " + end_status.ToString() + "\n");
			DshLog.log("    upara = " + upara.ToString() + "\n");

			if ( end_status == 0 )
			{
				disp_cj_info.disp_TOBJ_S14_ERR_INFO( 12, ref errinfo );
			}

			errinfo.Dispose();
            return 0;
		}
		
		/// <summary>
		/// Always sends through the callback path, whatever fm.get_send_mode() returns. With
		/// cbCount at 0 it sends the cjid and command index alone; at 1 it adds one name/value
		/// parameter from the text boxes.
		/// </summary>
		private void btnS16F27_Click(object sender, System.EventArgs e)
		{
			int	ei;
			
			string cjid  = get_id();
			if ( cjid == "" ) return;

			TCJ_CMD_INFO	cmd_info = new TCJ_CMD_INFO();
			int		cmd;
			
			cmd = cbCjCmd.SelectedIndex;
			if ( cbCount.SelectedIndex == 0 )
			{
				cmd_info.set( cjid, cmd );
			}
			else
			{
				TCMD_PARA	cmd_para = new TCMD_PARA();
				
				cmd_para.set_para( txtParaname.Text, txtParaval.Text );
				cmd_info.set( cjid, cmd, cmd_para );
			}

			CYVADOR.class_SendS16F27 send_class = new CYVADOR.class_SendS16F27();

			erinfo27 = new TCJ_CMD_ERR_INFO();
			ei = send_class.SendS16F27(cmd_info, cback_s16f27, 16027);

			OutLog("  send_class.send_S16F27() ei = " + ei.ToString() );
			
			cmd_info.Dispose();
		}
		
		private static CYVADOR.class_CALLBACK.callback_S16F28 cback_s16f27 = new CYVADOR.class_CALLBACK.callback_S16F28(callback_S16F27);
		private static int callback_S16F27(int end_status, CYVADOR.TCJ_CMD_ERR_INFO errinfo, uint upara)
		{
			DshLog.log("  ! send_class send_S16F27 Callback() end_status = " + end_status.ToString() + "\n");
			

			if ( end_status == 0 )
			{
				disp_cj_info.disp_TCJ_CMD_ERR_INFO( ref errinfo );
			}

			errinfo.clear();
            return 0;
		}

		/// <summary>
		/// Toggles continuous S14F9 sending. Starting resets send_count and txtCount and opens the
		/// gate with ready_flag. It also sets timer1.Interval from cbInterval's text, so "1000"
		/// gives one tick per second; non-numeric text makes Convert.ToInt32 throw. Stopping clears
		/// both flags and the timer.
		/// </summary>
		private void btnCont_Click(object sender, System.EventArgs e)
		{
			if ( cont_flag == 0 )
			{
				send_count = 0;
				txtCount.Text = send_count.ToString();
				
				cont_flag = 1;
				string ss = cbInterval.Text;
				timer1.Interval = Convert.ToInt32(cbInterval.Text.Trim());
				timer1.Enabled = true;
				
				btnCont.Text = "S14F9送信停止";
				
				ready_flag = 1;
			}
			else
			{
				cont_flag = 0;
				ready_flag = 0;
				
				timer1.Enabled = false;
				
				btnCont.Text = "S14F9連続送信";
			}
		}
		/// <summary>
		/// Static so the static callbacks can read it; it is 1 while continuous sending is on.
		/// </summary>
		private static int cont_flag = 0;

		
		/// <summary>
		/// Starts at most one send per cycle, and only when both flags are 1. If the index is past
		/// id_count it wraps cbId back to the first entry, then checks that the CJ exists. It
		/// clears ready_flag and stops the timer before calling btnS14F9_Click. Only WM_s14f9_count
		/// restarts the timer, so sends never overlap; a missing ID just retries on the next tick.
		/// </summary>
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			if ( cont_flag == 1)
			{
				if ( ready_flag == 1 )
				{
					try
					{
						if ( cbId.SelectedIndex >= id_count)
						{
							cbId.SelectedIndex = 0;
						}
	
						OutLog("* timer1_Tick-1 new class_CJ\n");
						
						string cjid = get_id();
						if ( cjid == "" ) return;

						int ei = CYVADOR.EngAPI.M_CJ.get(cjid, ref obj_info);
						if ( ei < 0 ) return;
		
						ready_flag = 0;
						timer1.Enabled = false;
						btnS14F9_Click(sender, e);
					}
					catch(Exception ex)
					{
						DshLog.log("ERROR-timer_1_tick !!!!!");
						throw ex;
					}
				}
			}
		}
		/// <summary>
		/// ready_flag gates the timer between sends. send_count counts successful continuous sends
		/// and is shown in txtCount.
		/// </summary>
		private static int ready_flag = 0;
		private static int send_count = 0;

		/// <summary>
		/// Private window message numbers that the S14F9 paths send to h_this.
		/// </summary>
		const int WM_s14f9_count = 3000;
		const int WM_btnS14F9 = 3001;

		/// <summary>
		/// Handles the two private messages on the form's own thread. WM_s14f9_count shows
		/// send_count, restarts timer1 and sets ready_flag. WM_btnS14F9 disables btnS14F9 when
		/// wParam is zero and enables it otherwise. Every message, handled or not, still goes on to
		/// base.WndProc.
		/// </summary>
		[PermissionSet(SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc(ref Message m)
		{
			switch(m.Msg)
			{
				case WM_s14f9_count:
					try
					{
						txtCount.Text = send_count.ToString();
						
						timer1.Enabled = true;
						ready_flag = 1;
					}
					catch(Exception ex)
					{
						DshLog.log("ERROR-WM_s14f9_count !!!!!");
						throw ex;
					}

					break;
				
				case WM_btnS14F9:
					try
					{
						if ( m.WParam == System.IntPtr.Zero )
						{
							btnS14F9.Enabled = false;
						}
						else
						{
							btnS14F9.Enabled = true;
						}
					}
					catch(Exception ex)
					{
						DshLog.log("ERROR-WM_btnS14F9 !!!!!");
						throw ex;
					}

					break;
				default:
					break;
			}

			base.WndProc(ref m);
		}
		/// <summary>
		/// Set in formCJ_Load; static so callbacks with no instance can reach the form.
		/// </summary>
		public static IntPtr h_this;

		private void btnClearCount_Click(object sender, System.EventArgs e)
		{
		}
		
		private void btnGetCount_Click(object sender, System.EventArgs e)
		{
		}

		private void btnCheck_Click(object sender, System.EventArgs e)
		{
		}
		
		/// <summary> 使用されているリソースに後処理を実行します。</summary>
		protected override void Dispose( bool disposing )
		{
			// Disposing components also disposes timer1, which InitializeComponent created inside
			// that container.
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナ生成コード
		
		/// <summary>
		/// Designer layout: creates and places every control and fills cbInterval with periods from
		/// 10 to 5000. It also wires the Click, Tick, Load and FormClosing handlers the code above
		/// relies on.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.btnGetInfo = new System.Windows.Forms.Button();
			this.btnSetInfo = new System.Windows.Forms.Button();
			this.btnDelIno = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.btnSetState = new System.Windows.Forms.Button();
			this.label9 = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.txtCollect = new System.Windows.Forms.TextBox();
			this.label10 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.cbState = new System.Windows.Forms.ComboBox();
			this.label11 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.groupBox5 = new System.Windows.Forms.GroupBox();
			this.label13 = new System.Windows.Forms.Label();
			this.label22 = new System.Windows.Forms.Label();
			this.cbPrjState = new System.Windows.Forms.ComboBox();
			this.cbPrjidState = new System.Windows.Forms.ComboBox();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.label15 = new System.Windows.Forms.Label();
			this.cbCaridDst = new System.Windows.Forms.ComboBox();
			this.label14 = new System.Windows.Forms.Label();
			this.cbCaridSrc = new System.Windows.Forms.ComboBox();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.label12 = new System.Windows.Forms.Label();
			this.label16 = new System.Windows.Forms.Label();
			this.cbMtrlStatus = new System.Windows.Forms.ComboBox();
			this.cbCaridStatus = new System.Windows.Forms.ComboBox();
			this.cbJobStart = new System.Windows.Forms.ComboBox();
			this.cbOrderMgmt = new System.Windows.Forms.ComboBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.cbOutputStatus = new System.Windows.Forms.ComboBox();
			this.txtOutputVal = new System.Windows.Forms.TextBox();
			this.label20 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.txtControlVal = new System.Windows.Forms.TextBox();
			this.label19 = new System.Windows.Forms.Label();
			this.txtControlName = new System.Windows.Forms.TextBox();
			this.label18 = new System.Windows.Forms.Label();
			this.label17 = new System.Windows.Forms.Label();
			this.cbPrjidProc = new System.Windows.Forms.ComboBox();
			this.cbCeid = new System.Windows.Forms.ComboBox();
			this.cbPrjidCurrent = new System.Windows.Forms.ComboBox();
			this.cbCaridInput = new System.Windows.Forms.ComboBox();
			this.txtObjtype = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.txtObjspec = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.btnGetState = new System.Windows.Forms.Button();
			this.btnS14F11 = new System.Windows.Forms.Button();
			this.btnS14F9 = new System.Windows.Forms.Button();
			this.gbS16F27 = new System.Windows.Forms.GroupBox();
			this.btnS16F27 = new System.Windows.Forms.Button();
			this.txtParaval = new System.Windows.Forms.TextBox();
			this.txtParaname = new System.Windows.Forms.TextBox();
			this.cbCount = new System.Windows.Forms.ComboBox();
			this.cbCjCmd = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label25 = new System.Windows.Forms.Label();
			this.label26 = new System.Windows.Forms.Label();
			this.label27 = new System.Windows.Forms.Label();
			this.cbInterval = new System.Windows.Forms.ComboBox();
			this.txtCount = new System.Windows.Forms.TextBox();
			this.btnCont = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.btnClearCount = new System.Windows.Forms.Button();
			this.btnGetCount = new System.Windows.Forms.Button();
			this.btnCheck = new System.Windows.Forms.Button();

			this.groupBox1.SuspendLayout();

			this.groupBox5.SuspendLayout();

			this.groupBox4.SuspendLayout();

			this.groupBox3.SuspendLayout();

			this.groupBox2.SuspendLayout();

			this.gbS16F27.SuspendLayout();

			this.SuspendLayout();
			// 
			// btnGetInfo
			// 
			this.btnGetInfo.Location = new System.Drawing.Point(120, 63);
			this.btnGetInfo.Name = "btnGetInfo";
			this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnGetInfo.TabIndex = 154;
			this.btnGetInfo.Text = "CJ情報取得";
			this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
			// 
			// btnSetInfo
			// 
			this.btnSetInfo.Location = new System.Drawing.Point(8, 64);
			this.btnSetInfo.Name = "btnSetInfo";
			this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
			this.btnSetInfo.TabIndex = 152;
			this.btnSetInfo.Text = "CJ情報設定";
			this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
			// 
			// btnDelIno
			// 
			this.btnDelIno.Location = new System.Drawing.Point(8, 93);
			this.btnDelIno.Name = "btnDelIno";
			this.btnDelIno.Size = new System.Drawing.Size(104, 23);
			this.btnDelIno.TabIndex = 156;
			this.btnDelIno.Text = "CJID削除";
			this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
			// 
			// label7
			// 
			
			this.label7.Location = new System.Drawing.Point(226, 318);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(96, 19);
			this.label7.TabIndex = 97;
			this.label7.Text = "JobStartMethod";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(10, 317);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(102, 20);
			this.label8.TabIndex = 95;
			this.label8.Text = "ProcessOrderMgmt";
			// 
			// btnSetState
			// 
			this.btnSetState.Location = new System.Drawing.Point(228, 34);
			this.btnSetState.Name = "btnSetState";
			this.btnSetState.Size = new System.Drawing.Size(104, 23);
			this.btnSetState.TabIndex = 158;
			this.btnSetState.Text = "State設定";
			this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(10, 194);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(64, 16);
			this.label9.TabIndex = 93;
			this.label9.Text = "pause ceid";
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(381, 597);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(55, 24);
			this.btnQuit.TabIndex = 167;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(8, 34);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(104, 24);
			this.btnAlloc.TabIndex = 151;
			this.btnAlloc.Text = "新規ID登録";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(120, 34);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 150;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 6);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(152, 20);
			this.cbId.TabIndex = 147;
			this.cbId.Text = "comboBox1";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 6);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(64, 16);
			this.label1.TabIndex = 146;
			this.label1.Text = "CjID選択";
			// 
			// txtCollect
			// 
			this.txtCollect.Location = new System.Drawing.Point(111, 68);
			this.txtCollect.Name = "txtCollect";
			this.txtCollect.Size = new System.Drawing.Size(96, 19);
			this.txtCollect.TabIndex = 92;
			this.txtCollect.Text = "D1234";
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(11, 71);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(96, 16);
			this.label10.TabIndex = 91;
			this.label10.Text = "d collection plan";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(226, 45);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(79, 20);
			this.label6.TabIndex = 89;
			this.label6.Text = "CurrentPrJob";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 42);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(92, 20);
			this.label5.TabIndex = 87;
			this.label5.Text = "CarrierInputSpec";
			// 
			// cbState
			// 
			this.cbState.Location = new System.Drawing.Point(280, 6);
			this.cbState.Name = "cbState";
			this.cbState.Size = new System.Drawing.Size(106, 20);
			this.cbState.TabIndex = 166;
			this.cbState.Text = "comboBox1";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(234, 9);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(40, 16);
			this.label11.TabIndex = 165;
			this.label11.Text = "State";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.groupBox5);
			this.groupBox1.Controls.Add(this.groupBox4);
			this.groupBox1.Controls.Add(this.groupBox3);
			this.groupBox1.Controls.Add(this.cbJobStart);
			this.groupBox1.Controls.Add(this.cbOrderMgmt);
			this.groupBox1.Controls.Add(this.groupBox2);
			this.groupBox1.Controls.Add(this.cbCeid);

			this.groupBox1.Controls.Add(this.cbPrjidCurrent);
			this.groupBox1.Controls.Add(this.cbCaridInput);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.txtCollect);
			this.groupBox1.Controls.Add(this.label10);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.txtObjtype);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.txtObjspec);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Location = new System.Drawing.Point(8, 120);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(428, 398);
			this.groupBox1.TabIndex = 162;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "設定情報";
			// 
			// groupBox5
			// 
			this.groupBox5.Controls.Add(this.label13);
			this.groupBox5.Controls.Add(this.label22);
			this.groupBox5.Controls.Add(this.cbPrjState);
			this.groupBox5.Controls.Add(this.cbPrjidState);
			this.groupBox5.Location = new System.Drawing.Point(6, 343);
			this.groupBox5.Name = "groupBox5";
			this.groupBox5.Size = new System.Drawing.Size(416, 47);
			this.groupBox5.TabIndex = 117;
			this.groupBox5.TabStop = false;
			this.groupBox5.Text = "PrJob State List";
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(11, 18);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(75, 20);
			this.label13.TabIndex = 110;
			this.label13.Text = "Prjid";
			// 
			// label22
			// 
			this.label22.Location = new System.Drawing.Point(221, 17);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(64, 16);
			this.label22.TabIndex = 109;
			this.label22.Text = "Prj State";
			// 
			// cbPrjState
			// 
			this.cbPrjState.FormattingEnabled = true;
			this.cbPrjState.Location = new System.Drawing.Point(316, 14);
			this.cbPrjState.Name = "cbPrjState";
			this.cbPrjState.Size = new System.Drawing.Size(96, 20);
			this.cbPrjState.TabIndex = 108;
			// 
			// cbPrjidState
			// 
			this.cbPrjidState.FormattingEnabled = true;
			this.cbPrjidState.Location = new System.Drawing.Point(93, 15);
			this.cbPrjidState.Name = "cbPrjidState";
			this.cbPrjidState.Size = new System.Drawing.Size(113, 20);
			this.cbPrjidState.TabIndex = 104;
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.label15);
			this.groupBox4.Controls.Add(this.cbCaridDst);
			this.groupBox4.Controls.Add(this.label14);
			this.groupBox4.Controls.Add(this.cbCaridSrc);
			this.groupBox4.Location = new System.Drawing.Point(6, 144);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(416, 47);
			this.groupBox4.TabIndex = 116;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "MtrlOutSpec Src";
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(231, 20);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(60, 20);
			this.label15.TabIndex = 114;
			this.label15.Text = "Dst Carid";
			// 
			// cbCaridDst
			// 
			this.cbCaridDst.FormattingEnabled = true;
			this.cbCaridDst.Location = new System.Drawing.Point(297, 17);
			this.cbCaridDst.Name = "cbCaridDst";
			this.cbCaridDst.Size = new System.Drawing.Size(113, 20);
			this.cbCaridDst.TabIndex = 113;
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(8, 20);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(75, 20);
			this.label14.TabIndex = 112;
			this.label14.Text = "Src Carid";
			// 
			// cbCaridSrc
			// 
			this.cbCaridSrc.FormattingEnabled = true;
			this.cbCaridSrc.Location = new System.Drawing.Point(89, 17);
			this.cbCaridSrc.Name = "cbCaridSrc";
			this.cbCaridSrc.Size = new System.Drawing.Size(113, 20);
			this.cbCaridSrc.TabIndex = 111;
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.label12);
			this.groupBox3.Controls.Add(this.label16);
			this.groupBox3.Controls.Add(this.cbMtrlStatus);
			this.groupBox3.Controls.Add(this.cbCaridStatus);
			this.groupBox3.Location = new System.Drawing.Point(6, 93);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(416, 47);
			this.groupBox3.TabIndex = 115;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "MtrlOutByStatus";
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(11, 18);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(75, 20);
			this.label12.TabIndex = 110;
			this.label12.Text = "Carid";
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(229, 17);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(64, 16);
			this.label16.TabIndex = 109;
			this.label16.Text = "MtrlStatus";
			// 
			// cbMtrlStatus
			// 
			this.cbMtrlStatus.FormattingEnabled = true;
			this.cbMtrlStatus.Location = new System.Drawing.Point(299, 13);
			this.cbMtrlStatus.Name = "cbMtrlStatus";
			this.cbMtrlStatus.Size = new System.Drawing.Size(96, 20);
			this.cbMtrlStatus.TabIndex = 108;
			// 
			// cbCaridStatus
			// 
			this.cbCaridStatus.FormattingEnabled = true;
			this.cbCaridStatus.Location = new System.Drawing.Point(90, 15);
			this.cbCaridStatus.Name = "cbCaridStatus";
			this.cbCaridStatus.Size = new System.Drawing.Size(113, 20);
			this.cbCaridStatus.TabIndex = 104;
			// 
			// cbJobStart
			// 
			this.cbJobStart.FormattingEnabled = true;
			this.cbJobStart.Location = new System.Drawing.Point(324, 317);
			this.cbJobStart.Name = "cbJobStart";
			this.cbJobStart.Size = new System.Drawing.Size(96, 20);
			this.cbJobStart.TabIndex = 114;
			// 
			// cbOrderMgmt
			// 
			this.cbOrderMgmt.FormattingEnabled = true;
			this.cbOrderMgmt.Location = new System.Drawing.Point(113, 317);
			this.cbOrderMgmt.Name = "cbOrderMgmt";
			this.cbOrderMgmt.Size = new System.Drawing.Size(96, 20);
			this.cbOrderMgmt.TabIndex = 113;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.cbOutputStatus);
			this.groupBox2.Controls.Add(this.txtOutputVal);
			this.groupBox2.Controls.Add(this.label20);
			this.groupBox2.Controls.Add(this.label21);
			this.groupBox2.Controls.Add(this.txtControlVal);
			this.groupBox2.Controls.Add(this.label19);
			this.groupBox2.Controls.Add(this.txtControlName);
			this.groupBox2.Controls.Add(this.label18);
			this.groupBox2.Controls.Add(this.label17);
			this.groupBox2.Controls.Add(this.cbPrjidProc);
			this.groupBox2.Location = new System.Drawing.Point(6, 215);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(416, 98);
			this.groupBox2.TabIndex = 112;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "ProcessCtrlSpec";
			// 
			// cbOutputStatus
			// 
			this.cbOutputStatus.FormattingEnabled = true;
			this.cbOutputStatus.Location = new System.Drawing.Point(316, 45);
			this.cbOutputStatus.Name = "cbOutputStatus";
			this.cbOutputStatus.Size = new System.Drawing.Size(96, 20);
			this.cbOutputStatus.TabIndex = 122;
			// 
			// txtOutputVal
			// 
			this.txtOutputVal.Location = new System.Drawing.Point(314, 70);
			this.txtOutputVal.Name = "txtOutputVal";
			this.txtOutputVal.Size = new System.Drawing.Size(96, 19);
			this.txtOutputVal.TabIndex = 121;
			this.txtOutputVal.Text = "OutputRuleVal";
			// 
			// label20
			// 
			this.label20.Location = new System.Drawing.Point(274, 73);
			this.label20.Name = "label20";
			this.label20.Size = new System.Drawing.Size(34, 18);
			this.label20.TabIndex = 120;
			this.label20.Text = "value";
			// 
			// label21
			// 
			this.label21.Location = new System.Drawing.Point(202, 47);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(112, 18);
			this.label21.TabIndex = 118;
			this.label21.Text = "OutputRule Mstatus";
			// 
			// txtControlVal
			// 
			this.txtControlVal.Location = new System.Drawing.Point(105, 69);
			this.txtControlVal.Name = "txtControlVal";
			this.txtControlVal.Size = new System.Drawing.Size(96, 19);
			this.txtControlVal.TabIndex = 117;
			this.txtControlVal.Text = "ControlRuleVal";
			// 
			// label19
			// 
			this.label19.Location = new System.Drawing.Point(70, 72);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(34, 18);
			this.label19.TabIndex = 116;
			this.label19.Text = "value";
			// 
			// txtControlName
			// 
			this.txtControlName.Location = new System.Drawing.Point(105, 46);
			this.txtControlName.Name = "txtControlName";
			this.txtControlName.Size = new System.Drawing.Size(96, 19);
			this.txtControlName.TabIndex = 115;
			this.txtControlName.Text = "ControlRule";
			// 
			// label18
			// 
			this.label18.Location = new System.Drawing.Point(8, 47);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(100, 18);
			this.label18.TabIndex = 114;
			this.label18.Text = "ControRule Name";
			// 
			// label17
			// 
			this.label17.Location = new System.Drawing.Point(8, 22);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(64, 16);
			this.label17.TabIndex = 113;
			this.label17.Text = "PrjobId";
			// 
			// cbPrjidProc
			// 
			this.cbPrjidProc.FormattingEnabled = true;
			this.cbPrjidProc.Location = new System.Drawing.Point(87, 18);
			this.cbPrjidProc.Name = "cbPrjidProc";
			this.cbPrjidProc.Size = new System.Drawing.Size(113, 20);
			this.cbPrjidProc.TabIndex = 112;
			// 
			// cbCeid
			// 
			this.cbCeid.FormattingEnabled = true;
			this.cbCeid.Location = new System.Drawing.Point(94, 194);
			this.cbCeid.Name = "cbCeid";
			this.cbCeid.Size = new System.Drawing.Size(113, 20);
			this.cbCeid.TabIndex = 101;
			// 
			// cbPrjidCurrent
			// 
			this.cbPrjidCurrent.FormattingEnabled = true;
			this.cbPrjidCurrent.Location = new System.Drawing.Point(306, 42);
			this.cbPrjidCurrent.Name = "cbPrjidCurrent";
			this.cbPrjidCurrent.Size = new System.Drawing.Size(113, 20);
			this.cbPrjidCurrent.TabIndex = 100;
			// 
			// cbCaridInput
			// 
			this.cbCaridInput.FormattingEnabled = true;
			this.cbCaridInput.Location = new System.Drawing.Point(96, 42);
			this.cbCaridInput.Name = "cbCaridInput";
			this.cbCaridInput.Size = new System.Drawing.Size(113, 20);
			this.cbCaridInput.TabIndex = 99;
			// 
			// txtObjtype
			// 
			this.txtObjtype.Location = new System.Drawing.Point(304, 18);
			this.txtObjtype.Name = "txtObjtype";
			this.txtObjtype.Size = new System.Drawing.Size(96, 19);
			this.txtObjtype.TabIndex = 86;
			this.txtObjtype.Text = "ControlJob";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(227, 21);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 85;
			this.label4.Text = "objtype";
			// 
			// txtObjspec
			// 
			this.txtObjspec.Location = new System.Drawing.Point(110, 18);
			this.txtObjspec.Name = "txtObjspec";
			this.txtObjspec.Size = new System.Drawing.Size(96, 19);
			this.txtObjspec.TabIndex = 84;
			this.txtObjspec.Text = "equipment";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 18);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 81;
			this.label2.Text = "objspec";
			// 
			// btnGetState
			// 
			this.btnGetState.Location = new System.Drawing.Point(332, 34);
			this.btnGetState.Name = "btnGetState";
			this.btnGetState.Size = new System.Drawing.Size(104, 23);
			this.btnGetState.TabIndex = 160;
			this.btnGetState.Text = "State取得";
			this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
			// 
			// btnS14F11
			// 
			this.btnS14F11.Location = new System.Drawing.Point(332, 64);
			this.btnS14F11.Name = "btnS14F11";
			this.btnS14F11.Size = new System.Drawing.Size(104, 23);
			this.btnS14F11.TabIndex = 173;
			this.btnS14F11.Text = "S14F11送信";
			this.btnS14F11.Click += new System.EventHandler(this.btnS14F11_Click);
			// 
			// btnS14F9
			// 
			this.btnS14F9.Location = new System.Drawing.Point(228, 64);
			this.btnS14F9.Name = "btnS14F9";
			this.btnS14F9.Size = new System.Drawing.Size(104, 23);
			this.btnS14F9.TabIndex = 172;
			this.btnS14F9.Text = "S14F9送信";
			this.btnS14F9.Click += new System.EventHandler(this.btnS14F9_Click);
			// 
			// gbS16F27
			// 
			this.gbS16F27.Controls.Add(this.btnS16F27);
			this.gbS16F27.Controls.Add(this.txtParaval);
			this.gbS16F27.Controls.Add(this.txtParaname);
			this.gbS16F27.Controls.Add(this.cbCount);
			this.gbS16F27.Controls.Add(this.cbCjCmd);
			this.gbS16F27.Controls.Add(this.label3);
			this.gbS16F27.Controls.Add(this.label25);
			this.gbS16F27.Controls.Add(this.label26);
			this.gbS16F27.Controls.Add(this.label27);
			this.gbS16F27.Location = new System.Drawing.Point(8, 517);
			this.gbS16F27.Name = "gbS16F27";
			this.gbS16F27.Size = new System.Drawing.Size(430, 77);
			this.gbS16F27.TabIndex = 173;
			this.gbS16F27.TabStop = false;
			this.gbS16F27.Text = "CJｺﾏﾝﾄﾞ　S16F27";
			// 
			// btnS16F27
			// 
			this.btnS16F27.Location = new System.Drawing.Point(340, 16);
			this.btnS16F27.Name = "btnS16F27";
			this.btnS16F27.Size = new System.Drawing.Size(80, 23);
			this.btnS16F27.TabIndex = 170;
			this.btnS16F27.Text = "S16F27送信";
			this.btnS16F27.Click += new System.EventHandler(this.btnS16F27_Click);
			// 
			// txtParaval
			// 
			this.txtParaval.Location = new System.Drawing.Point(326, 49);
			this.txtParaval.Name = "txtParaval";
			this.txtParaval.Size = new System.Drawing.Size(95, 19);
			this.txtParaval.TabIndex = 7;
			// 
			// txtParaname
			// 
			this.txtParaname.Location = new System.Drawing.Point(181, 48);
			this.txtParaname.Name = "txtParaname";
			this.txtParaname.Size = new System.Drawing.Size(95, 19);
			this.txtParaname.TabIndex = 6;
			// 
			// cbCount
			// 
			this.cbCount.FormattingEnabled = true;
			this.cbCount.Location = new System.Drawing.Point(69, 49);
			this.cbCount.Name = "cbCount";
			this.cbCount.Size = new System.Drawing.Size(56, 20);
			this.cbCount.TabIndex = 5;
			// 
			// cbCjCmd
			// 
			this.cbCjCmd.FormattingEnabled = true;
			this.cbCjCmd.Location = new System.Drawing.Point(66, 22);
			this.cbCjCmd.Name = "cbCjCmd";
			this.cbCjCmd.Size = new System.Drawing.Size(119, 20);
			this.cbCjCmd.TabIndex = 4;
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(290, 52);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(32, 12);
			this.label3.TabIndex = 3;
			this.label3.Text = "cpval";
			// 
			// label25
			// 
			this.label25.AutoSize = true;
			this.label25.Location = new System.Drawing.Point(131, 53);
			this.label25.Name = "label25";
			this.label25.Size = new System.Drawing.Size(44, 12);
			this.label25.TabIndex = 2;
			this.label25.Text = "cpname";
			// 
			// label26
			// 
			this.label26.AutoSize = true;
			this.label26.Location = new System.Drawing.Point(10, 52);
			this.label26.Name = "label26";
			this.label26.Size = new System.Drawing.Size(51, 12);
			this.label26.TabIndex = 1;
			this.label26.Text = "para有無";
			// 
			// label27
			// 
			this.label27.AutoSize = true;
			this.label27.Location = new System.Drawing.Point(11, 21);
			this.label27.Name = "label27";
			this.label27.Size = new System.Drawing.Size(49, 12);
			this.label27.TabIndex = 0;
			this.label27.Text = "CJｺﾏﾝﾄﾞ";
			// 
			// cbInterval
			// 
			this.cbInterval.Items.AddRange(new object[] {"10","50","100","500", "1000", "2000", "3000", "4000", "5000"});
			this.cbInterval.Location = new System.Drawing.Point(140, 92);
			this.cbInterval.Name = "cbInterval";
			this.cbInterval.Size = new System.Drawing.Size(73, 20);
			this.cbInterval.TabIndex = 177;
			this.cbInterval.Text = "comboBox1";
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(338, 93);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(56, 19);
			this.txtCount.TabIndex = 175;
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnCont
			// 
			this.btnCont.Location = new System.Drawing.Point(228, 93);
			this.btnCont.Name = "btnCont";
			this.btnCont.Size = new System.Drawing.Size(104, 23);
			this.btnCont.TabIndex = 176;
			this.btnCont.Text = "S14F9連続送信";
			this.btnCont.Click += new System.EventHandler(this.btnCont_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// btnClearCount
			// 
			this.btnClearCount.Location = new System.Drawing.Point(8, 597);
			this.btnClearCount.Name = "btnClearCount";
			this.btnClearCount.Size = new System.Drawing.Size(114, 23);
			this.btnClearCount.TabIndex = 178;
			this.btnClearCount.Text = "AccessCountｸﾘｱ";
			this.btnClearCount.UseVisualStyleBackColor = true;
			this.btnClearCount.Click += new System.EventHandler(this.btnClearCount_Click);
			// 
			// btnGetCount
			// 
			this.btnGetCount.Location = new System.Drawing.Point(128, 597);
			this.btnGetCount.Name = "btnGetCount";
			this.btnGetCount.Size = new System.Drawing.Size(114, 23);
			this.btnGetCount.TabIndex = 179;
			this.btnGetCount.Text = "AccessCount取得";
			this.btnGetCount.UseVisualStyleBackColor = true;
			this.btnGetCount.Click += new System.EventHandler(this.btnGetCount_Click);
			// 
			// btnCheck
			// 
			this.btnCheck.Location = new System.Drawing.Point(257, 597);
			this.btnCheck.Name = "btnCheck";
			this.btnCheck.Size = new System.Drawing.Size(50, 24);
			this.btnCheck.TabIndex = 180;
			this.btnCheck.Text = "チェック";
			this.btnCheck.Click += new System.EventHandler(this.btnCheck_Click);
			// 
			// formCJ
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(440, 621);
			this.Controls.Add(this.btnCheck);
			this.Controls.Add(this.btnGetCount);
			this.Controls.Add(this.btnClearCount);
			this.Controls.Add(this.cbInterval);
			this.Controls.Add(this.txtCount);
			this.Controls.Add(this.btnCont);
			this.Controls.Add(this.gbS16F27);
			this.Controls.Add(this.btnS14F11);
			this.Controls.Add(this.btnS14F9);
			this.Controls.Add(this.btnGetInfo);
			this.Controls.Add(this.btnSetInfo);
			this.Controls.Add(this.btnDelIno);
			this.Controls.Add(this.btnSetState);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnAlloc);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.cbState);
			this.Controls.Add(this.label11);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnGetState);
			this.Name = "formCJ";
			this.Text = "formCJ";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formCJ_FormClosing);
			this.Load += new System.EventHandler(this.formCJ_Load);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
	
			this.groupBox5.ResumeLayout(false);

			this.groupBox4.ResumeLayout(false);

			this.groupBox3.ResumeLayout(false);

			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();

			this.gbS16F27.ResumeLayout(false);
			this.gbS16F27.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

	}
}
