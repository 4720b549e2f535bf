using CYVADOR;

namespace PrinoRix
{
    class s1f17_proc
    {
        public static void s1f17(uint trid, ref DSHMSG smsg)
        {
            int sts = 0;
            int ack = formAckSet.get_ack_data(formAckSet.ACK_S1F17);
            DSHMSG rmsg = new DSHMSG();
            // The request body is not read and the reply carries the acknowledge of formAckSet.
            sts = class_S1F17.EncodeS1F18(ref rmsg, ack);
            sts = EngAPI.SendResponse(ref rmsg, trid);
        }
    }
}
