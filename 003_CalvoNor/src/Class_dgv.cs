/*
 * Helpers that set up DataGridView controls and keep them in step with caller-owned arrays.
 * dgv_init fixes the grid size, header colour and sorting. get_dgv_cell_str reads a cell as text.
 * put_bin_id_list and put_str_id_list keep parallel id and name arrays and mirror each entry into
 * grid columns 1 and 2, on the row whose index equals its array slot. setup_dgv_cb turns one cell
 * into a combo box.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace CalvoNor
{
    class class_dgv
    {
        public const DataGridViewContentAlignment ALIGN_CENTER = DataGridViewContentAlignment.MiddleCenter;
        public const DataGridViewContentAlignment ALIGN_LEFT = DataGridViewContentAlignment.MiddleLeft;
        public const DataGridViewContentAlignment ALIGN_RIGHT = DataGridViewContentAlignment.MiddleRight;

        /// <summary>
        /// Fifteen entries, matching the count that setup_v_format_on_dgv_cb passes.
        /// </summary>
        static string[] fmt_str_list = 
        {
            "L", "B", "Boolean", "A","J","I1", "I2", "I4", "I8", "U1", "U2", "U4", "U8", "F4", "F8"
        };

        public static void dgv_init(
            DataGridView dgv,
            int clm_count,
            int row_count,
            int row_height,
            System.Drawing.Color cl_hbg)
        {
            dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing;
            dgv.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing;
            dgv.AllowUserToResizeRows = false;

            dgv.ColumnCount = clm_count;
            // ColumnCount is assigned first so that Columns[i] exists for every index in the loop
            // below. The header is two pixels taller than a row, so a row_height of 20 gives a
            // 22-pixel header.
            dgv.ColumnHeadersHeight = row_height + 2;
            dgv.RowCount = row_count;
            dgv.EnableHeadersVisualStyles = false;
            dgv.ColumnHeadersDefaultCellStyle.BackColor = cl_hbg;
            dgv.MultiSelect = false;

            // Keeps rows in fill order, because the list helpers write each entry to the row whose
            // index equals its array slot.
            for (int i = 0; i < clm_count; i++)
                dgv.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
        }

        public static string get_dgv_cell_str(DataGridView dgv, int c, int r)
        {
            // An empty cell yields "" instead of throwing on the null Value.
            if (dgv[c, r].Value == null)
                return "";

            return dgv[c, r].Value.ToString();
        }

        /// <summary>
        /// Searches id_list linearly for the numeric id. A match replaces only the name; a new id
        /// is appended at id_count and the count grows. Example: with ids {10,20,30} and count 3,
        /// "20" updates row 1 and the count stays 3, while "40" fills slot and row 3 and the count
        /// becomes 4. The caller must size the arrays and grid rows beyond id_count.
        /// </summary>
        public static void put_bin_id_list(
            DataGridView dgvList,
            ref int row_list,
            string id,
            string name,
            ref int id_count,
            uint[] id_list,
            string[] name_list)
        {
            int index;
            uint u_id;
            int n;

            index = -1;

            // Convert.ToInt32 throws on non-numeric text or values above int.MaxValue. The cast
            // turns "-1" into 4294967295, and "007" matches an existing 7.
            u_id = (UInt32)Convert.ToInt32(id);
            for (n = 0; n < id_count; n ++)
            {
                if (u_id == id_list[n])
                {
                    index = n;
                    break;
                }
            }

            if (index == -1)
            {
                index = id_count;
                id_list[id_count] = u_id;
                name_list[id_count++] = name;
            }

            else
            {
                name_list[index] = name;
            }

            // The grid shows the id text as typed, not the parsed number.
            dgvList[1, index].Value = id;
            dgvList[2, index].Value = name;
            dgvList[1, index].Selected = true;
            // row_list reports the row that was written, whether it was added or updated.
            row_list = index;
        }

        public static void put_str_id_list(
            DataGridView dgvList,
            ref int row_list,
            string id,
            string name,
            ref int id_count,
            string[] id_list,
            string[] name_list)
        {
            int index;
            int n;

            index = -1;
            // String == is ordinal and case-sensitive, so "a" and "A" become separate entries.
            for (n = 0; n < id_count; n++)
            {
                if (id == id_list[n])
                {
                    index = n;
                    break;
                }
            }

            if (index == -1)
            {
                index = id_count;
                id_list[id_count] = id;
                name_list[id_count++] = name;
            }

            else
            {
                name_list[index] = name;
            }

            dgvList[1, index].Value = id;
            dgvList[2, index].Value = name;
            dgvList[1, index].Selected = true;
            row_list = index;
        }

        public static void setup_v_format_on_dgv_cb(DataGridView dgv, int clm, int row)
        {
            setup_dgv_cb(dgv, clm, row, fmt_str_list, 15);
        }

        public static void setup_dgv_cb(
            DataGridView dgv,
            int clm,
            int row,
            string[] str_list,
            int n)
        {
            // Clears ReadOnly on the whole grid, not just this cell, so the combo box can be
            // edited.
            dgv.ReadOnly = false;
            dgv[clm, row] = new DataGridViewComboBoxCell();
            dgv[clm, row].ReadOnly = false;

            // Adds n items from str_list, so n must not exceed its length. With n of 0 the cell
            // gets no items and keeps the default alignment and colour.
            for (int i = 0; i < n; i++)
            {
                ((DataGridViewComboBoxCell)dgv[clm, row]).Items.Add(str_list[i]);
                ((DataGridViewComboBoxCell)dgv[clm, row]).Style.Alignment =
                    DataGridViewContentAlignment.MiddleLeft;
                ((DataGridViewComboBoxCell)dgv[clm, row]).Style.BackColor =
                    class_const.cl_input;
            }
        }
    }
}
