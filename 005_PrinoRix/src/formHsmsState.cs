/*
 * Shows for a few seconds whether the HSMS-SS selection was established or cut, then closes
 * itself. Set state (through set_state or the field) before the form loads, because
 * formHsmsState_Load reads it once: 0 gives the green established text and any other value the red
 * cut text. Load starts timer1, whose 3000 ms tick disables it, calls formMain.fm.reset_fhsms and
 * closes the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace PrinoRix
{
    /// <summary>
    /// Short notice of the HSMS selection state; closes itself on the first timer tick and tells
    /// formMain (reset_fhsms).
    /// </summary>
    public partial class formHsmsState : Form
    {
        public int state;

        public formHsmsState()
        {
            InitializeComponent();
        }

        private void formHsmsState_Load(object sender, EventArgs e)
        {
            this.Top = 100;
            this.Left = 100;
            if (state == 0)
            {
                txtState.Text = "HSMS-SS Selection確立しました。" + (char)2;
                txtState.ForeColor = Color.Green;
            }
            else
            {
                txtState.Text = "HSMS-SS Selection切断しました。" + (char)2;
                txtState.ForeColor = Color.Red;
            }
            timer1.Enabled = true;
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            timer1.Enabled = false;
            formMain.fm.reset_fhsms();
            this.Close();
        }

        public void set_state(int st)
        {
            state = st;
        }
    }
}
