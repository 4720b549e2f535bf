/*
 * Answers S7F1 without decoding it. The S7F2 reply holds a single binary item of value 0, and the
 * method returns the send result.
 */
namespace CYVADOR
{
    public class S7F1_Proc
    {
        public static int S7F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int rv = 0;
            DSHMSG rmsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref rmsg, 7, 2, 0, 16);
            HSMS.D_PutItem(ref rmsg, SECSType.Binary, ref rv, 1);

            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            return rv;
        }
    }
}
