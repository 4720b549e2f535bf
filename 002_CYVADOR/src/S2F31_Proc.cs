/*
 * Handles S2F31 by setting the system clock from the host's time string and answering S2F32. The
 * ack is 0 once SetDateTime has been called, and 1 when decoding fails or the process is not
 * running as administrator.
 */
namespace CYVADOR
{
    public class S2F31_Proc
    {
        public static int S2F31_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0, ack = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            string timestr = "";

            ret = class_S2F31.DecodeS2F31 ( ref smsg, ref timestr );

            if ( ret == 0 )
            {
                DALRODEX_INFO.DT_TIME dt = new DALRODEX_INFO.DT_TIME();

                DALRODEX_INFO.make_DateTime_info ( timestr, ref dt );

                if ( DALRODEX_INFO.IsAdministrator() ) DALRODEX_INFO.SetDateTime ( dt );
                else ack = 1;
            }
            else ack = 1;

            class_S2F31.EncodeS2F32 ( ref rsp, ack );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }
}
