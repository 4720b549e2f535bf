/*
 * Answers an S1F1 request with an S1F2 reply carrying the model name and software revision from
 * the engine. The reply is built in one fixed-size buffer and sent back under the request's
 * transaction id.
 */
namespace CYVADOR
{
    public class S1F1_Proc
    {
        private static int BUFF_SIZE = 256;            // S1F2 Message Buff Size

        public static int S1F1_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0;
            DSHMSG msg;

            msg = new DSHMSG();

            ret = EncodeS1F2_EQ ( ref msg );

            ret = EngAPI.SendResponse ( ref msg, (uint)trid );

            return ret;
        }

        public static int EncodeS1F2_EQ ( ref DSHMSG smsg )
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG ( ref smsg, 1, 2, 0, BUFF_SIZE );

            string mdln = EngAPI.get_mdln();
            int mdln_size = EngAPI.get_mdln_size();

            string swrev = EngAPI.get_softrev();
            int swrev_size = EngAPI.get_softrev_size();

            // The body is a two-item list of the ASCII model name and the ASCII software revision.
            // Each is written with the length the engine reports, not the string's own length.
            ret |= HSMS.D_PutITEM_L ( ref smsg, 2 );
            ret |= HSMS.D_PutItem ( ref smsg, (int)DATA_TYPE.ASCII, mdln, mdln_size );
            ret |= HSMS.D_PutItem ( ref smsg, (int)DATA_TYPE.ASCII, swrev, swrev_size );

            return ret;
        }
    }
}
