/*
 * Acknowledges each incoming request with ack 0 through class_S1F15.EncodeS1F16; the request body
 * is never read.
 */
namespace CYVADOR
{
    public class S1F15_Proc
    {

        // S1F15_r_proc
        public static int S1F15_r_proc(ref DSHMSG smsg, int trid)
        {
            int rtn = 0;
            int ack01 = 0;          // OK

            DSHMSG rsp_msg = new DSHMSG();

            rtn = class_S1F15.EncodeS1F16(ref rsp_msg, ack01);
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);

            return rtn;
        }
    }
}
