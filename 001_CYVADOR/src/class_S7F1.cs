/*
 * Builds and parses S7F1 and S7F2. S7F1 is L,2 of an ASCII ppid and a U4 length, taken from or
 * stored into a TPPINQ_INFO. S7F2 is a single Binary ack.
 */
namespace CYVADOR
{
    public class class_S7F1
    {
        static int BUFF_SIZE = 1000;


        /// <summary>
        /// info.ppid is reset to an empty string before reading. On failure -1 is returned, and
        /// info may still hold values read before the failing item.
        /// </summary>
        public static int DecodeS7F1(ref DSHMSG smsg, ref TPPINQ_INFO info)
        {
            int rv = 0;

            HSMS.D_InitItemGet(ref smsg);
            rv = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (rv >= 0)
            {
                info.ppid = "";
                rv = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);
                if (rv >= 0)
                {
                    rv = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.length, 1);
                }
            }
            if (rv < 0) return -1;
            return 0;

        }

        /// <summary>
        /// Each put runs only if the previous one succeeded, and the first failure returns -1.
        /// </summary>
        public static int EncodeS7F1(ref DSHMSG smsg, TPPINQ_INFO info)
        {
            int rv = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 1, 1, BUFF_SIZE);

            rv = HSMS.D_PutITEM_L(ref smsg, 2);
            if (rv >= 0)
            {
                rv = HSMS.D_PutITEM_A(ref smsg, info.ppid);
                if (rv >= 0)
                {
                    rv = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.length, 1);
                }
            }
            if (rv < 0) return -1;
            return 0;
        }

        public static int DecodeS7F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref ack, 1);
            if (rv < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Reply buffer of size 16; the put result is ignored.
        /// </summary>
        public static int EncodeS7F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 2, 0, 16);
            HSMS.D_PutItem(ref smsg, SECSType.Binary, ref ack, 1);
            return 0;
        }
    }
}
