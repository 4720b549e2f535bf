namespace CYVADOR
{
    public class S3F27_Proc
    {
        public static int S3F27_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int num = 0;
            int num2 = 0;
            TACCESS_INFO info = new TACCESS_INFO();
            TACCESS_ERR_INFO info2 = new TACCESS_ERR_INFO();
            num2 = class_S3F27.DecodeS3F27(ref smsg, ref info);
            if (num2 < 0)
            {
                num = 1;
                info2.caack = num;
            }
            class_S3F27.EncodeS3F28(ref msg, info2);
            num2 = EngAPI.SendResponse(ref msg, (uint) trid);
            info.clear();
            info2.clear();
            return num2;
        }
    }
}
