/*
 * Answers S6F15: it decodes the requested CEID, builds the S6F16 reply for that CEID, sends it
 * with trid and returns the send result.
 */
namespace CYVADOR
{
    public class S6F15_Proc
    {
        public static int S6F15_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rmsg = new DSHMSG();
            int rv = 0;
            uint ceid = 0;

            rv = class_S6F15.DecodeS6F15(ref smsg, ref ceid);
            rv = class_S6F15.EncodeS6F16(ref rmsg, ceid);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);

            return rv;
        }
    }
}
