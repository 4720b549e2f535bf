/*
 * Answers S2F13 with S2F14. The requested constant ids are decoded and their values encoded. If
 * either step fails, an S2F14 holding an empty list is sent instead, so a reply still goes out.
 */
namespace CYVADOR
{
    public class S2F13_Proc
    {
        public static int S2F13_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0;
            DSHMSG rsp = new DSHMSG();

            TVID_LIST reqlist = new TVID_LIST();

            ret = class_S2F13.DecodeS2F13 ( ref smsg, ref reqlist );

            if ( ret == 0 ) ret = class_S2F13.EncodeS2F14 ( ref rsp, reqlist );
            if ( ret < 0 )
            {
                HSMS_LIB.setup_DSHMSG ( ref rsp, 2, 14, 0, 16 );
                ret = HSMS.D_PutITEM_L ( ref rsp, 0 );
            }

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }
}
