/*
 * Encodes and decodes the SECS-II S10F5 multi-block terminal display and its S10F6 acknowledge
 * through the HSMS item reader and writer. The S10F5 body is a two-item list: a one-byte binary
 * terminal id, then a list of ASCII lines. Decoders call D_InitItemGet and then read items in
 * order. Encoders call HSMS_LIB.setup_DSHMSG first, and on a failed write they free the message
 * buffer themselves before returning -1. Every method returns 0 on success and -1 on any negative
 * item result.
 */
namespace CYVADOR
{
    /// <summary>
    /// S10F5 server task
    /// </summary>
    public class class_S10F5
    {
        /// <summary>
        /// Buffer size for an encoded S10F5; the one-byte S10F6 reply is set up with 16.
        /// </summary>
        private static int BUFF_SIZE = 4096;

        /// <summary>
        /// Decode S10F5
        /// </summary>
        /// <param name="smsg">receive hsms message</param>
        /// <param name="info">TERM MULTI INFO</param>
        public static int DecodeS10F5(ref DSHMSG smsg, ref TTERM_MULTI_INFO info)
        {
            int rc = 0;

            HSMS.D_InitItemGet(ref smsg);

            // The loop runs once; each break skips to the shared check, which turns any negative
            // rc into -1.
            while (true)
            {

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_GetItem(ref smsg, DATA_FMT.B, ref info.tid, 1);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0)
                {
                    break;
                }
                // The ASCII list length becomes info.count; with 0, info.list is left untouched.
                info.count = rc;

                if (rc > 0)
                {
                    info.list = new string[rc];

                    for (int i = 0; i < info.count; i++)
                    {
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.list[i]);
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    // The inner break leaves only the for loop; this check carries the failure out
                    // of the while.
                    if (rc < 0)
                    {
                        break;
                    }
                }
                break;
            }

            if (rc < 0)
            {
                return -1;
            }

            return 0;
        }
        /// <summary>
        /// Encode S10F6
        /// </summary>
        /// <param name="smsg">senf hsms message</param>
        /// <param name="ack">0:read 1-15:error</param>
        public static int EncodeS10F6(ref DSHMSG smsg, int ack)
        {
			HSMS_LIB.setup_DSHMSG(ref smsg, 10, 6, 0, 
				16);

			int ei;

			// The reply body is one binary item of length 1, with no enclosing list.
			ei = HSMS.D_PutItem(ref smsg, DATA_FMT.B, ref ack, 1);
			if (ei < 0){
				DSH_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}

			return 0;
        }
        /// <summary>
        /// Encode S10F5
        /// </summary>
        /// <param name="smsg">send hsms message</param>
        /// <param name="info">TERM MULTI INFO</param>
        public static int EncodeS10F5(ref DSHMSG smsg, TTERM_MULTI_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 5, 1, BUFF_SIZE);

            int rc = 0;
            while (true)
            {

                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_PutItem(ref smsg, DATA_FMT.B, ref info.tid, 1);
                if (rc < 0)
                {
                    break;
                }
                // The list header takes info.count, so info.list must hold at least that many
                // strings.
                rc = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (rc < 0)
                {
                    break;
                }

                for (int i = 0; i < info.count; i++)
                {
                    rc = HSMS.D_PutITEM_A(ref smsg, info.list[i]);
                    if (rc < 0)
                    {
                        break;
                    }
                }

                break;
            }

            if (rc < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Decode S10F6
        /// </summary>
        /// <param name="smsg">receive hsms message</param>
        /// <param name="ack">0:read 1-15:error</param>
        public static int DecodeS10F6(ref DSHMSG smsg, ref int ack)
        {
            int rc = 0;
            HSMS.D_InitItemGet(ref smsg);

            // ack is read straight from the single binary item, as EncodeS10F6 writes it.
            rc = HSMS.D_GetItem(ref smsg, DATA_FMT.B, ref ack, 1);
            if (rc < 0)
            {
                return -1;
            }

            return 0;
        }
    }
}
