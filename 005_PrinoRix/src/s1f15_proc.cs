using CYVADOR;

namespace PrinoRix
{
    class s1f15_proc
    {
        public static void s1f15(uint trid, ref DSHMSG smsg)
        {
            // The offline request is acknowledged as set in formAckSet; the request body is not read.
            DshLog.log(" S1F15 : Offline Request\n");
            int sts = 0;
            int ack = formAckSet.get_ack_data(formAckSet.ACK_S1F15);
            DSHMSG rmsg = new DSHMSG();
            sts = class_S1F15.EncodeS1F16(ref rmsg, ack);
            sts = EngAPI.SendResponse(ref rmsg, trid);
        }
    }
}
