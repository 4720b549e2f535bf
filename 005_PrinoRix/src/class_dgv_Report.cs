/*
 * Lists the reports from EngAPI.M_RP in a DataGridView with each report's name and RPID, and its
 * linked variables one per row with their order, name and VID. show_data counts rows by opening
 * every report, sets up the grid through DshDgv and fills it through disp_data. refresh_dgv
 * refills the same grid from the RPIDs fetched then. Each report is read through a TRP_INFO that
 * is disposed once its rows are written.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using CYVADOR;
using DshDgvLib;

namespace PrinoRix {
    class class_dgv_Report {

        /// <summary>
        /// Column indexes; column 0 holds the 1-based report number, which counts reports rather
        /// than grid rows.
        /// </summary>
        const int CLM_NAME = 1;
        const int CLM_ID = 2;
        const int CLM_ORDER = 3;
        const int CLM_VNAME = 4;
        const int CLM_VID = 5;


        UInt32[] id_list;
        String[] name_list;
        TRP_INFO rp_class;
        Form caller = null;
        Form f_dgv = null;
        DataGridView dgv = null;
        int v_index = 0;

        /******* DGV 表示パラメータ ***********/
        int MAX_VISIBLE_ROW_COUNT = 40;
        int CHAR_SIZE = 8;
        int ROW_HEIGHT = 16;
        int N_CLM = 6;

        String[] header = { "番号", "名前", "ID", "順位", "Link VName", "VID" };

        DataGridViewContentAlignment[] align_list = {
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft,
													DataGridViewContentAlignment.MiddleRight,
													DataGridViewContentAlignment.MiddleCenter,
													DataGridViewContentAlignment.MiddleLeft,
													DataGridViewContentAlignment.MiddleRight
													};
        int[] clm_size = { 5, 28, 6, 6, 28, 6 };

        int id_count = 0;

        DshDgv class_dgv = new DshDgv();
        string title = "Report - レポート情報一覧表";

        public class_dgv_Report(Form caller, Form f_dgv, DataGridView dgv, int v_index) {

            this.caller = caller;
            this.f_dgv = f_dgv;
            this.dgv = dgv;
            this.v_index = v_index;
        }//-------------------

        public void show_data() {

            f_dgv.Text = title;
            get_id_list();
            int lines = id_count; // v_countがあるので別に計算する
            if (id_count <= 0) {
                lines = 1;      // id_count=0
            } else {
                // A report with v_count variables spans v_count rows, and at least one. For
                // reports with 2 and 4 variables: 2 + 1 + 3 = 6 rows.
                for (int i = 0; i < id_count; i++) {
                    rp_class = new TRP_INFO(id_list[i]);
                    if (rp_class.v_count > 1)
                        lines += (rp_class.v_count - 1);
                    rp_class.Dispose();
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

                // N is the grid row; it moves ahead of i for every report with more than one
                // variable.
                int N = 0;
                for (int i = 0; i < id_count; i++) {
                    rp_class = new TRP_INFO(id_list[i]);
                    data[0] = (i + 1).ToString();
                    data[CLM_NAME] = rp_class.name;
                    data[CLM_ID] = rp_class.rpid.ToString();
                    int rpn = rp_class.v_count;
                    int x1;
                    // The reused row array has its three variable columns blanked, so a report
                    // without variables does not show the previous report's values.
                    if (rp_class.v_count == 0) {
                        data[CLM_ORDER] = "";
                        data[CLM_VNAME] = "";
                        data[CLM_VID] = "";
                        class_dgv.PutRowData(N, data);
                        N++;    // dgv line No
                    } else {
                        x1 = 0;     // v 順位
                        for (; x1 < rpn; x1++) {
                            // The first variable goes on the report's own row with the full row
                            // data; later ones fill only order, name and VID on the next rows.
                            // vname_list and vid_list are read at the same index, so both must
                            // hold v_count entries.
                            if (x1 == 0) {
                                data[CLM_ORDER] = x1.ToString();
                                data[CLM_VNAME] = rp_class.vname_list[x1];
                                data[CLM_VID] = rp_class.vid_list[x1].ToString();
                                class_dgv.PutRowData(N, data);
                            } else {
                                class_dgv.PutCellData(CLM_ORDER, N, x1.ToString());
                                class_dgv.PutCellData(CLM_VNAME, N, rp_class.vname_list[x1]);
                                class_dgv.PutCellData(CLM_VID, N, rp_class.vid_list[x1].ToString());
                            }
                            
                            N++;    // dgv line No
                            
                        }//------------------------
                        
                    }

                    rp_class.Dispose();
                }

            }
        }
        void adjust_form_size() {
            class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
        }


        int get_id_list() {

            // With a count of 0, no arrays are allocated and disp_data writes only the "---"
            // placeholder.
            id_count = EngAPI.M_RP.id_count;
            if (id_count > 0) {
                id_list = new UInt32[id_count];
                name_list = new String[id_count];

                EngAPI.M_RP.get_id_name_list(id_list, name_list, id_count);
            }
            return id_count;
        }


        public void refresh_dgv() {
            // Refills from the RPIDs of the last show_data without re-counting or resizing, so
            // show_data must have run first.
            class_dgv.ClearAllData();
            disp_data();
        }

    }
}
