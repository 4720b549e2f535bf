/*
 * Answers S2F41 with S2F42 without executing the command. hc_ack is 1 when the command cannot be
 * decoded and 2 when it can. The decoded request is cleared before the reply is built.
 */
namespace CYVADOR
{
    public class S2F41_Proc
    {
        public static int S2F41_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ack = 0, ret = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TRCMD_INFO reqinfo = new TRCMD_INFO();
            TRCMD_ERR_INFO errinfo = new TRCMD_ERR_INFO();

            ret = class_S2F41.DecodeS2F41 ( ref smsg, ref reqinfo );

            if ( ret < 0 ) ack = 1;
            else ack = 2;

            reqinfo.clear();

            errinfo.hc_ack = ack;

            class_S2F41.EncodeS2F42 ( ref rsp, errinfo );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqinfo.Dispose();
            errinfo.Dispose();

            return ret;
        }
    }
}
