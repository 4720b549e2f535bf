/*
 * Builds and parses S7F17 and S7F18. S7F17 is a list of ASCII ppids mapped to a TPPID_LIST whose
 * count equals the list length. S7F18 is a single Binary ack.
 */
namespace CYVADOR
{
    public class class_S7F17
    {
        static int BUFF_SIZE = 1024;

        /// <summary>
        /// count and ppid_list are set from the list header before any string is read. After a
        /// failed read, count can exceed the number of filled entries, and -1 is returned.
        /// </summary>
        public static int DecodeS7F17(ref DSHMSG smsg, ref TPPID_LIST list)
        {
            int rv = 0;

            HSMS.D_InitItemGet(ref smsg);
            rv = HSMS.D_GetITEM_L(ref smsg);
            if (rv >= 0)
            {
                list.count = rv;
                list.ppid_list = new string[rv];
                for (int i = 0; i < list.count; i++)
                {
                    rv = HSMS.D_GetITEM_A(ref smsg, ref list.ppid_list[i]);
                    if (rv < 0) break;
                }
            }
            if (rv < 0) return -1;
            return 0;
        }

        public static int EncodeS7F18(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 18, 0, 16);
            HSMS.D_PutItem(ref smsg, SECSType.Binary, ref ack, 1);
            return 0;
        }

        /// <summary>
        /// Writes list.count strings from ppid_list, so ppid_list must hold at least count entries.
        /// On failure the buffer is released through PRILAVEL_Malloc and -1 returned.
        /// </summary>
        public static int EncodeS7F17(ref DSHMSG smsg, TPPID_LIST list)
        {
            int rv = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 17, 1, BUFF_SIZE);




            rv = HSMS.D_PutITEM_L(ref smsg, list.count);
            if (rv >= 0)
            {
                for (int i = 0; i < list.count; i++)
                {
                    rv = HSMS.D_PutITEM_A(ref smsg, list.ppid_list[i]);
                    if (rv < 0) break;
                }
            }
            if (rv < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        public static int DecodeS7F18(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref ack, 1);
            if (rv < 0) return -1;
            return 0;
        }
    }
}
