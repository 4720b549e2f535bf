/*
 * Handles S6F23 by acting on the decoded status value and replying S6F24 with ack 0 or 1. Status 1
 * purges the spool. Status 0 is accepted only while class_EngStatus.spool_state is 0. Any other
 * value, or a decode failure, yields ack 1.
 */
namespace CYVADOR
{
    public class S6F23_Proc
    {
        public static int S6F23_r_proc(ref DSHMSG smsg, int trid)
        {
            int status = 0;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            int rv = 0;

            rv = class_S6F23.DecodeS6F23(ref smsg, ref status);
            if (rv < 0)
            {
                ack = 1;
            }
            else if (status == 0)
            {
                if (class_EngStatus.spool_state != 0)
                    ack = 1;
            }
            else if (status == 1)
            {
                // The purge runs before S6F24 is encoded and sent.
                purge_spool_msg();
                ack = 0;
            }
            else
            {
                ack = 1;
            }
            class_S6F23.EncodeS6F24(ref rmsg, ack);
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);

            return rv;
        }

        public static void purge_spool_msg()
        {
            uint siid = 0;
            class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_SPOOL_ACTUAL, ref siid);
            class_Spool.purge();                                        // Spool buffer에 있는 data를 clear한다.
        }
    }
}
