/*
 * Answers S2F29 with S2F30. The requested constant ids are decoded and their descriptions encoded.
 * If either step fails, an S2F30 holding an empty list is sent instead, so a reply always goes
 * out.
 */
namespace CYVADOR
{
    public class S2F29_Proc
    {
        public static int S2F29_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0;
            DSHMSG rsp = new DSHMSG();

            TVID_LIST reqlist = new TVID_LIST();

            ret = class_S2F29.DecodeS2F29 ( ref smsg, ref reqlist );

            if ( ret == 0 ) ret = class_S2F29.EncodeS2F30 ( ref rsp, reqlist );
            if ( ret < 0 )
            {
                HSMS_LIB.setup_DSHMSG ( ref rsp, 2, 30, 0, 16 );
                ret = HSMS.D_PutITEM_L ( ref rsp, 0 );
            }

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }
}
