/*
 * Maintains the list of formatted process program (FPP) records kept through EngAPI.M_FPP and lets
 * the user edit one at a time. The left grid shows the IDs returned by get_id_list. The right grid
 * holds mdln, softrev and up to four ccode blocks of five rows each. Edit copies a stored record
 * into that grid. OK validates it with ck_prop, builds and stores a TFPP_INFO in set_fpp_info,
 * then adds the ID to the list. Delete sets the record's flag to 1 and shows "***" as its name,
 * and Restore sets the flag of every "***" row back to 0; the caller must assign fm and f_menu
 * before the form loads.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using CYVADOR;

namespace CalvoNor
{
	public partial class formFPP : Form
	{
		/// <summary>
		/// Upper bound of the ccode loop in set_fpp_info; that loop usually ends earlier, at the
		/// first blank ccode cell.
		/// </summary>
		const int MAX_CCODE = 8;
		const int MAX_PARA = 8;

		//------------------------------------
		public formMain fm;
		/// <summary>
		/// Load calls fm.set_icon, and OK and Delete write to f_menu, so both must be non-null
		/// before the form is shown.
		/// </summary>
		public formVMenu f_menu;

		//------------------------------------
		string[] id_list = new string[1024];
		/// <summary>
		/// Row n of dgvList shows id_list[n], and Restore looks IDs up by row index, so the grid
		/// order must match the last fetch.
		/// </summary>
		string[] name_list = new string[1024];

		/// <summary>
		/// row_list is the selected list row; its default of 0 matches the first-row selection made
		/// in Load.
		/// </summary>
		int id_count;
		int row_list;
		/// <summary>
		/// Result of the last set_fpp_info call; it is cleared at the start of each call, so any
		/// early return reads as failure.
		/// </summary>
		bool fpp_set_ok;

		//------------------------------------
		int ROW_HEIGHT = 16; 
		int ROW_MAX = 1024; 
		/// <summary>
		/// Limit passed to get_id_list on how many IDs it may return.
		/// </summary>
		int MAX_SIZE = 500; 
		/// <summary>
		/// Column widths in units of 8 pixels; for example, 16 becomes 128 pixels for the name
		/// column.
		/// </summary>
		int[] dgvList_size = { 5, 12, 16 }; 
		string[] dgv_list_header = { "番 号", "FPPID", "名 前" }; 

		//------------------------------------
		int[] dgvDef_size = { 5, 10, 25 }; 
		string[] dgv_def_header = { "番 号", "項目名", "値" }; 

		//====================================
		public formFPP()
		{
			InitializeComponent();
		}

		//========================================
		private void formFPP_Load(object sender, EventArgs e)
		{
			fm.set_icon(this);
			Top = 0;
			Left = 0;

			// The IDs must be fetched before disp_list. setup_dgv_def must run before
			// reset_all_fpp_info, because init_dgvDef writes into rows that dgv_init creates.
			id_count = get_fpp_id_list();
			setup_dgv_list();
			disp_list();
			dgvList[1, 0].Selected = true;

			setup_dgv_def();
			reset_all_fpp_info();

			setup_hint();
		}

		//========================================
		private void formFPP_FormClosing(object sender, FormClosingEventArgs e)
		{
		}

		//========================================
		private void dgvList_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			// Header clicks report RowIndex -1 and are ignored.
			if (e.RowIndex < 0) return;
			row_list = e.RowIndex;
		}

		//========================================
		private void dgvList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex < 0) return;
			row_list = e.RowIndex;
			// A double-click stores the row and then takes the same path as the Edit button.
			btnEdit_Click(sender, e);
		}

		//========================================
		private void btnRefresh_Click(object sender, EventArgs e)
		{
			// The grid is cleared first, because disp_list leaves the old rows untouched when the
			// new ID count is zero.
			setup_dgv_list();
			get_fpp_id_list();
			disp_list();
			class_lib.beep();
		}

		//========================================
		private void btnDel_Click(object sender, EventArgs e)
		{
			TFPP_INFO fpp_info = new TFPP_INFO();

			//----------------------
			string fppid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
			// A blank row holds no record, so nothing is asked or changed.
			if (fppid.Trim() == "")
			{
				return;
			}
			string fppid2 = fppid;
			string name2 = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);
			DialogResult ret = MessageBox.Show("FPPID=" + fppid + " 名前=" + name2 + " を削除しますか？", "確認", MessageBoxButtons.YesNo);
			if (ret == DialogResult.No)
			{
				return;
			}

			int status = 0;
			// Both get and set must return 0. The record stays in the store with flag 1, which
			// Restore sets back to 0.
			status = EngAPI.M_FPP.get(fppid2, ref fpp_info);
			if (status == 0)
			{
				fpp_info.flag = 1;
				status = EngAPI.M_FPP.set(fppid2, fpp_info);
			}

			//----------------------
			if (status == 0)
			{
				// The "***" name is the marker that Edit refuses and Restore looks for.
				dgvList[2, row_list].Value = "***";
			}
			// The change flag is raised even when get or set failed.
			set_change_flag();
			fpp_info.Dispose();
			dsh_lib.DshBeep(1, 50);
		}

		//========================================
		private void btnRestore_Click(object sender, EventArgs e)
		{
			TFPP_INFO fpp_info = new TFPP_INFO();
			int status = 0;

			//----------------------
			for (int n = 0; n < dgvList.RowCount; n++)
			{
				string name = class_dgv.get_dgv_cell_str(dgvList, 2, n);
				if (name == "***")
				{
					// The ID comes from id_list at the row index, not from the grid cell, since
					// the name cell now holds "***".
					string fppid = id_list[n];
					status = EngAPI.M_FPP.get(fppid, ref fpp_info);
					if (status == 0)
					{
						fpp_info.flag = 0;
						status = EngAPI.M_FPP.set(fppid, fpp_info);
					}
				}
				// Clearing between rows keeps fields from one fetched record out of the next get.
				fpp_info.clear();
			}
			//----------------------
			fpp_info.Dispose();
			// Reloading rewrites every name cell with its ID, which removes the "***" markers.
			get_fpp_id_list();
			disp_list();
		}

		//========================================
		private void btnNew_Click(object sender, EventArgs e)
		{
			reset_all_fpp_info();
			edtID.Focus();
		}

		//========================================
		private void reset_all_fpp_info()
		{
			// "FPP_" is a placeholder; ck_prop and set_fpp_info reject it as an ID, and
			// set_fpp_info replaces it as a name.
			edtID.Text = "FPP_";
			edtName.Text = "FPP_";
			init_dgvDef();
		}

		//========================================
		private void btnEdit_Click(object sender, EventArgs e)
		{
			int ret = 0;
			TFPP_INFO fpp_info = new TFPP_INFO();

			//-----------------------
			reset_all_fpp_info();

			// The editor has already been cleared, so an empty row or a deleted entry leaves it
			// blank rather than showing the previous record.
			string fppid = class_dgv.get_dgv_cell_str(dgvList, 1, row_list);
			if (fppid == "") return;

			string name = class_dgv.get_dgv_cell_str(dgvList, 2, row_list);
			if (name == "***")
			{
				MessageBox.Show("!! fppid = " + fppid + " は削除されています。確認してください。");
				return;			
			}


			//----------------------
			edtID.Text = fppid;		
			edtName.Text = fppid;		
			// Here any result of 0 or more counts as found, while Delete requires exactly 0.
			ret = EngAPI.M_FPP.get(fppid, ref fpp_info);
			if (ret >= 0) setup_fpp_info(fpp_info);
		}

		//========================================
		private void setup_fpp_info(TFPP_INFO fpp_info)
		{
			// The name box is filled from fppid, not from fpp_info.name, matching how the list
			// shows names.
			edtID.Text = fpp_info.fppid;		
			edtName.Text = fpp_info.fppid;
			dgvDef[2, 0].Value = fpp_info.mdln;
			dgvDef[2, 1].Value = fpp_info.softrev;

			int ccode_count = fpp_info.ccode_count;		

			if (ccode_count > 0)
			{
				for (int n = 0; n < ccode_count; n++)
				{
					string ccode = class_data_lib.ptr_to_string_by_format(fpp_info.ccode_list[n].ccode, fpp_info.ccode_list[n].ccode_fmt);
					// ccode n goes to row 5n+2 and its parameters to the rows after it; for
					// example, ccode index 1 lands in row 7 with parameters in rows 8 to 11.
					dgvDef[2, 5 * n + 2].Value = ccode;

					int para_count = fpp_info.ccode_list[n].para_count;		
					if (para_count > 0)
					{
						for (int m = 0; m < para_count; m++)
						{
							// Each parameter is converted using its own format code and byte size.
							string para = class_data_lib.ptr_to_string_by_format(fpp_info.ccode_list[n].para_list[m].para, fpp_info.ccode_list[n].para_list[m].para_fmt, fpp_info.ccode_list[n].para_list[m].para_size);
							dgvDef[2, 5 * n + 3 + m].Value = para;
						}
					}
				}
			}
		}

		//========================================
		private void btnOK_Click(object sender, EventArgs e)
		{
			// ck_prop checks only the text boxes; set_fpp_info then checks the ID again and
			// reports whether storing succeeded.
			int sts = ck_prop();
			if (sts < 0)
			{
				class_lib.err_beep();
				return;
			}
			set_fpp_info(); // 内部登録
			if (!fpp_set_ok)
			{
				class_lib.err_beep();
				return;
			}

			//--------------------------
			class_dgv.put_str_id_list(dgvList, ref row_list, edtID.Text.Trim(), edtName.Text.Trim(), ref id_count, id_list, name_list); // list表二表示
			class_lib.beep();
			// Tells the menu form that definitions have changed.
			f_menu.set_changed();
		}

		//========================================
		private void set_fpp_info()
		{
			int ret = 0;
			fpp_set_ok = false;
			TFPP_INFO fpp_info = new TFPP_INFO();

			//-- setting fppid
			string fppid = edtID.Text.Trim();
			if (fppid == "" || fppid == "FPP_")
			{
				MessageBox.Show("FPPIDを設定してください。");
				return;
			}

			string name = edtName.Text.Trim();
			if (name == "" || name == "FPP_")
			{
				// A blank or placeholder name falls back to the ID and is written back to the text
				// box.
				edtName.Text = name = fppid;
			}
			string mdln = class_dgv.get_dgv_cell_str(dgvDef, 2, 0);
			string softrev = class_dgv.get_dgv_cell_str(dgvDef, 2, 1);
	
			fpp_info.fppid = fppid;		
			fpp_info.name = name;		
			fpp_info.mdln = mdln;
			fpp_info.softrev = softrev;

			//-- setting ccode
			fpp_info.ccode_list = new TFPP_CCODE[0];

			for (int n = 0; n < MAX_CCODE; n++)
			{
				//-- setting ccode
				string ccode2 = class_dgv.get_dgv_cell_str(dgvDef, 2, 5 * n + 2).Trim();

				// The first blank ccode ends input, so a filled block after an empty one is not
				// stored; with ccode-1 and ccode-3 filled, only ccode-1 is saved.
				if (ccode2 == "")
				{
					break;
				}
				// The array grows by one per ccode, so its length always equals ccode_count.
				Array.Resize(ref fpp_info.ccode_list, (n+1));
				fpp_info.ccode_list[n] = new TFPP_CCODE();

				fpp_info.ccode_list[n].ccode_fmt = HSMS.ICODE_A;
				fpp_info.ccode_list[n].ccode_size = class_str.get_str_byte_length(ccode2);
				// The text is copied as ANSI into COM task memory, with ccode_size taken from the
				// byte length.
				fpp_info.ccode_list[n].ccode = Marshal.StringToCoTaskMemAnsi(ccode2);
				fpp_info.ccode_count++;

				//-- setting para
				fpp_info.ccode_list[n].para_list = new TFPP_PARA[0];
				fpp_info.ccode_list[n].para_count = 0;

				// At most four parameters, matching the four pparam rows per block; the first
				// blank one ends the block.
				for (int m = 0; m < 4; m++)
				{
					string para = class_dgv.get_dgv_cell_str(dgvDef, 2, 5 * n + 3 + m);
					if (para == "" || para == null)
					{
						break;
					}
					Array.Resize(ref fpp_info.ccode_list[n].para_list, (m + 1));
					fpp_info.ccode_list[n].para_list[m] = new TFPP_PARA();
					fpp_info.ccode_list[n].para_list[m].para_fmt = HSMS.ICODE_A;
					fpp_info.ccode_list[n].para_list[m].para_size = class_str.get_str_byte_length(para);
					fpp_info.ccode_list[n].para_list[m].para = Marshal.StringToCoTaskMemAnsi(para);
					fpp_info.ccode_list[n].para_count++;
				}
			}

			//-- setting fpp information
			ret = EngAPI.M_FPP.set(fppid, fpp_info);

			//-- 開放
			fpp_info.Dispose();

			// Only a negative result counts as failure here.
			if (ret < 0)
			{
				MessageBox.Show("FPP情報の設定に失敗しました。");
				return;
			}
			fpp_set_ok = true;
		}

		//========================================
		private int ck_prop()
		{
			int ret = -1;

			//-- setting fppid
			string fppid = edtID.Text.Trim();

			if (fppid == "" || fppid == "FPP_")
			{
				MessageBox.Show("FPPIDを設定してください。");
				return ret;
			}

			string name = edtName.Text.Trim();
			if (name == "")
			{
				MessageBox.Show("PP名を設定してください。");
				return ret;
			}

			// 0 means both text boxes passed; the name is allowed to still read "FPP_".
			ret = 0; //正常

			return ret;
		}

		//========================================
		private void btnReset_Click(object sender, EventArgs e)
		{
			reset_all_fpp_info();
		}

		//========================================
		private void btnCancel_Click(object sender, EventArgs e)
		{
			Close();
		}

		//========================================
		private void setup_dgv_list()
		{
			// Builds 3 columns and ROW_MAX rows using the TR header color.
			class_dgv.dgv_init(dgvList, 3, ROW_MAX, 18, class_const.cl_TR_header);

			for (int n = 0; n < 3; n++)
			{
				dgvList.Columns[n].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
				dgvList.Columns[n].HeaderText = dgv_list_header[n];
				dgvList.Columns[n].Width = dgvList_size[n] * 8;
			}

			init_dgvList();
		}

		//========================================
		private void init_dgvList()
		{
			for (int n = 0; n < dgvList.RowCount; n++)
			{
				dgvList.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
				dgvList.Rows[n].Height = ROW_HEIGHT;
				// Fills the number column with 1-based numbers and blanks both text columns.
				dgvList[0, n].Value = (n + 1).ToString();
				dgvList[1, n].Value = "";
				dgvList[2, n].Value = "";
				dgvList[0, n].Style.BackColor = class_const.cl_number;
				dgvList[1, n].Style.BackColor = class_const.cl_item;
				dgvList[2, n].Style.BackColor = class_const.cl_item;
			}
		}

		//========================================
		private int get_fpp_id_list()
		{
			// Updates the field and also returns the count, which Load assigns again.
			id_count = EngAPI.M_FPP.get_id_list(id_list, MAX_SIZE);
			return id_count;
		}

		//========================================
		private void disp_list()
		{
			// With no IDs the grid keeps whatever it already shows.
			if (id_count > 0)
			{
				init_dgvList();
				for (int n = 0; n < id_count; n++)
				{
					dgvList[0, n].Value = (n + 1).ToString();
					dgvList.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
					dgvList[1, n].Value = id_list[n];
					dgvList[2, n].Value = id_list[n];		// FPP の名前は FPPID (保存もそう書く)
				}
			}
		}

		//========================================
		private void set_change_flag()
		{
			// Same effect as set_changed in OK, written directly to the field.
			f_menu.changed = 1;
		}



		//========================================
		private void setup_dgv_def()
		{
			// 24 rows: mdln and softrev, then four blocks of five (one ccode and four pparam
			// rows), which uses rows 0 to 21.
			class_dgv.dgv_init(dgvDef, 3, 24, 18, class_const.cl_RP_header);

			for (int n = 0; n < 3; n++)
			{
				dgvDef.Columns[n].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
				dgvDef.Columns[n].HeaderText = dgv_def_header[n];
				dgvDef.Columns[n].Width = dgvDef_size[n] * 8;
			}

			init_dgvDef();
		}

		//========================================
		private void init_dgvDef()
		{
			for (int n = 0; n < dgvDef.RowCount; n++)
			{
				dgvDef.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
				dgvDef.Rows[n].Height = ROW_HEIGHT;
				dgvDef[0, n].Value = (n + 1).ToString();
				dgvDef[1, n].Value = "";
				dgvDef[2, n].Value = "";
				dgvDef[0, n].Style.BackColor = class_const.cl_number;
				dgvDef[1, n].Style.BackColor = class_const.cl_item;
				dgvDef[2, n].Style.BackColor = class_const.cl_input;
			}

			dgvDef[1, 0].Value = "mdln";
			dgvDef[1, 1].Value = "softrev";
			for (int n = 0; n < 4; n++)
			{
				// ccode-3, for example, labels row 12, and its pparam-3-1 to pparam-3-4 label rows
				// 13 to 16.
				dgvDef[1, 2 + 5 * n].Value = "ccode-" + (n + 1).ToString();
				for (int m = 0; m < 4; m++)
				{
					dgvDef[1, 3 + 5 * n + m].Value = " pparam-" + (n + 1).ToString() + "-" + (m + 1).ToString();
				}
			}
		}
		//========================================
		private void setup_hint()
		{
			// Tooltips are set here, after the grids have been built.
			this.toolTip1.SetToolTip(this.dgvList, "ID一覧表です。ｾﾙを選択し、編集ﾎﾞﾀﾝをｸﾘｯｸします。ﾀﾞﾌﾞﾙｸﾘｯｸで編集に進むことができます。");
			this.toolTip1.SetToolTip(this.btnRefresh, "ID一覧表を更新します。");
			this.toolTip1.SetToolTip(this.btnDel, "ID一覧表の選択IDを削除します。名前が *** 表示されます。");
			this.toolTip1.SetToolTip(this.btnRestore, "選択位置の、*** 表示の削除したIDを復活させます。");
			this.toolTip1.SetToolTip(this.btnNew, "新規IDを登録します。");
			this.toolTip1.SetToolTip(this.btnEdit, "選択されているｾﾙのIDの編集を行います。右画面に設定情報が表示されます。");
			this.toolTip1.SetToolTip(this.btnOK, "設定したID情報を内部に登録します。");
			this.toolTip1.SetToolTip(this.btnReset, "IDの情報編集画面の設定値をﾘｾｯﾄします。");
			this.toolTip1.SetToolTip(this.btnCancel, "本画面を閉じます。");
		}
	}
}
