using System;
using CYVADOR;

namespace PrinoRix
{
    class s16f27_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S16F27: Control Job Action Request             Received
        //------------------------------------------------------------------
        public static void s16f27(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F27 : Control Command Request");

            DSHMSG rmsg = new DSHMSG();
            TCJ_CMD_INFO cj_info = new TCJ_CMD_INFO();

            TCJ_CMD_ERR_INFO cj_err_info = new TCJ_CMD_ERR_INFO();

            int sts = 0;

            // A negative status means the request could not be decoded; the reply then carries
            // error code 1 and whatever control job ID was decoded before the failure.
            sts = class_S16F27.DecodeS16F27(ref smsg, ref cj_info); 	//*** Decode S16F27 ***
            if (sts < 0)
            {
                cj_err_info.acka = 0;
                cj_err_info.rsp_info.errcode = 1;		//** decode error **
                cj_err_info.rsp_info.errtext = cj_info.ctljobid;//CJID
            }
            else
            {
                // Any non-negative decode status gets the acknowledge set in formAckSet, with no
                // further checks on the control job.
                cj_err_info.acka = formAckSet.get_ack_data(formAckSet.ACK_S16F27);
            }

            class_S16F27.EncodeS16F28(ref rmsg, cj_err_info);		//*** ENCODE S16F28 ***

            sts = EngAPI.SendResponse(ref rmsg, trid);

            // Both info objects are cleared only after the reply is sent, because the encoder
            // reads the error info.
            cj_info.clear();
            cj_err_info.clear();
        }
    }
}
