/*
 * Handles an incoming S3F25 by decoding the port request and replying with S3F26, whose caack is 1
 * only if decoding failed. Both info objects are disposed after the response is sent.
 */
namespace CYVADOR
{
    public class S3F25_Proc
    {
        public static int S3F25_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int error = 0;
            int ret = 0;
            TPORT_INFO tport_info = new TPORT_INFO();
            TCACT_ERR_INFO info2 = new TCACT_ERR_INFO();
            ret = class_S3F25.DecodeS3F25(ref smsg, ref tport_info);
            if (ret < 0)
            {
                error = 1;
                info2.caack = error;
            }
            class_S3F25.EncodeS3F26(ref msg, info2);
            ret = EngAPI.SendResponse(ref msg, (uint) trid);
            tport_info.Dispose();
            info2.Dispose();
            return ret;
        }
    }
}
