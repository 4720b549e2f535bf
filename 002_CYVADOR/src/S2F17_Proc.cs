/*
 * Answers S2F17 by encoding an S2F18 reply and sending it under the request's transaction id.
 */
namespace CYVADOR
{
    public class S2F17_Proc
    {
        public static int S2F17_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            ret = class_S2F17.EncodeS2F18 ( ref rsp );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }

}
