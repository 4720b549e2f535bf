/*
 * Handles an incoming S3F23 by decoding it into tportg_info and replying with S3F24, whose caack
 * is 1 only when decoding failed. If encoding fails it returns -1 and sends nothing.
 */
namespace CYVADOR
{
    public class S3F23_Proc
    {
        public static int S3F23_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int ret = 0;
            TPORTG_INFO tportg_info = new TPORTG_INFO();
            TCACT_ERR_INFO info2 = new TCACT_ERR_INFO();
            ret = class_S3F23.DecodeS3F23(ref smsg, ref tportg_info);
            if (ret < 0)
            {
                info2.caack = 1;
            }
            if (class_S3F23.EncodeS3F24(ref msg, info2) < 0)
            {
                return -1;
            }
            return EngAPI.SendResponse(ref msg, (uint) trid);
        }
    }
}
