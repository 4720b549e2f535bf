/*
 * Builds and parses the S10F1/S10F2 pair: S10F1 carries a binary ID and a text line as a two-item
 * list, and S10F2 carries one binary acknowledge code. Each encoder sets up smsg with stream 10,
 * its function number, the reply-expected flag and a buffer size, and releases the buffer itself
 * on failure. Decoders fill the caller's fields and return 0 or -1.
 */
namespace CYVADOR
{
    public class class_S10F1
    {
        static int BUFF_SIZE = 256;

        public static int EncodeS10F1(ref DSHMSG smsg, int tid, string text)
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 1, HSMS.TRUE_, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, 2);
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HsmsFmt.FMT_BINARY, ref tid, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, text);
                }
            }

            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (-1);
            }
            return 0;
        }

        public static int DecodeS10F2(ref DSHMSG smsg, ref int ack10)
        {
            // Item reading is set up before the first get, as in every decoder here.
            HSMS.D_InitItemGet(ref smsg);

            int ret = HSMS.D_GetItem(ref smsg, HsmsFmt.FMT_BINARY, ref ack10, 1);
            if (ret < 0)
            {
                return (-1);
            }

            return 0;
        }

        public static int DecodeS10F1(ref DSHMSG smsg, ref TTERM_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);

            // The body is read as a list with 2 expected items, followed by the binary ID and then
            // the text.
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);

            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HsmsFmt.FMT_BINARY, ref info.tid, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.text);
                }
            }

            if (ret < 0)
            {
                return (-1);
            }

            return 0;
        }

        public static int EncodeS10F2(ref DSHMSG smsg, int ack)
        {
            // The reply-expected flag is cleared and the buffer is sized to SEND_ID.ACK_SIZE; on
            // failure the raw buffer is freed directly.
            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 2, HSMS.FALSE_, SEND_ID.ACK_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HsmsFmt.FMT_BINARY, ref ack, 1);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return (-1);
            }

            return 0;
        }
    }
}
