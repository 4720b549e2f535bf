/*
 * Answers a date and time request by encoding S2F18 through class_S2F17 and sending it as the
 * reply, without reading the request.
 */
using CYVADOR;

namespace PrinoRix
{
    class s2f17_proc
    {
        public static void s2f17(uint trid, ref DSHMSG smsg)
        {
            int sts = 0;
            DSHMSG rmsg = new DSHMSG();
            sts = class_S2F17.EncodeS2F18(ref rmsg);		//*** Encode S2F18 ***
            sts = EngAPI.SendResponse(ref rmsg, trid);
        }
    }
}
