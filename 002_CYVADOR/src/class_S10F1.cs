/*
 * Builds and parses the S10F1/S10F2 pair: a primary that expects a reply, holding a binary
 * terminal ID and ASCII text, and a reply holding a one-element binary acknowledge. Each encoder
 * sets up its message buffer and releases that buffer itself when an item cannot be written. Each
 * decoder rewinds the read cursor and returns ERROR on the first item that fails.
 */
namespace CYVADOR
{
    public class class_S10F1
    {
        private static int BUFF_SIZE = 256;

        public static int EncodeS10F1(ref DSHMSG smsg, int tid, string text)
        {
            int rc = 0;

            // The message ID is split back into stream and function. For an ID of 0x0A01, /0x100
            // gives 10 and %0x100 gives 1. W-bit 1 marks this primary as expecting a reply.
            HSMS_LIB.setup_DSHMSG(ref smsg,
                (int)TMsgID.S10F1 / 0x100,       // stream
                (int)TMsgID.S10F1 % 0x100,       // function
                1,      // W_Bit
                BUFF_SIZE);	// buff size

            // Single-pass loop: each break skips the remaining items once a put fails, leaving rc
            // negative for the cleanup below.
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;

                rc = HSMS.D_PutItem(ref smsg, (int)prilavel_format_type.prilavel_format_B, ref tid, 1);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_A(ref smsg, text);
                break;
            }

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)eERROR.ERROR;
            }

            return (int)eERROR.SUCCESS;
        }

        public static int DecodeS10F2(ref DSHMSG smsg, ref int ack10)
        {
            // Rewinds the item cursor so reading starts at the message body's first item.
            HSMS.D_InitItemGet(ref smsg);

            int rc = HSMS.D_GetItem(ref smsg, (int)prilavel_format_type.prilavel_format_B, ref ack10, 1);
            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }

        public static int DecodeS10F1(ref DSHMSG smsg, ref TTERM_INFO info)
        {
            int rc = 0;

            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;

                rc = HSMS.D_GetItem(ref smsg, (int)prilavel_format_type.prilavel_format_B, ref info.tid, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_A(ref smsg, ref info.text);
                break;
            }

            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }

        public static int EncodeS10F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg,
                (int)TMsgID.S10F2 / 0x100,       // stream
                (int)TMsgID.S10F2 % 0x100,       // function
                0,      // W_Bit
                16);	// buff size

            int rc = HSMS.D_PutItem(ref smsg, (int)prilavel_format_type.prilavel_format_B, ref ack, 1);
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return (int)eERROR.ERROR;
            }

            return (int)eERROR.SUCCESS;
        }
        
    }
}
