/*
 * Answers a process program inquiry with S7F2. A decoded inquiry is displayed, and the acknowledge
 * is the formAckSet value, which is read before decoding.
 */
using CYVADOR;

namespace PrinoRix
{
    class s7f1_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S7F1: Process Program Inquire Send          	Received
        //------------------------------------------------------------------
        public static void s7f1(uint trid, ref DSHMSG smsg)
        {
            DSHMSG rmsg = new DSHMSG();
            int ack = formAckSet.get_ack_data(formAckSet.ACK_S7F1);
            int sts = 0;
            OutLog(" S7F1 : Process Program Inquire");
            TPPINQ_INFO inq_info = new TPPINQ_INFO();

            sts = class_S7F1.DecodeS7F1(ref smsg, ref inq_info);	//*** Decode S7F1 ***
            // Only a status of exactly 0 counts as decoded. Any other value, positive or negative,
            // sends 1 in place of the formAckSet value.
            if (sts == 0)
            {
                disp_pp_info.disp_TPPINQ_INFO(inq_info);
            }
            else
            {
                ack = 1;
            }
            class_S7F1.EncodeS7F2(ref rmsg, ack);	//*** Encode S7F2 ***		
            sts = EngAPI.SendResponse(ref rmsg, trid);

        }
    }
}
