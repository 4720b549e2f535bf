/*
 * Encodes and decodes the S6F15 event report request, which carries one CEID, and its S6F16 reply,
 * whose body class_report_lib builds and reads. The CEID format comes from
 * HSMS_LIB.get_CEID_format on both sides.
 */
namespace CYVADOR
{
    using System;

    using PRILAVEL_COM_LIB_HSMS;
    
    public class class_S6F15
    {
        public static int DecodeS6F15(ref DSHMSG smsg, ref UInt32 ceid)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Always returns 0. When the event can't be encoded, the message is rebuilt in a 128-byte
        /// buffer as L,3 of DATAID, the requested CEID and an empty report list.
        /// </summary>
        public static int EncodeS6F16(ref DSHMSG smsg, UInt32 ceid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 16, 0, BUFF_SIZE);
            int ret = class_report_lib.encode_ce_info(ref smsg, ceid, 16, 0);
            if (ret < 0)
            {
                if (ret < 0)
                {
                    UInt32 dataid = HSMS_LIB.get_dataid(6);
                    HSMS_LIB.free_DSHMSG(ref smsg);
                    HSMS_LIB.setup_DSHMSG(ref smsg, 6, 16, 0, 128);
                    HSMS.D_PutITEM_L(ref smsg, 3);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
                    HSMS.D_PutITEM_L(ref smsg, 0);
                }
            }
            return 0;
        }

        public static int EncodeS6F15(ref DSHMSG smsg, UInt32 ceid)
        {
            // Request with the reply bit set; on a write failure the buffer is freed and -1
            // returned.
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 15, 1, BUFF_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int DecodeS6F16(ref DSHMSG smsg, ref TCE_CONTENT t_info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = class_report_lib.decode_ce_info(ref smsg, ref t_info);
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Buffer size for the S6F15 and S6F16 messages built here.
        /// </summary>
        private static int BUFF_SIZE = 32768;
    }
}
