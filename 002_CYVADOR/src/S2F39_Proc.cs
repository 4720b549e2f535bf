/*
 * Answers S2F39 with an S2F40 that always carries a binary ack of 0. The request body is not read.
 */
namespace CYVADOR
{
    public class S2F39_Proc
    {
        private static int BUFF_SIZE = 8;            // S2F40 Message Buff Size

        public static int S2F39_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ack = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            HSMS_LIB.setup_DSHMSG ( ref rsp, 2, 40, 0, BUFF_SIZE );

            HSMS.D_PutItem ( ref rsp, (int)DATA_TYPE.BINARY, ref ack, 1 );

            int ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }
}
