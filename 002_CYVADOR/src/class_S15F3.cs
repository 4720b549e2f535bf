/*
 * Builds and parses SECS stream 15 function 3 and 4 messages, moving recipe-action fields between
 * a DSHMSG buffer and the info objects through the HSMS item put and get calls. Each encoder sets
 * up the message header and buffer first, then appends items in exactly the order the matching
 * decoder reads them back, so both sides must change together. Each decoder resets the item read
 * position, fills the given object or a new one when null, and returns -1 at the first negative
 * item result.
 */
using CYVADOR;

namespace CYVADOR
{
    public class class_S15F3
    {
        private static int BUFF_SIZE = 1024;
        public static int EncodeS15F3(ref DSHMSG smsg, TRCP_ACT_INFO info)
        {
            int rc = 0;
            // The request is set up with a flag of 1, while the F4 reply in EncodeS15F4 passes 0.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 3, 1, BUFF_SIZE);
            rc = HSMS.D_PutITEM_L(ref smsg, 2);
            // OR-ing the return codes keeps the sign bit of any negative result, so the single
            // check after all three puts catches a failure in any of them.
            rc |= HSMS.D_PutITEM_A(ref smsg, info.rmnsspec);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rmnscmd, 1);
            if (rc < 0) return -1;
            return 0;
        }
        public static int DecodeS15F3(ref DSHMSG smsg, ref TRCP_ACT_INFO info)
        {
            int rc = 0;
            if (info == null) { info = new TRCP_ACT_INFO(); }
            HSMS.D_InitItemGet(ref smsg);

            // The loop body runs once; it exists only so that each failed step can break out to
            // the common return below.
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rmnsspec);
                if (rc < 0) break;
                // This last read is checked after the loop, where a negative rc from any step
                // becomes -1.
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rmnscmd, 1);
                break;
            }
            if (rc < 0) { return -1; }
            return 0;
        }
        public static int EncodeS15F4(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
        {
            int rc = 0;
            while (true) {
                HSMS_LIB.setup_DSHMSG(ref smsg, 15, 4, 0, BUFF_SIZE);
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                // Each error entry goes out as a two-item list of a U1 code and ASCII text;
                // err_count must not exceed the length of err_list.
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);
                    if (rc < 0) break;
                }
                break;
            }
            // The partly built buffer is released here, so the caller must not send or reuse smsg
            // after a -1.
            if (rc < 0) {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        public static int DecodeS15F4(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
        {
            int rc = 0;
            if (rsp_info == null) { rsp_info = new TRCP_ERR_INFO(); }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                // The count returned for the list header becomes err_count and sizes err_list;
                // with zero entries err_list is left as it was.
                rsp_info.err_count = rc;
                if (rc > 0)
                {
                    rsp_info.err_list = new TERR_INFO[rc];
                    for (int i= 0; i < rsp_info.err_count; i++)
                    {
                        rsp_info.err_list[i] = new TERR_INFO();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        // A break here only leaves the for loop; the negative rc then passes the
                        // outer break and produces the -1 return.
                        if (rc < 0) break;
                        rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);
                        if (rc < 0) break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].errtext);
                        if (rc < 0) break;
                    }
                }
                break;
            }
            if (rc < 0) { return -1; }
            return 0;
        }
    }
}
