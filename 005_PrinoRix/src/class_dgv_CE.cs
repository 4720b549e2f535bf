/*
 * Lists the collection events from EngAPI.M_CE in a DataGridView: name, CEID, enabled mark and the
 * reports linked to each CE, one report per grid row. Because a CE with several reports spans
 * several rows, show_data first counts rows by opening each CE, then sets up the grid through
 * DshDgv and lets disp_data fill it. refresh_dgv refills the same grid from the CEIDs that
 * show_data fetched.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using CYVADOR;
using DshDgvLib;


namespace PrinoRix {
    class class_dgv_CE {

        /// <summary>
        /// Column indexes; column 0 holds the 1-based CE number, which counts CEs rather than grid
        /// rows.
        /// </summary>
        const int CLM_NAME = 1;
        const int CLM_ID = 2;
        const int CLM_CEED = 3;
        const int CLM_ORDER = 4;
        const int CLM_REPORT = 5;


        UInt32[] id_list;
        String[] name_list;
        TCE_INFO ce_class;
        Form caller = null;
        Form f_dgv = null;
        DataGridView dgv = null;
        int v_index = 0;

        /******* DGV 表示パラメータ ***********/
        int MAX_VISIBLE_ROW_COUNT = 40;
        int CHAR_SIZE = 8;
        int ROW_HEIGHT = 16;
        int N_CLM = 6;

        String[] header = { "番号", "名前", "ID", "CEED", "順位", "Link Report" };

        DataGridViewContentAlignment[] align_list = {
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft,
													DataGridViewContentAlignment.MiddleRight,
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft
													};
        int[] clm_size = { 5, 28, 6, 6, 6, 28 };

        int id_count = 0;


        DshDgv class_dgv = new DshDgv();
        string title = "CE - 収集イベント一覧表";

        public class_dgv_CE(Form caller, Form f_dgv, DataGridView dgv, int v_index) {

            this.caller = caller;
            this.f_dgv = f_dgv;
            this.dgv = dgv;
            this.v_index = v_index;
        }//-------------------

        public void show_data() {

            f_dgv.Text = title;
            get_id_list();
            int lines = id_count; // rpcountがあるので別に計算する
            if (id_count <= 0) {
                lines = 1;      // id_count=0
            } else {
                // Each CE adds rp_count - 1 rows beyond its own; CEs with 0 or 1 report take one
                // row. For CEs with 0, 1 and 3 reports: 3 + 0 + 0 + 2 = 5 rows.
                for (int i = 0; i < id_count; i++) {
                    ce_class = new TCE_INFO(id_list[i]);
                    if (ce_class.rp_count > 1)
                        lines += (ce_class.rp_count - 1);
                    ce_class.Dispose();
                }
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

                // N is the grid row; it runs ahead of i whenever a CE has more than one report.
                int N = 0;
                for (int i = 0; i < id_count; i++) {
                    ce_class = new TCE_INFO(id_list[i]);
                    data[0] = (i + 1).ToString();
                    data[CLM_NAME] = ce_class.name;
                    data[CLM_ID] = ce_class.ceid.ToString();
                    if (ce_class.enabled)
                        data[CLM_CEED] = "o";
                    else
                        data[CLM_CEED] = "x";
                    int rpn = ce_class.rp_count;
                    int x1;
                    // The row array is reused across CEs, so both report columns are blanked here
                    // to keep the previous CE's values out of this row.
                    if (ce_class.rp_count == 0) {
                        data[CLM_ORDER] = "";
                        data[CLM_REPORT] = "";
                        class_dgv.PutRowData(N, data);
                        N++;    // dgv line No
                    } else {
                        x1 = 0;     // rp 順位
                        for (; x1 < rpn; x1++) {
                            // The first report shares the CE's row. Later reports write only the
                            // order and report cells of the following rows, which leaves number,
                            // name, ID and CEED blank there. Order numbering starts at 0.
                            if (x1 == 0) {
                                data[CLM_ORDER] = x1.ToString();
                                data[CLM_REPORT] = ce_class.rpname_list[x1];
                                class_dgv.PutRowData(N, data);
                            } else {
                                class_dgv.PutCellData(CLM_ORDER, N, x1.ToString());
                                class_dgv.PutCellData(CLM_REPORT, N, ce_class.rpname_list[x1]);
                            }
                            
                            N++;    // dgv line No
                            
                        }//------------------------
                        
                    }

                    ce_class.Dispose();
                }

            }
        }
        void adjust_form_size() {
            class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
        }


        int get_id_list() {

            id_count = EngAPI.M_CE.id_count;
            if (id_count > 0) {
                id_list = new UInt32[id_count];
                name_list = new String[id_count];

                // When the count is 0, no arrays are allocated and only the placeholder row is
                // shown.
                EngAPI.M_CE.get_id_name_list(id_list, name_list, id_count);
            }
            return id_count;
        }


        public void refresh_dgv() {
            // Reuses the CEIDs from the last show_data. It does not re-count rows or resize the
            // grid, so show_data must run first.
            class_dgv.ClearAllData();
            disp_data();
        }

    }
}
