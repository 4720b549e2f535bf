/*
 * Handles an incoming S3F27 by decoding the access mode and port list and replying with S3F28,
 * setting caack to 1 only on a decode failure. Both info objects are cleared after sending.
 */
namespace CYVADOR
{
    public class S3F27_Proc
    {
        public static int S3F27_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int error = 0;
            int ret = 0;
            TACCESS_INFO info = new TACCESS_INFO();
            TACCESS_ERR_INFO info2 = new TACCESS_ERR_INFO();
            ret = class_S3F27.DecodeS3F27(ref smsg, ref info);
            if (ret < 0)
            {
                error = 1;
                info2.caack = error;
            }
            class_S3F27.EncodeS3F28(ref msg, info2);
            ret = EngAPI.SendResponse(ref msg, (uint) trid);
            info.clear();
            info2.clear();
            return ret;
        }
    }
}
