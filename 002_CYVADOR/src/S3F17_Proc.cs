/*
 * Answers S3F17 with S3F18 without acting on the request. caack is 1 when decoding fails and
 * otherwise keeps the error record's initial value. The reply is sent only when encoding returns
 * 0.
 */
namespace CYVADOR
{
    public class S3F17_Proc
    {
        public static int S3F17_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0, ack = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TCACT_INFO reqlist = new TCACT_INFO();
            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();

            ret = class_S3F17.DecodeS3F17 ( ref smsg, ref reqlist );
            if ( ret < 0 )
            {
                ack = 1;
                erinfo.caack = ack;
            }

            ret = class_S3F17.EncodeS3F18 ( ref rsp, erinfo );

            if ( ret == 0 ) ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqlist.Dispose();
            erinfo.Dispose();

            return ret;
        }
        
    }
}
