/*
 * Keeps one reply code per listed message in the static ack_list, so other code can read it
 * through get_ack_data whether or not the form is open. On load, the table is read from
 * ack_list.txt and pushed into the combo boxes. The set button copies the combo indices back into
 * the table, and closing the form writes the table to the file. Each stored value is the combo's
 * SelectedIndex, so 0 is the first entry, and for the S16 boxes 0 and 1 are False and True.
 */
using System;
using System.Windows.Forms;

namespace PrinoRix
{
    public partial class formAckSet : Form
    {
        /// <summary>
        /// Sized 32, but only slots 0 to 28 (the ACK_ constants) are written, saved or restored, so
        /// 29 to 31 stay 0. Because it is static, the values outlive each form instance and are
        /// shared with every caller of get_ack_data.
        /// </summary>
        static int[] ack_list = new int[32];

        /// <summary>
        /// Slot numbers in ack_list. They are not in message order: S3F35, S14F19 and S14F21 take
        /// 26 to 28. ACK_S14F21, as the highest slot, is the loop bound in save and restore, so a
        /// new slot above 28 also needs those loops changed.
        /// </summary>
        public const int ACK_S1F15 = 0;
        public const int ACK_S1F17 = 1;
        public const int ACK_S2F23 = 2;
        public const int ACK_S2F41 = 3;
        public const int ACK_S2F43 = 4;
        public const int ACK_S2F45 = 5;
        public const int ACK_S2F49 = 6;
        public const int ACK_S3F17 = 7;
        public const int ACK_S3F23 = 8;
        public const int ACK_S3F25 = 9;
        public const int ACK_S3F27 = 10;
        public const int ACK_S7F1  = 11;
        public const int ACK_S7F3  = 12;
        public const int ACK_S7F23 = 13;
        public const int ACK_S10F3 = 14;
        public const int ACK_S10F5 = 15;
        public const int ACK_S14F9 = 16;
        public const int ACK_S14F11 = 17;
        public const int ACK_S15F3 = 18;
        public const int ACK_S15F5 = 19;
        public const int ACK_S15F13 = 20;
        public const int ACK_S16F5 = 21;
        public const int ACK_S16F11 = 22;
        public const int ACK_S16F15 = 23;
        public const int ACK_S16F17 = 24;
        public const int ACK_S16F27 = 25;
        public const int ACK_S3F35 = 26;
        public const int ACK_S14F19 = 27;
        public const int ACK_S14F21 = 28;

        public formAckSet()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Places the form at the top of the screen against the main form's right edge.
        /// restore_ack_list must run before set_restore_data, or the combos would show the table as
        /// it was rather than the file's contents.
        /// </summary>
        private void formAckSet_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;
            restore_ack_list();
            set_restore_data();
        }

        /// <summary>
        /// Resetting only the combos would leave ack_list unchanged, so the defaults are committed
        /// at once by running the set handler.
        /// </summary>
        private void btnDefault_Click(object sender, EventArgs e)
        {
            set_default();
            btnSet_Click(sender, e);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Saves ack_list, not the combos, so choices not applied with the set button are lost. It
        /// then clears class_formid.fAckSet, re-enables formMain.fm.btnAck and resets the FX_ACKSET
        /// form info.
        /// </summary>
        private void formAckSet_FormClosing(object sender, FormClosingEventArgs e)
        {
            save_ack_list();
            class_formid.fAckSet = null;
            formMain.fm.btnAck.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_ACKSET);
        }

        /// <summary>
        /// Copies each combo's SelectedIndex into its slot. A combo with no selection stores -1.
        /// </summary>
        private void btnSet_Click(object sender, EventArgs e)
        {
            ack_list[ACK_S1F15] = cbS1F15.SelectedIndex;
            ack_list[ACK_S1F17] = cbS1F17.SelectedIndex;
            ack_list[ACK_S2F23] = cbS2F23.SelectedIndex;
            ack_list[ACK_S2F41] = cbS2F41.SelectedIndex;
            ack_list[ACK_S2F43] = cbS2F43.SelectedIndex;
            ack_list[ACK_S2F45] = cbS2F45.SelectedIndex;
            ack_list[ACK_S2F49] = cbS2F49.SelectedIndex;
            ack_list[ACK_S3F17] = cbS3F17.SelectedIndex;
            ack_list[ACK_S3F23] = cbS3F23.SelectedIndex;
            ack_list[ACK_S3F25] = cbS3F25.SelectedIndex;
            ack_list[ACK_S3F27] = cbS3F27.SelectedIndex;
            ack_list[ACK_S3F35] = cbS3F35.SelectedIndex;
            ack_list[ACK_S7F1]  = cbS7F1.SelectedIndex;
            ack_list[ACK_S7F3]  = cbS7F3.SelectedIndex;
            ack_list[ACK_S7F23] = cbS7F23.SelectedIndex;
            ack_list[ACK_S10F3] = cbS10F3.SelectedIndex;
            ack_list[ACK_S10F5] = cbS10F5.SelectedIndex;
            ack_list[ACK_S14F9] = cbS14F9.SelectedIndex;
            ack_list[ACK_S14F11] = cbS14F11.SelectedIndex;
            ack_list[ACK_S14F19] = cbS14F19.SelectedIndex;
            ack_list[ACK_S14F21] = cbS14F21.SelectedIndex;

            ack_list[ACK_S15F3] = cbS15F3.SelectedIndex;
            ack_list[ACK_S15F5] = cbS15F5.SelectedIndex;
            ack_list[ACK_S15F13] = cbS15F13.SelectedIndex;
            ack_list[ACK_S16F5] = cbS16F5.SelectedIndex;
            ack_list[ACK_S16F11] = cbS16F11.SelectedIndex;
            ack_list[ACK_S16F15] = cbS16F15.SelectedIndex;
            ack_list[ACK_S16F17] = cbS16F17.SelectedIndex;
            ack_list[ACK_S16F27] = cbS16F27.SelectedIndex;
        }

        /// <summary>
        /// Same values as restore_ack_list uses when no file exists: index 0 everywhere, and index
        /// 1 (True) for the five S16 boxes.
        /// </summary>
        private void set_default()
        {
            cbS1F15.SelectedIndex = 0;
            cbS1F17.SelectedIndex = 0;
            cbS2F23.SelectedIndex = 0;
            cbS2F41.SelectedIndex = 0;
            cbS2F43.SelectedIndex = 0;
            cbS2F45.SelectedIndex = 0;
            cbS2F49.SelectedIndex = 0;
            cbS3F17.SelectedIndex = 0;
            cbS3F23.SelectedIndex = 0;
            cbS3F25.SelectedIndex = 0;
            cbS3F27.SelectedIndex = 0;
            cbS3F35.SelectedIndex = 0;
            cbS7F1.SelectedIndex  = 0;
            cbS7F3.SelectedIndex  = 0;
            cbS7F23.SelectedIndex = 0;
            cbS10F3.SelectedIndex = 0;
            cbS10F5.SelectedIndex = 0;
            cbS14F9.SelectedIndex = 0;
            cbS14F11.SelectedIndex = 0;
            cbS14F19.SelectedIndex = 0;
            cbS14F21.SelectedIndex = 0;
            cbS15F3.SelectedIndex = 0;
            cbS15F5.SelectedIndex = 0;
            cbS15F13.SelectedIndex = 0;
            cbS16F5.SelectedIndex = 1;
            cbS16F11.SelectedIndex = 1;
            cbS16F15.SelectedIndex = 1;
            cbS16F17.SelectedIndex = 1;
            cbS16F27.SelectedIndex = 1;
        }

        /// <summary>
        /// Indexes ack_list with no check. Index 29 to 31 returns 0, and anything outside 0 to 31
        /// throws IndexOutOfRangeException.
        /// </summary>
        public static int get_ack_data(int index)
        {
            return ack_list[index];
        }

        /// <summary>
        /// Writes 29 lines, one decimal integer per slot from 0 to 28, to ack_list.txt in the
        /// current working directory, replacing any earlier file.
        /// </summary>
        private void save_ack_list()
        {
            using (System.IO.StreamWriter sw = System.IO.File.CreateText("ack_list.txt"))
            {
                for (int i = 0; i <= ACK_S14F21; i++)
                {
                    sw.WriteLine(ack_list[i].ToString());
                }
                sw.Close();
            }
        }

        /// <summary>
        /// With no file, it gives the same table as set_default. Otherwise it reads 29 lines in
        /// slot order. Convert.ToInt32 turns a missing line (null past end of file) into 0 and
        /// throws FormatException on non-numeric text.
        /// </summary>
        public static void restore_ack_list()
        {
            int i;

            if (!System.IO.File.Exists("ack_list.txt"))
            {
                for (i = 0; i <= ACK_S14F21; i++)
                    ack_list[i] = 0;
                ack_list[ACK_S16F5] = 1;
                ack_list[ACK_S16F11] = 1;
                ack_list[ACK_S16F15] = 1;
                ack_list[ACK_S16F17] = 1;
                ack_list[ACK_S16F27] = 1;
                return;
            }

            string line;
            using (System.IO.StreamReader sr = new System.IO.StreamReader("ack_list.txt"))
            {
                for (i = 0; i <= ACK_S14F21; i++)
                {
                    line = sr.ReadLine();
                    ack_list[i] = Convert.ToInt32(line);
                }
                sr.Close();
            }
        }

        /// <summary>
        /// Values go straight into SelectedIndex, which throws ArgumentOutOfRangeException unless
        /// the value is -1 or below the item count. That count is 16 for the ack boxes and 2 for
        /// the S16 boxes. For example, a stored 5 selects the "  5" entry, and a stored 1 on an S16
        /// box selects True.
        /// </summary>
        private void set_restore_data()
        {
            cbS1F15.SelectedIndex = ack_list[ACK_S1F15];
            cbS1F17.SelectedIndex = ack_list[ACK_S1F17];
            cbS2F23.SelectedIndex = ack_list[ACK_S2F23];
            cbS2F41.SelectedIndex = ack_list[ACK_S2F41];
            cbS2F43.SelectedIndex = ack_list[ACK_S2F43];
            cbS2F45.SelectedIndex = ack_list[ACK_S2F45];
            cbS2F49.SelectedIndex = ack_list[ACK_S2F49];
            cbS3F17.SelectedIndex = ack_list[ACK_S3F17];
            cbS3F23.SelectedIndex = ack_list[ACK_S3F23];
            cbS3F25.SelectedIndex = ack_list[ACK_S3F25];
            cbS3F27.SelectedIndex = ack_list[ACK_S3F27];
            cbS3F35.SelectedIndex = ack_list[ACK_S3F35];
            cbS7F1.SelectedIndex  = ack_list[ACK_S7F1];
            cbS7F3.SelectedIndex  = ack_list[ACK_S7F3];
            cbS7F23.SelectedIndex = ack_list[ACK_S7F23];
            cbS10F3.SelectedIndex = ack_list[ACK_S10F3];
            cbS10F5.SelectedIndex = ack_list[ACK_S10F5];
            cbS14F9.SelectedIndex = ack_list[ACK_S14F9];
            cbS14F11.SelectedIndex = ack_list[ACK_S14F11];
            cbS14F19.SelectedIndex = ack_list[ACK_S14F19];
            cbS14F21.SelectedIndex = ack_list[ACK_S14F21];
            cbS15F3.SelectedIndex = ack_list[ACK_S15F3];
            cbS15F5.SelectedIndex = ack_list[ACK_S15F5];
            cbS15F13.SelectedIndex = ack_list[ACK_S15F13];
            cbS16F5.SelectedIndex = ack_list[ACK_S16F5];
            cbS16F11.SelectedIndex = ack_list[ACK_S16F11];
            cbS16F15.SelectedIndex = ack_list[ACK_S16F15];
            cbS16F17.SelectedIndex = ack_list[ACK_S16F17];
            cbS16F27.SelectedIndex = ack_list[ACK_S16F27];
        }
    }
}
