/*
 * Wraps class_report_lib for S6F11 and S6F12. The S6F11 body is produced by encode_ce_info and
 * parsed by decode_ce_info, while S6F12 carries a single Binary ack.
 */
namespace CYVADOR
{
    public class class_S6F11
    {
        /// <summary>
        /// The size goes into class_report_lib's shared BUFF_SIZE, not into a field of this class.
        /// </summary>
        public static void set_S6F11_MSG_size(int buff_size)
        {
            class_report_lib.BUFF_SIZE = buff_size;
        }

        public static int EncodeS6F11(ref DSHMSG smsg, uint ceid)
        {
            // encode_ce_info gets function 11 and a final 1 here, where EncodeS6F16 passes 16 and
            // 0. On failure the message is freed and -1 returned.
            int rv = class_report_lib.encode_ce_info(ref smsg, ceid, 11, 1);            //Encode S6F11
            if (rv < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int DecodeS6F12(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref ack, 1);
            if (rv < 0) return -1;
            return 0;
        }

        public static int DecodeS6F11(ref DSHMSG smsg, ref TCE_CONTENT t_info)
        {
            return class_report_lib.decode_ce_info(ref smsg, ref t_info);
        }

        public static int EncodeS6F12(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 12, 0, 10);
            int rv;
            rv = HSMS.D_PutItem(ref smsg, SECSType.Binary, ref ack, 1);                  //send ack
            if (rv < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
    }
}
