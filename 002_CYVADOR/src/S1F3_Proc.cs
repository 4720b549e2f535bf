/*
 * Answers S1F3 with S1F4. The requested variable ids are decoded and their values encoded into the
 * reply. If either step fails, an S1F4 holding an empty list is sent instead, so the host still
 * gets a reply.
 */
namespace CYVADOR
{
    public class S1F3_Proc
    {
        public static int S1F3_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0;
            DSHMSG rsp = new DSHMSG();

            TVID_LIST reqlist = new TVID_LIST();

            ret = class_S1F3.DecodeS1F3 ( ref smsg, ref reqlist );

            if ( ret == 0 ) ret = class_S1F3.EncodeS1F4 ( ref rsp, reqlist );
            if ( ret < 0 )
            {
                HSMS_LIB.setup_DSHMSG ( ref rsp, 1, 4, 0, 16 );
                ret = HSMS.D_PutITEM_L ( ref rsp, 0 );
            }

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
        
    }
}
