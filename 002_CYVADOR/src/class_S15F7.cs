/*
 * Handles SECS stream 15 functions 7 and 8: the request is a single ASCII object spec, and the
 * reply is a two-item list of a U4 space value and a nested acknowledge-plus-errors list. Encoders
 * set up 4096-byte messages and free them when any put fails. Decoders fill the given or a newly
 * created object and return -1 at the first negative item result.
 */
using CYVADOR;

namespace CYVADOR
{
    public class class_S15F7 {
        private static int BUFF_SIZE = 4096;
        public static int EncodeS15F7(ref DSHMSG smsg, string objspec)
        {
            int rc = 0;
            // The request is set up with a flag of 1; the F8 reply in EncodeS15F8 passes 0.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 7, 1, BUFF_SIZE);
            rc = HSMS.D_PutITEM_A(ref smsg, objspec);
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        public static int DecodeS15F7(ref DSHMSG smsg,ref string objspec)
        {
            // No D_InitItemGet call is made in this method, so the read starts at whatever
            // position the message already has; the caller must set it.
            if (objspec == null) objspec = "";
            int rc = HSMS.D_GetITEM_A(ref smsg, ref objspec);
            if (rc < 0) return -1;
            return 0;
        }
        public static int EncodeS15F8(ref DSHMSG smsg, TRCP_S15F8_INFO rsp_info)
        {
            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 8, 0, BUFF_SIZE);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                // rmspace goes out as one U4 value, followed by a nested two-item list holding the
                // acknowledge and the error list.
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U4, ref rsp_info.rmspace, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rcp_rsp.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.rcp_rsp.err_count);
                if (rc < 0) break;
                // Each error entry is written as a U1 code and ASCII text; err_list must hold at
                // least err_count entries.
                for (int i = 0; i < rsp_info.rcp_rsp.err_count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rcp_rsp.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcp_rsp.err_list[i].errtext);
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
        public static int DecodeS15F8(ref DSHMSG smsg, ref TRCP_S15F8_INFO info)
        {
            int rc = 0;
            // Only info itself is created on null; rcp_rsp is not created here, unlike
            // DecodeS15F10, so the info object must already supply it.
            if (info == null) { info = new TRCP_S15F8_INFO(); }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U4, ref info.rmspace, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rcp_rsp.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                // The count is stored before the list is built; with zero entries err_list is left
                // untouched.
                info.rcp_rsp.err_count = rc;
                if (rc > 0)
                {
                    info.rcp_rsp.err_list = new TERR_INFO[rc];
                    for (int i= 0; i < info.rcp_rsp.err_count; i++)
                    {
                        info.rcp_rsp.err_list[i] = new TERR_INFO();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rcp_rsp.err_list[i].errcode, 1);
                        if (rc < 0) break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_rsp.err_list[i].errtext);
                        // A break here only leaves the for loop; the negative rc is carried out
                        // through the outer break to the -1 return.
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
