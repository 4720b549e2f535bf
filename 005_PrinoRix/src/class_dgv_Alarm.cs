/*
 * Fills a DataGridView with the alarm table from EngAPI.M_AL: one row per alarm with its index,
 * name, ALID, enabled mark, ALCD and ALTX. show_data fetches the ID list, sizes and styles the
 * grid through DshDgv, and fills it. refresh_dgv refills the same grid from the IDs fetched then.
 * Each alarm is looked up by ALID through a TAL_INFO that is disposed once its row is written.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using CYVADOR;
using DshDgvLib;

namespace PrinoRix {
    class class_dgv_Alarm {

        /// <summary>
        /// Column indexes into the row array; column 0 holds the 1-based row number.
        /// </summary>
        const int CLM_NAME = 1;
        const int CLM_ID = 2;
        const int CLM_ALED = 3;
        const int CLM_ALCD = 4;
        const int CLM_ALTX = 5;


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
        int N_CLM = 6;

        String[] header = { "番号", "名前", "ID", "ALED", "ALCD", "ALTX" };

        DataGridViewContentAlignment[] align_list = {
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft,
													DataGridViewContentAlignment.MiddleRight,
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleRight,
													DataGridViewContentAlignment.MiddleLeft
													};
        /// <summary>
        /// Widths for the six columns, in the same order as header and align_list, so all three
        /// stay in step with N_CLM.
        /// </summary>
        int[] clm_size = { 5, 28, 6, 6, 6, 50 };

        int id_count = 0;
        TAL_INFO al_class = new TAL_INFO();

        DshDgv class_dgv = new DshDgv();
        string title = "Alarm - アラーム情報一覧表";

        public class_dgv_Alarm(Form caller, Form f_dgv, DataGridView dgv, int v_index) {

            this.caller = caller;
            this.f_dgv = f_dgv;
            this.dgv = dgv;
            this.v_index = v_index;
        }//-------------------

        public void show_data() {

            f_dgv.Text = title;
            get_id_list();
            int lines = id_count;
            // An empty alarm table still gets one row, so disp_data has a cell for the "---"
            // placeholder.
            if (id_count <= 0) {
                lines = 1;      // id_count=0
            }
            /*---------------------------------------------------------
			 * 初期化　列数　行数　文字サイズ　行高　行表示数
			 ---------------------------------------------------------*/
            class_dgv.InitSet(dgv, N_CLM, lines, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT);
            /*------DGVを開けるだけ開ける-----------------------------	*/
            class_dgv.SetHeaderColumnSize(clm_size, header);
            class_dgv.SetColumnAlignment(align_list);
            class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR);
            class_dgv.SetColor(Color.White, Color.Black);

            // The setup order matters: InitSet fixes rows and columns before headers, alignment
            // and colours are applied, and the grid is drawn. Then the rows are filled, column 0
            // is recoloured and the form is fitted to the grid.
            class_dgv.Draw();
            /*--------------------------------------------------------*/
            disp_data();
            class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black);
            adjust_form_size();
        }

        void disp_data() {
            if (id_count == 0) {
                class_dgv.PutCellData(0, 0, "---");
            } else {
                String[] data = new string[N_CLM];

                // Grid row counter; it equals i here because each alarm takes exactly one row.
                int N = 0;
				for (int i=0;i< id_count; i ++)
				{
					al_class = new TAL_INFO(id_list[i]);

					data[0] = (i + 1).ToString();
                    data[CLM_NAME] = al_class.name;
					data[CLM_ID] = al_class.alid.ToString();
					// Only enabled == 1 shows "o"; every other value shows "x".
					if (al_class.enabled == 1)
					{
						data[CLM_ALED] = "o";
					} 
					else
					{
						data[CLM_ALED] = "x";
					}

					data[CLM_ALCD] = al_class.alcd.ToString();
					data[CLM_ALTX] = al_class.altx;
                    class_dgv.PutRowData(N, data);
					N++;	// dgv line No

					al_class.Dispose();
				}//	-----------------

			}//--------------
		}

        void adjust_form_size() {
            class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
        }


        /*---------------------------------
		 * alid と名前のリストを取得する
		 ---------------------------------*/
        int get_id_list() {

            // When the count is 0, no arrays are allocated and disp_data shows only the
            // placeholder.
            id_count = EngAPI.M_AL.id_count;
            if (id_count > 0) {
                id_list = new UInt32[id_count];
                name_list = new String[id_count];

                EngAPI.M_AL.get_id_list(id_list, id_count);
                EngAPI.M_AL.get_name_list(name_list, id_count);
            }
            return id_count;
        }


        public void refresh_dgv() {
            // Reuses id_list and id_count from the last show_data. It neither re-reads the ID list
            // nor resizes the grid, so show_data must have run first.
            class_dgv.ClearAllData();
            disp_data();
        }

    }//----- end of class
}
