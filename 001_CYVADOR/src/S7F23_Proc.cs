/*
 * Handles S7F23 by decoding a TFPP_INFO and storing it in EngAPI.M_FPP under its fppid. It replies
 * S7F24 with ack 1 when decoding or the store gives a negative value, otherwise 0.
 */
namespace CYVADOR
{
    public class S7F23_Proc
    {
        public static int S7F23_r_proc(ref DSHMSG smsg, int trid)
        {
            int rv = 0;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            TFPP_INFO info = new TFPP_INFO();
            rv = class_S7F23.DecodeS7F23(ref smsg, ref info);
            if (rv == 0)
            {
                rv = EngAPI.M_FPP.@set(info.fppid, info);            //registering product information to FPP
            }

            if (rv < 0) ack = 1;

            class_S7F23.EncodeS7F24(ref rmsg, ack);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            return rv;
        }
    }
}
