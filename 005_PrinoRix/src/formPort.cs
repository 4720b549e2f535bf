using System;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// Port actions (host): S3F25 port action, S3F27 access mode change, S3F23 port group action.
    /// </summary>
    public partial class formPort : Form
    {
        public formPort()
        {
            InitializeComponent();
        }

        #region S3F25__S3F26
        public int eqid = 0;

        private TPORT_INFO port_info = new TPORT_INFO();
        private int para_count = 0;
        private static class_CALLBACK.callback_S3F26 cback_s3f25 = new class_CALLBACK.callback_S3F26(callback_s3f25);
        private static TCACT_ERR_INFO rsp_info;

        private static void OutLog(string str)
        {
            DshLog.log(str);
            formMain.fm.CrLf();
        }

        private static void set_items(ComboBox cb, params string[] items)
        {
            cb.Items.Clear();
            cb.Items.AddRange(items);
            cb.SelectedIndex = 0;
        }

        private void formPort_Load(object sender, EventArgs e)
        {
            // The form sits at the top of the screen, just right of the main form.
            Top = 0;
            Left = formMain.fm.Left + formMain.fm.Width;
            set_items(cbAction, "ReserveAtPort", "CancelReserveAtPort", "ChangeServiceStatus");
            set_items(cbPort, "Port-1", "Port-2");
            set_items(cbPname, "PARA00001", "PARA00002", "PARA00003");
            set_items(cbPval, "PVAL00001", "PVAL00002", "PVAL00003");
            set_items(cbAccess, "Manual", "Auto");
            set_items(cbPortA, "Port-1", "Port-2");
            set_items(cbGAction, "ReserveAtPort", "CancelReserveAtPort", "ChangeServiceStatus");
            set_items(cbGroup, "Group-1", "Group-2");
            set_items(cbGPname, "PARA00001", "PARA00002", "PARA00003");
            set_items(cbGPval, "PVAL00001", "PVAL00002", "PVAL00003");

            // port_info and acc_info start from the default choices before any Add click.
            btnInit_Click(sender, e);
            btnInitA_Click(sender, e);
        }

        private void formPort_FormClosing(object sender, FormClosingEventArgs e)
        {
            port_info.Dispose();
            acc_info.clear();
            class_formid.fPORT = null;
            formMain.fm.btnPort.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_PORT);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnInit_Click(object sender, EventArgs e)
        {
            para_count = 0;
            txtCount.Text = para_count.ToString();
            // Ports are 1-based: "Port-1" is index 0 and is sent as 1.
            port_info.clear();
            port_info.init_set(cbAction.Text, cbPort.SelectedIndex + 1);
            lstPara.Items.Clear();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            para_count++;
            txtCount.Text = para_count.ToString();
            port_info.add_para(cbPname.Text, cbPval.Text);
            lstPara.Items.Add(cbPname.Text);
        }

        private void btnSetAll_Click(object sender, EventArgs e)
        {
            // Entry i of cbPname pairs with entry i of cbPval.
            btnInit_Click(sender, e);
            for (int i = 0; i < 3; i++)
            {
                cbPname.SelectedIndex = i;
                cbPval.SelectedIndex = i;
                btnAdd_Click(sender, e);
            }
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            int ei;
            disp_port.disp_TPORT_INFO(port_info);

            class_SendS3F25 s3f25_info = new class_SendS3F25();
            rsp_info = new TCACT_ERR_INFO();
            // A send mode of 0 sends without waiting and gets the reply in the callback.
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s3f25_info.SendS3F25(port_info, cback_s3f25, 315);
                OutLog("  s3f25_info.send_s3f25() ei = " + ei.ToString());
            }
            else
            {
                ei = s3f25_info.SendS3F25_wait(port_info, ref rsp_info);
                OutLog("  S3F25 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_port.disp_TCACT_ERR_INFO(rsp_info);
            }
            // The parameters are cleared after every send in both modes.
            port_info.clear();
            lstPara.Items.Clear();
        }

        private static int callback_s3f25(int end_status, TCACT_ERR_INFO rsp, uint upara)
        {
            DshLog.log("  ! callback_s3f25() callback end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0) disp_port.disp_TCACT_ERR_INFO(rsp);
            rsp.Dispose();
            return 0;
        }
        #endregion

        #region S3F27
        private TACCESS_INFO acc_info = new TACCESS_INFO();
        private int pt_count = 0;

        private void btnInitA_Click(object sender, EventArgs e)
        {
            pt_count = 0;
            txtCountA.Text = pt_count.ToString();
            // Access uses the 0-based index, so Manual is 0 and Auto is 1.
            acc_info = new TACCESS_INFO(cbAccess.SelectedIndex);
            lstPort.Items.Clear();
        }

        private void btnAddPort_Click(object sender, EventArgs e)
        {
            lstPort.Items.Add(cbPortA.Text);
            acc_info.port += (cbPortA.SelectedIndex + 1);
            pt_count++;
            txtCountA.Text = pt_count.ToString();
        }

        private void btnAddAllPort_Click(object sender, EventArgs e)
        {
            // Two matches the two ports filled into cbPortA in Load.
            btnInitA_Click(sender, e);
            for (int i = 0; i < 2; i++)
            {
                cbPortA.SelectedIndex = i;
                btnAddPort_Click(sender, e);
            }
        }

        private TACCESS_ERR_INFO rspacc_info;
        private static class_CALLBACK.callback_S3F28 cback_s3f27 = new class_CALLBACK.callback_S3F28(callback_s3f27);

        private void btnSendA_Click(object sender, EventArgs e)
        {
            int ei;
            disp_port.disp_TACCESS_INFO(acc_info);

            class_SendS3F27 s3f27_info = new class_SendS3F27();
            rspacc_info = new TACCESS_ERR_INFO();
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s3f27_info.SendS3F27(acc_info, cback_s3f27, 327);
                OutLog("  s3f27_info.send_s3f27() ei = " + ei.ToString());
            }
            else
            {
                ei = s3f27_info.SendS3F27_wait(acc_info, ref rspacc_info);
                OutLog("  S3F27 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_port.disp_TACCESS_ERR_INFO(rspacc_info);
            }
            acc_info.clear();
        }

        private static int callback_s3f27(int end_status, TACCESS_ERR_INFO rsp, uint upara)
        {
            DshLog.log("  ! send_s3f27() callback() end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0) disp_port.disp_TACCESS_ERR_INFO(rsp);
            rsp.clear();
            return 0;
        }
        #endregion

        #region S3F23
        private TPORTG_INFO gport_info = new TPORTG_INFO();
        private int gpara_count = 0;
        private static TCACT_ERR_INFO grsp_info;
        private static class_CALLBACK.callback_S3F24 cback_s3f23 = new class_CALLBACK.callback_S3F24(callback_s3f23);

        private void btnGInit_Click(object sender, EventArgs e)
        {
            gpara_count = 0;
            txtGCount.Text = gpara_count.ToString();
            gport_info.clear();
            gport_info.action = cbGAction.Text;
            gport_info.name = cbGroup.Text;
            lstGPara.Items.Clear();
        }

        private void btnGAdd_Click(object sender, EventArgs e)
        {
            gpara_count++;
            txtGCount.Text = gpara_count.ToString();
            gport_info.add_para(cbGPname.Text, cbGPval.Text);
            lstGPara.Items.Add(cbGPname.Text);
        }

        private void btnGSetAll_Click(object sender, EventArgs e)
        {
            btnGInit_Click(sender, e);
            for (int i = 0; i < 3; i++)
            {
                cbGPname.SelectedIndex = i;
                cbGPval.SelectedIndex = i;
                btnGAdd_Click(sender, e);
            }
        }

        private void btnGSend_Click(object sender, EventArgs e)
        {
            int ei;
            disp_port.disp_TPORTG_INFO(gport_info);

            class_SendS3F23 s3f23_info = new class_SendS3F23();
            grsp_info = new TCACT_ERR_INFO();
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s3f23_info.SendS3F23(gport_info, cback_s3f23, 323);
                OutLog("  s3f23_info.send_s3f23() ei = " + ei.ToString());
            }
            else
            {
                ei = s3f23_info.SendS3F23_wait(gport_info, ref grsp_info);
                OutLog("  S3F23 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_port.disp_TCACT_ERR_INFO(grsp_info);
            }
            gport_info.clear();
            lstGPara.Items.Clear();
        }

        private static int callback_s3f23(int end_status, TCACT_ERR_INFO rsp, uint upara)
        {
            DshLog.log("  ! callback_s3f23() callback end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0) disp_port.disp_TCACT_ERR_INFO(rsp);
            rsp.Dispose();
            return 0;
        }
        #endregion
    }
}
