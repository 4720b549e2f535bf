/*
 * Answers S2F49 with S2F50 without executing the command. hc_ack is 3 when the command cannot be
 * decoded and 0 otherwise. The decoded command is cleared before the reply is encoded.
 */
namespace CYVADOR
{
    public class S2F49_Proc
    {
        public static int S2F49_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ack = 0, ret = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TERCMD_INFO reqinfo = new TERCMD_INFO();
            TRCMD_ERR_INFO errinfo = new TRCMD_ERR_INFO();

            ret = class_S2F49.DecodeS2F49 ( ref smsg, ref reqinfo );

            if ( ret < 0 ) ack = 3;

            errinfo.hc_ack = ack;

            reqinfo.clear();            // trcmd free memory

            ret = class_S2F49.EncodeS2F50 ( ref rsp, errinfo );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqinfo.Dispose();
            errinfo.Dispose();

            return ret;
        }
    }
}
