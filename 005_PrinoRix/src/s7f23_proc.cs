/*
 * Stores a formatted process program under its fppid in EngAPI.M_FPP and answers with S7F24;
 * logging goes through the main form rather than DshLog.
 */
using CYVADOR;

namespace PrinoRix
{
    class s7f23_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        //------------------------------------------------------------------
        //-----　S7F23: Formatted Process Program Send          	Received
        //------------------------------------------------------------------

        public static void s7f23(uint trid, ref DSHMSG smsg)
        {
            OutLog(" S7F23 : Formatted Process Program Rcvd ");
            int eack = 0;
            DSHMSG rmsg = new DSHMSG();
            int ret = 0;

            TFPP_INFO fpp_info = new TFPP_INFO();

            ret = class_S7F23.DecodeS7F23(ref smsg, ref fpp_info);			//*** Decode S7F23 ***

            if (ret == 0)
            {
                disp_fpp_info.disp_class_FPP(fpp_info);
                ret = EngAPI.M_FPP.set(fpp_info.fppid, fpp_info);
                // The formAckSet value is read even when the store failed; a negative store status
                // then replaces it with 1 below.
                eack = formAckSet.get_ack_data(formAckSet.ACK_S7F23); //** intentionary error
                if (eack != 0)
                {
                    OutLog("!! S7F24 Intentionary error");
                }

            }
            // Only a negative status forces 1, so a positive decode status leaves eack at 0.
            if (ret < 0) eack = 1;

            ret = class_S7F23.EncodeS7F24(ref rmsg, eack);
            EngAPI.SendResponse(ref rmsg, trid);
            fpp_info.Dispose();
        }
    }
}
