/*
 * Encodes and decodes the S6F19 individual report request, which carries one RPID, and its S6F20
 * reply, whose body class_report_lib.encode_rp_info and decode_rp_info handle.
 */
namespace CYVADOR
{
    using System;
    
    using PRILAVEL_COM_LIB_HSMS;

    public class class_S6F19
    {
        public static int DecodeS6F19(ref DSHMSG smsg, ref UInt32 rpid)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Always returns 0; if the report can't be encoded, the buffer is freed and the message
        /// rebuilt in 32 bytes as an empty list.
        /// </summary>
        public static int EncodeS6F20(ref DSHMSG smsg, UInt32 rpid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 20, 0, BUFF_SIZE);
            int ret = class_report_lib.encode_rp_info(ref smsg, rpid, 0);
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                HSMS_LIB.setup_DSHMSG(ref smsg, 6, 20, 0, 32);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }
            return 0;
        }

        /// <summary>
        /// Sets the reply bit; frees the buffer and returns -1 if the RPID item can't be written.
        /// </summary>
        public static int EncodeS6F19(ref DSHMSG smsg, UInt32 rpid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 19, 1, BUFF_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Returns -1 when decode_rp_info fails, otherwise 0.
        /// </summary>
        public static int DecodeS6F20(ref DSHMSG smsg, UInt32 rpid, ref TRP_CONTENT t_info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = class_report_lib.decode_rp_info(ref smsg, ref t_info, rpid, 0);
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Buffer size for the S6F19 and S6F20 messages built here.
        /// </summary>
        private static int BUFF_SIZE = 32768;
    }
}
