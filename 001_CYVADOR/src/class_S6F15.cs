/*
 * Builds and parses S6F15 requests and S6F16 replies. S6F15 carries a single CEID in the
 * configured format. The S6F16 body comes from class_report_lib.encode_ce_info and is parsed back
 * by decode_ce_info into a TCE_CONTENT.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S6F15
    {
        /// <summary>
        /// Buffer size for S6F15 and for the first S6F16 attempt; set_S6F15_MSG_size replaces it.
        /// </summary>
        static int BUFF_SIZE = 32768;

        public static void set_S6F15_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }


        public static int DecodeS6F15(ref DSHMSG smsg, ref uint ceid)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
            if (rv < 0) return -1;
            return 0;
        }

        public static int EncodeS6F16(ref DSHMSG smsg, uint ceid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 16, 0, BUFF_SIZE);

            int rv = class_report_lib.encode_ce_info(ref smsg, ceid, 16, 0);
            // If the report cannot be encoded, the message is rebuilt in a size-128 buffer as L,3
            // of DATAID, the requested CEID and an empty list. A reply is therefore still produced
            // and 0 returned.
            if (rv < 0)
            {
                uint dataid = HSMS_LIB.get_dataid(6);
                HSMS_LIB.free_DSHMSG(ref smsg);
                HSMS_LIB.setup_DSHMSG(ref smsg, 6, 16, 0, 128);
                HSMS.D_PutITEM_L(ref smsg, 3);
                HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }

            return 0;
        }

        public static int EncodeS6F15(ref DSHMSG smsg, uint ceid)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 15, 1, BUFF_SIZE);
            int rv = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);
            if (rv < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int DecodeS6F16(ref DSHMSG smsg, ref TCE_CONTENT t_info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = class_report_lib.decode_ce_info(ref smsg, ref t_info);
            if (rv < 0) return -1;
            return 0;
        }

    }
}
