/*
 * Answers S6F19 by decoding an RPID and sending the S6F20 report for it. If decoding fails,
 * 0xffffffff is used as the RPID before encoding.
 */
namespace CYVADOR
{
    public class S6F19_Proc
    {
        public static int S6F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rmsg = new DSHMSG();
            int rv = 0;
            uint rpid = 0;

            rv = class_S6F19.DecodeS6F19(ref smsg, ref rpid);
            if (rv < 0)
                rpid = 0xffffffff;
            rv = class_S6F19.EncodeS6F20(ref rmsg, rpid);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            return rv;
        }
    }
}
