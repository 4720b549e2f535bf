using System;
using System.Windows.Forms;

namespace PrinoRix
{
    /// <summary>
    /// Refresh period dialog of formDgv: the chosen period (1 - 10 s) goes back to the caller as
    /// message 3018, WParam = seconds.
    /// </summary>
    public partial class formTimerValue : Form
    {
        public IntPtr f_h = IntPtr.Zero;    // 呼び元フォームのハンドル
        public int cur_time_value = 0;      // 現在設定値

        public int new_time_value = 0;

        public formTimerValue()
        {
            InitializeComponent();
        }

        private void formTimerValue_Load(object sender, EventArgs e)
        {
            // Out-of-range values fall back to 3, keeping the index below within the ten items.
            if ((cur_time_value < 1) || (cur_time_value > 10)) cur_time_value = 3;
            txtV.Text = cur_time_value.ToString();  // [現在設定時間] を更新
            txtV.Select(0, 0);

            new_time_value = cur_time_value;
            cbInterval.SelectedIndex = cur_time_value - 1;  // [新設定時間] を初期化
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Item index 0 to 9 maps to 1 to 10 seconds, sent as wParam.
            new_time_value = cbInterval.SelectedIndex + 1;
            WinAPI.SendMessage(f_h, 3018, new_time_value, 0);
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
