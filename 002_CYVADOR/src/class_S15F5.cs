/*
 * Encodes and decodes SECS stream 15 functions 5 and 6: a rename request carrying two ASCII
 * strings, and a reply carrying an acknowledge code with a list of error entries. Each encoder
 * sets up a DSHMSG with the stream, the function and a flag of 1 for the request or 0 for the
 * reply, then appends items; on a negative return it frees the message and returns -1. Each
 * decoder resets the item read position and reads the items in the same order, stopping at the
 * first failure.
 */
using CYVADOR;

namespace CYVADOR
{
    public class class_S15F5
    {
        /// <summary>
        /// Initial buffer size for both messages, smaller than the 4096 used by the stream 15
        /// function 7 and 9 classes.
        /// </summary>
        private static int BUFF_SIZE = 256;
        public static int EncodeS15F5(ref DSHMSG smsg, TRCP_RENAME_INFO info)
        {
            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 5, 1, BUFF_SIZE);
            // The body is a two-item list: the current name spec from rmnsspec followed by the new
            // name from rmnewns.
            rc = HSMS.D_PutITEM_L(ref smsg, 2);
            rc |= HSMS.D_PutITEM_A(ref smsg, info.rmnsspec);
            rc |= HSMS.D_PutITEM_A(ref smsg, info.rmnewns);
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }
        /// <summary>
        /// info is used as given, so the caller must pass a non-null object; DecodeS15F6, by
        /// contrast, creates its own when null.
        /// </summary>
        public static int DecodeS15F5(ref DSHMSG smsg, ref TRCP_RENAME_INFO info)
        {
            int rc = 0;
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rmnsspec);
                if (rc < 0) break;
                // The result of this last read is tested after the loop together with the earlier
                // ones.
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rmnewns);
                break;
            }

            if (rc < 0) return -1;

            return 0;
        }
        public static int EncodeS15F6(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
        {
            int rc;
            while (true) {
                HSMS_LIB.setup_DSHMSG(ref smsg, 15, 6, 0, BUFF_SIZE);
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rmack, 1);
                if (rc < 0) break;
                // The error-list header carries err_count, then each entry is a two-item list
                // whose code uses the format from get_errcode_format rather than a fixed U1.
                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                if (rc < 0) break;
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);
                    if (rc < 0) break;
                }
                break;
            }
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }
        public static int DecodeS15F6(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
        {
            int rc = 0;
            // A null rsp_info is replaced by a new TRCP_ERR_INFO, which reaches the caller through
            // the ref parameter.
            if (rsp_info == null) { rsp_info = new TRCP_ERR_INFO(); }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0)
                    break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rmack, 1);
                if (rc < 0)
                    break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0)
                    break;
                // For example a list header of 3 gives err_count 3 and an err_list of three new
                // TERR_INFO, each filled from a two-item list of code and text.
                rsp_info.err_count = rc;
                if (rc > 0)
                {
                    rsp_info.err_list = new TERR_INFO[rc];
                    for (int i= 0; i < rsp_info.err_count; i++)
                    {
                        rsp_info.err_list[i] = new TERR_INFO();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);
                        if (rc < 0)
                            break;
                        // If a later entry fails, entries already read stay in err_list and
                        // err_count still holds the header count.
                        rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].errtext);
                        if (rc < 0)
                            break;
                    }
                }
                break;
            }
            if (rc < 0) {
                return -1;
            }
            return 0;
        }
    }
}
