// Stands in for the grid helper library DshDgvLib (DshDgvLib64.dll), which is not in the tree.
// Only the members class_dgv_*.cs and formDgv.cs call, written from those callers.
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Windows.Forms;

namespace DshDgvLib
{
    /// <summary>
    /// Fills a DataGridView with a fixed number of text columns and rows (column, row order as the
    /// callers pass them).
    /// </summary>
    public class DshDgv
    {
        DataGridView dgv;
        int n_clm, n_row, char_size, row_height, max_visible_row;
        Color back_color = Color.White, fore_color = Color.Black;

        public void InitSet(DataGridView dgv, int n_clm, int n_row, int char_size, int row_height, int max_visible_row)
        {
            this.dgv = dgv;
            this.n_clm = n_clm;
            this.n_row = n_row;
            this.char_size = char_size;
            this.row_height = row_height;
            this.max_visible_row = max_visible_row;
            dgv.Columns.Clear();
            dgv.ColumnCount = n_clm;
            dgv.RowHeadersVisible = false;
            dgv.AllowUserToAddRows = false;
            dgv.ReadOnly = true;
        }

        // clm_size is in characters; each column gets clm_size * char_size pixels.
        public void SetHeaderColumnSize(int[] clm_size, string[] header)
        {
            for (int i = 0; i < n_clm; i++)
            {
                dgv.Columns[i].HeaderText = header[i];
                dgv.Columns[i].Width = clm_size[i] * char_size;
                dgv.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
            }
        }

        public void SetColumnAlignment(DataGridViewContentAlignment[] align_list)
        {
            for (int i = 0; i < n_clm; i++) dgv.Columns[i].DefaultCellStyle.Alignment = align_list[i];
        }

        public void SetColumnHeaderBackColor(Color c)
        {
            dgv.EnableHeadersVisualStyles = false;
            dgv.ColumnHeadersDefaultCellStyle.BackColor = c;
        }

        public void SetColor(Color back, Color fore)
        {
            back_color = back;
            fore_color = fore;
        }

        // Creates the rows set by InitSet, empty, in the colours set by SetColor.
        public void Draw()
        {
            dgv.Rows.Clear();
            if (n_row > 0) dgv.Rows.Add(n_row);
            dgv.DefaultCellStyle.BackColor = back_color;
            dgv.DefaultCellStyle.ForeColor = fore_color;
            foreach (DataGridViewRow r in dgv.Rows) r.Height = row_height;
        }

        public void SetColumnColor(int clm, Color back, Color fore)
        {
            dgv.Columns[clm].DefaultCellStyle.BackColor = back;
            dgv.Columns[clm].DefaultCellStyle.ForeColor = fore;
        }

        public void PutCellData(int clm, int row, string data)
        {
            dgv.Rows[row].Cells[clm].Value = data;
        }

        public void PutRowData(int row, string[] data)
        {
            for (int i = 0; i < n_clm; i++) dgv.Rows[row].Cells[i].Value = data[i];
        }

        public void ClearAllData()
        {
            foreach (DataGridViewRow r in dgv.Rows)
                foreach (DataGridViewCell c in r.Cells) c.Value = null;
        }

        // Sizes the grid to its columns and up to max_visible_row rows, and the form around it
        // (margin pixels on each side); fit_width / fit_height choose which sides of the form follow.
        public void AdjustFormSize(Form f, int margin, int top_margin, bool fit_width, bool fit_height)
        {
            int w = 0;
            foreach (DataGridViewColumn c in dgv.Columns) w += c.Width;
            dgv.Width = w + margin + SystemInformation.VerticalScrollBarWidth;
            dgv.Height = dgv.ColumnHeadersHeight + Math.Min(n_row, max_visible_row) * row_height + margin;
            dgv.Left = margin;
            if (fit_width) f.ClientSize = new Size(dgv.Right + margin, f.ClientSize.Height);
            if (fit_height) f.ClientSize = new Size(f.ClientSize.Width, dgv.Bottom + top_margin + margin);
        }
    }

    /// <summary>
    /// Writes a grid to an HTML table and shows it.
    /// </summary>
    public class DshDgvHtml
    {
        // Asks for the file to write, offering fname; "" when the user cancels.
        public static string InputHtmFileName(string fname)
        {
            using (SaveFileDialog dlg = new SaveFileDialog())
            {
                dlg.FileName = fname;
                dlg.Filter = "HTML (*.html)|*.html|All (*.*)|*.*";
                return dlg.ShowDialog() == DialogResult.OK ? dlg.FileName : "";
            }
        }

        // hdr is the heading line of the table.
        public static void MakeHtmlFile(DataGridView dgv, string fname, string hdr)
        {
            using (StreamWriter w = new StreamWriter(fname, false, System.Text.Encoding.UTF8))
            {
                w.WriteLine("<html><head><meta charset=\"utf-8\"><title>" + enc(hdr) + "</title></head><body>");
                w.WriteLine("<h3>" + enc(hdr) + "</h3><table border=\"1\" cellspacing=\"0\"><tr>");
                foreach (DataGridViewColumn c in dgv.Columns) w.Write("<th>" + enc(c.HeaderText) + "</th>");
                w.WriteLine("</tr>");
                foreach (DataGridViewRow r in dgv.Rows)
                {
                    w.Write("<tr>");
                    foreach (DataGridViewCell c in r.Cells) w.Write("<td>" + enc(c.Value == null ? "" : c.Value.ToString()) + "</td>");
                    w.WriteLine("</tr>");
                }
                w.WriteLine("</table></body></html>");
            }
        }

        public static void ShowHtml(string fname)
        {
            Process.Start(fname);
        }

        static string enc(string s)
        {
            return WebUtility.HtmlEncode(s);
        }
    }
}
