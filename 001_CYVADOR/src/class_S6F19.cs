/*
 * Builds and parses S6F19 requests, which carry one RPID, and S6F20 replies. The S6F20 body is
 * encoded and decoded by class_report_lib through encode_rp_info and decode_rp_info.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S6F19
    {

        /// <summary>
        /// Buffer size for S6F19 and for the first S6F20 attempt; set_S6F19_MSG_size replaces it.
        /// </summary>
        static int BUFF_SIZE = 32768;

        public static void set_S6F19_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }


        public static int DecodeS6F19(ref DSHMSG smsg, ref uint rpid)
        {
            HSMS.D_InitItemGet(ref smsg);

            int rv = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
            if (rv < 0) return -1;

            return 0;
        }

        public static int EncodeS6F20(ref DSHMSG smsg, uint rpid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 20, 0, BUFF_SIZE);

            int rv = class_report_lib.encode_rp_info(ref smsg, rpid, 0);
            // When the report cannot be encoded, the buffer is released and the reply rebuilt as
            // an empty list. The caller still gets a sendable S6F20, and 0 is returned.
            if (rv < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);                                // clear old buffer
                HSMS_LIB.setup_DSHMSG(ref smsg, 6, 20, 0, 32);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }
           
            return 0;
        }

        public static int EncodeS6F19(ref DSHMSG smsg, uint rpid)
        {
            
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 19, 1, BUFF_SIZE);

            int rv = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
            if (rv < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// The caller supplies the rpid of the request. It is handed to decode_rp_info with a final
        /// 0, matching the call in EncodeS6F20.
        /// </summary>
        public static int DecodeS6F20(ref DSHMSG smsg, uint rpid, ref TRP_CONTENT t_info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = class_report_lib.decode_rp_info(ref smsg, ref t_info, rpid, 0);
            if (rv < 0) return -1;
            return 0;
        }

    }
}
