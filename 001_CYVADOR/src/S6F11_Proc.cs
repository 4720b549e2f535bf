/*
 * Answers an incoming S6F11. The message is decoded into a TCE_CONTENT only to check it, the
 * content is cleared, and S6F12 goes back with ack 0, or 1 on decode failure.
 */
namespace CYVADOR
{
    public class S6F11_Proc
    {
        public static int S6F11_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rmsg = new DSHMSG();
            int rv = 0;
            int ack = 0;
            TCE_CONTENT cinfo = new TCE_CONTENT();

            cinfo = new TCE_CONTENT();
            rv = class_S6F11.DecodeS6F11(ref smsg, ref cinfo);
            if (rv < 0)
                ack = 1;
            cinfo.clear();
            class_S6F11.EncodeS6F12(ref rmsg, ack);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);

            return rv;
        }
    }
}
