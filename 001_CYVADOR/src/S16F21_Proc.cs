/*
 * Replies to a free job space request with the count built by class_S16F21.EncodeS16F22; the
 * request body is not read.
 */
namespace CYVADOR
{
    public class S16F21_Proc
    {
        // get_prj_space 요구
        public static int S16F21_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp_msg = new DSHMSG();
            class_S16F21.EncodeS16F22(ref rsp_msg);
            int rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return rtn;
        }
    }
}
