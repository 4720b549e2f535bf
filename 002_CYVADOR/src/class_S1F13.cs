/*
 * Builds the S1F13 request and the S1F14 reply. Both carry the model name and software revision
 * from EngAPI, in a buffer of 32 bytes plus the two string sizes.
 */
namespace CYVADOR
{
    public class class_S1F13
    {
        static int BUFF_SIZE = 32;
        public static int EncodeS1F13(ref DSHMSG smsg)
        {
            int rc = 0;

            string mdln = EngAPI.get_mdln();
            int mdln_size = EngAPI.get_mdln_size();
            string softrev = EngAPI.get_softrev();
            int softrev_size = EngAPI.get_softrev_size();

            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 1, 13, 1, BUFF_SIZE + mdln_size + softrev_size);	
                
                // The return codes are ORed together, so every write is attempted and any negative
                // one makes rc negative. On success the returned rc is the OR of the results,
                // which is not necessarily 0.
                rc |= HSMS.D_PutITEM_L(ref smsg, 2);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_A, mdln, mdln_size);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_A, softrev, softrev_size);
                break;
            } // while

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return rc;
        }
        public static int EncodeS1F14(ref DSHMSG smsg, int ack)
        {
            int rc = 0;

            string mdln = EngAPI.get_mdln();
            int mdln_size = EngAPI.get_mdln_size();
            string softrev = EngAPI.get_softrev();
            int softrev_size = EngAPI.get_softrev_size();

            while (true)
            {
                // S1F14 writes L[2]{binary ack, L[2]{ASCII mdln, ASCII softrev}}, so the same
                // strings are nested one level deeper than in S1F13.
                HSMS_LIB.setup_DSHMSG(ref smsg, 1, 14, 0, BUFF_SIZE + mdln_size + softrev_size);		
                rc |= HSMS.D_PutITEM_L(ref smsg, 2);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
                rc |= HSMS.D_PutITEM_L(ref smsg, 2);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_A, mdln, mdln_size);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_A, softrev, softrev_size);
                break;
            } // while

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return rc;
        }
    } // class class_S1F13
}
