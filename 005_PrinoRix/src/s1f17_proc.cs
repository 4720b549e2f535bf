using CYVADOR;

namespace PrinoRix
{
    class s1f17_proc
    {
        public static void s1f17(uint trid, ref DSHMSG smsg)
        {
            int sts = 0;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            // The request body is not read and the reply always carries acknowledge 0.
            sts = class_S1F17.EncodeS1F18(ref rmsg, ack);
            sts = EngAPI.SendResponse(ref rmsg, trid);
        }
    }
}
