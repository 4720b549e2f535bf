/*
 * Shows one of four variable tables in a DataGridView, picked by v_index: the EC, SV and DV tables
 * from EngAPI, or class_V's variables. get_v_list fetches IDs from the matching source, and
 * show_data sizes and styles the grid through DshDgv. disp_data writes one row per variable with
 * its name, ID, format name and value rendered as text. refresh_dgv reruns only disp_data on the
 * IDs fetched earlier.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
//
using CYVADOR;
using DshDgvLib;

namespace PrinoRix {
    class class_dgv_v {

        const int CLM_NAME = 1;
        const int CLM_ID = 2;
        const int CLM_FMT = 3;
        const int CLM_VAL = 4;

        UInt32[] id_list;
        String[] name_list;

        Form caller = null;
        Form f_dgv = null;
        DataGridView dgv = null;
        int v_index = 0;

        /******* DGV 表示パラメータ ***********/
        int MAX_VISIBLE_ROW_COUNT = 40;
        int CHAR_SIZE = 8;
        int ROW_HEIGHT = 16;
        int N_CLM = 5;


        String[] header = { "番号", "名前", "ID", "ﾌｫｰﾏｯﾄ", "  値" };


        DataGridViewContentAlignment[] align_list = {
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft,
													DataGridViewContentAlignment.MiddleRight,
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft
													};
        int[] clm_size = { 5, 28, 6, 6, 48 };

        int v_count = 0;

        DshDgv class_dgv = new DshDgv();
        string[] title = { "EC - 装置定数一覧表", "SV - 装置状態変数一覧表",
						   "DVVAL - 装置データ変数一覧表",
						   "V  - 装置変数" };

        public class_dgv_v(Form caller, Form f_dgv, DataGridView dgv, int v_index) {

            this.caller = caller;
            this.f_dgv = f_dgv;
            this.dgv = dgv;
            this.v_index = v_index;
        }//--------------------

        public void show_data() {

            // v_index must be 0 to 3; title has four entries, so any other value throws
            // IndexOutOfRangeException here before any data is read.
            f_dgv.Text = title[v_index];

            get_v_list();

            // One row per variable, with one row kept for the placeholder when there are none.
            int lines = v_count;
            if (v_count <= 0) {
                lines = 1;
            }
            /*---------------------------------------------------------
			 * 初期化　列数　行数　文字サイズ　行高　行表示数
			 --------------------------------------------------------*/
            class_dgv.InitSet(dgv, N_CLM, lines, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT);
            /*------DGVを開けるだけ開ける（縦長になると画面が消える抑止）-----------	*/
            class_dgv.SetHeaderColumnSize(clm_size, header);
            class_dgv.SetColumnAlignment(align_list);
            class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR);

            class_dgv.SetColor(Color.White, Color.Black);

            class_dgv.Draw();
            /*--------------------------------------------------------*/
            disp_data();
            // Here the form is fitted before column 0 is coloured, the reverse of the order in the
            // other grid classes.
            adjust_form_size();
            class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black);
        }

		void disp_data()
		{
            if (v_count == 0)
            {
                class_dgv.PutCellData(0 , 0 , "---");
            }
            else
            {
                TV_INFO tv_info = null;
                String[] data = new string[N_CLM];

                for (int i = 0 ; i < v_count ; i++)
                {
                    // Each variable is opened by ID to get its current name, format and value, and
                    // the value pointer is turned into text by its format before the TV_INFO is
                    // disposed. The grid row equals i because every variable takes exactly one
                    // row.
                    tv_info = new TV_INFO(id_list[i]);
                    data[0] = (i + 1).ToString();
                    data[CLM_NAME] = tv_info.name;
                    data[CLM_ID] = tv_info.vid.ToString();
                    //--------------
                    data[CLM_FMT] = HSMS.get_ic_name(tv_info.format);
                    data[CLM_VAL] = class_dsh_lib.ptr_to_string_by_format(tv_info.value, tv_info.format);
                    class_dgv.PutRowData(i , data);
                    tv_info.Dispose();
                }
            }
		}

		void adjust_form_size()
		{
			class_dgv.AdjustFormSize(f_dgv , 2 , 0 , true , false);
		}
		/*------------------------------------
		 * 表示対象エンティティのidと名前を集めたリストを作る。
		 * v_index : 0=EC 1=SV 2=DVVAL 3=V
		 ----------------------*/
		int get_v_list()
		{
			// Each case reads the count first and allocates and fills the arrays only when it is
			// positive; with v_count 0, disp_data shows the placeholder.
			switch (v_index)
			{
				case 0:
					v_count = EngAPI.M_EC.id_count;
					if (v_count > 0)
					{
						id_list = new UInt32[v_count];
						name_list = new string[v_count];
						EngAPI.M_EC.get_id_name_list(id_list , name_list , v_count);
					}
					break;
				case 1:
					v_count = EngAPI.M_SV.id_count;
					if (v_count > 0)
					{
						id_list = new UInt32[v_count];
						name_list = new string[v_count];
						EngAPI.M_SV.get_id_name_list(id_list , name_list , v_count);
					}
					break;
				case 2:
					v_count = EngAPI.M_DV.id_count;
					if (v_count > 0)
					{
						id_list = new UInt32[v_count];
						name_list = new string[v_count];
						EngAPI.M_DV.get_id_name_list(id_list , name_list , v_count);
					}
					break;
				case 3:
					v_count = class_V.id_count;
					if (v_count > 0)
					{
						id_list = new UInt32[v_count];
						name_list = new string[v_count];
						class_V.get_id_name_list(id_list , name_list , v_count);
					}
					break;
			}// end of switch
			return v_count;
		}

		public void refresh_dgv()
		{
			// Reuses the ID list from the last show_data, so values are re-read for the same
			// variables, but new or removed ones are not picked up.
			class_dgv.ClearAllData();
			disp_data();

		}

    }
}
