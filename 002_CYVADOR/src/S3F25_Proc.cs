namespace CYVADOR
{
    public class S3F25_Proc
    {
        public static int S3F25_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int num = 0;
            int num2 = 0;
            TPORT_INFO tport_info = new TPORT_INFO();
            TCACT_ERR_INFO info2 = new TCACT_ERR_INFO();
            num2 = class_S3F25.DecodeS3F25(ref smsg, ref tport_info);
            if (num2 < 0)
            {
                num = 1;
                info2.caack = num;
            }
            class_S3F25.EncodeS3F26(ref msg, info2);
            num2 = EngAPI.SendResponse(ref msg, (uint) trid);
            tport_info.Dispose();
            info2.Dispose();
            return num2;
        }
    }
}
