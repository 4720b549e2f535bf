/*
 * Handles an enhanced remote command. The decoded command is displayed, and S2F50 returns only an
 * acknowledge; no command is carried out.
 */
using CYVADOR;

namespace PrinoRix
{
    class s2f49_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S2F49: Enhanced Remote Command Send    	Received
        //------------------------------------------------------------------
        public static void s2f49(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S2F49 : Enhanced Remote Command Received");
            int hcack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TERCMD_INFO erc_info = new TERCMD_INFO();
            TRCMD_ERR_INFO rc_err_info = new TRCMD_ERR_INFO();

            sts = class_S2F49.DecodeS2F49(ref smsg, ref erc_info); //*** Decode S2F49 ***
            if (sts < 0)
            {
                OutLog("          decode error");
                // A decode failure is acknowledged with 3. A decoded command gets the formAckSet
                // value unchanged, so a setting of 0 accepts it.
                hcack = 3;
            }
            else
            {
                disp_erc_info.disp_TERCMD_INFO(erc_info);

                hcack = formAckSet.get_ack_data(formAckSet.ACK_S2F49);
            }
            // rc_err_info gets only the acknowledge; no parameter entries are added for either
            // outcome.
            rc_err_info.hc_ack = hcack;
            erc_info.clear();

            sts = class_S2F49.EncodeS2F50(ref rmsg, rc_err_info);		//*** ENCODES S2F50 ***
            EngAPI.SendResponse(ref rmsg, trid);

            erc_info.Dispose();
            rc_err_info.Dispose();
        }
    }
}
