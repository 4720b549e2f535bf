/*
 * Encodes and decodes S7F1, an inquiry that carries a process program id and a U4 length as a
 * two-item list, along with its single-byte S7F2 reply. Decoder and encoder walk the same order:
 * id first, then length.
 */
using BelviRen;

namespace CYVADOR
{
    public class class_S7F1
    {
        const int BUFF_SIZE = 1000;
        public static int DecodeS7F1(ref DSHMSG smsg, ref TPPINQ_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                // The id is cleared before reading, so a failed read does not leave an earlier
                // value in place.
                info.ppid = "";
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);
                if (ret < 0)
                {
                    break;
                }
                // Reading the length is the last step, so once the id has been read, its result
                // alone decides success.
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.length, 1);
                break;
            }
            if (ret < 0) return -1;
            return 0;

        }
        public static int EncodeS7F1(ref DSHMSG smsg, TPPINQ_INFO info)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 1, 1, BUFF_SIZE);
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.ppid);
                if (ret < 0)
                {
                    break;
                }
                // In the encoder too, the length write is the last step, so its result alone
                // decides whether -1 is returned.
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.length, 1);
                break;
            }
            if (ret < 0) return -1;
            return 0;

        }
        public static int DecodeS7F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;

        }
        public static int EncodeS7F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 2, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }

    }
}
