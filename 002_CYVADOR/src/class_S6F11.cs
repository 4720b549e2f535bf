/*
 * Encodes and decodes S6F11 event reports and S6F12 acknowledges. The report body is built and
 * parsed by class_report_lib's ce_info routines, while the acknowledge is one 1-byte item.
 */
namespace CYVADOR
{
    using System;

    using PRILAVEL_COM_LIB_HSMS;
    
    public class class_S6F11
    {
        /// <summary>
        /// On an encode failure the message is freed and -1 returned.
        /// </summary>
        public static int EncodeS6F11(ref DSHMSG smsg, UInt32 ceid)
        {
            int ret = class_report_lib.encode_ce_info(ref smsg, ceid, 11, 1);
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int DecodeS6F12(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = (int)HSMS.D_GetItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;
        }

        public static int DecodeS6F11(ref DSHMSG smsg, ref TCE_CONTENT t_info)
        {
            return class_report_lib.decode_ce_info(ref smsg, ref t_info);
        }

        public static int EncodeS6F12(ref DSHMSG smsg, int ack)
        {
            // The 10-byte buffer holds the single acknowledge item; on a write failure the buffer
            // is freed and -1 returned.
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 12, 0, 10);
            var ret = HSMS.D_PutItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref ack, 1);
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
    }
}
