/*
 * Handles a remote host command. The decoded command is displayed, and the S2F42 reply carries an
 * acknowledge plus one error entry for each failed parameter slot. No command is carried out: the
 * outcome depends only on decoding and on the acknowledge set in formAckSet.
 */
using CYVADOR;

namespace PrinoRix
{
    class s2f41_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S2F41: Host Command Send          	Received
        //------------------------------------------------------------------
        public static void s2f41(uint trid, ref DSHMSG smsg)
        {
            OutLog(" S2F41 : Remote Host Command Received");
            int hcack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            int err_count = 0;
            TRCMD_INFO rc_info = new TRCMD_INFO();
            TRCMD_ERR_INFO rc_err_info = new TRCMD_ERR_INFO();

            sts = class_S2F41.DecodeS2F41(ref smsg, ref rc_info);  //*** Decode S2F41 ***
            // A decode failure reports acknowledge 1 with one error entry. Any nonzero formAckSet
            // value is reported as 3 with three entries, whatever value was set.
            if (sts < 0)
            {
                err_count = 1;
                hcack = 1;
            }
            else
            {
                disp_rc_info.disp_TRCMD_INFO(rc_info);

                hcack = formAckSet.get_ack_data(formAckSet.ACK_S2F41);
                if (hcack != 0)
                {
                    err_count = 3;
                    hcack = 3;
                }
            }
            rc_info.clear();

            rc_err_info.hc_ack = hcack;
            if (hcack != 0)
            {
                // Entry i gets error code i+1, so three entries carry codes 1, 2 and 3. The name
                // is taken from the decoded parameter list only when the error info already holds
                // more than i entries; otherwise it stays "?????".
                for (int i = 0; i < err_count; i++)
                {
                    string name = "?????";
                    OutLog(" s2f41 count=" + rc_err_info.err_count.ToString());
                    if (rc_err_info.err_count > i)
                    {
                        name = rc_info.list[i].name;
                    }
                    rc_err_info.add_err(name, i + 1);
                }
            }

            //*** Encodes an S2F42 *** G1,7 All error reported here.
            class_S2F41.EncodeS2F42(ref rmsg, rc_err_info);

            EngAPI.SendResponse(ref rmsg, trid);

            rc_info.Dispose();
            rc_err_info.Dispose();
        }
    }
}
