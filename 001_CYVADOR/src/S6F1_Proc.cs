/*
 * Answers an incoming S6F1. The data is decoded into a TTRACE_DATA only to validate it and is then
 * cleared. S6F2 carries ack 0 on success, or 1 when decoding fails.
 */
namespace CYVADOR
{
    public class S6F1_Proc
    {
        public static int S6F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int rv = 0;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            TTRACE_DATA minfo = new TTRACE_DATA();

            rv = class_S6F1.DecodeS6F1(ref smsg, ref minfo);
            if (rv < 0)
                ack = 1;

            minfo.clear();

            class_S6F1.EncodeS6F2(ref rmsg, ack);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            minfo.Dispose();
            return rv;
        }
    }
}
