/*
 * Builds and parses SECS stream 15 functions 9 and 10: the request is a single ASCII object spec,
 * and the reply is a three-item list of a U1 rcpstat, an ASCII rcpver and a nested
 * acknowledge-plus-errors list. Encoders use 4096-byte buffers and release them when any put
 * fails. Decoders reset the read position, create the info object when null and return -1 at the
 * first negative result.
 */
using CYVADOR;

namespace CYVADOR
{
    public class class_S15F9
    {
        private static int BUFF_SIZE = 4096;
        public static int EncodeS15F9(ref DSHMSG smsg, string objspec)
        {
            int rc = 0;
            // The request is set up with a flag of 1; the F10 reply passes 0.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 9, 1, BUFF_SIZE);
            rc = HSMS.D_PutITEM_A(ref smsg, objspec);
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        public static int DecodeS15F9(ref DSHMSG smsg, ref string objspec)
        {
            if (objspec == null) objspec = "";
            // Resetting the read position first makes the read start at the first item no matter
            // what was read from smsg before.
            HSMS.D_InitItemGet(ref smsg);
            int rc = HSMS.D_GetITEM_A(ref smsg, ref objspec);
            if (rc < 0) return -1;
            return 0;
        }
        public static int EncodeS15F10(ref DSHMSG smsg,TRCP_S15F10_INFO rsp_info)
        {
            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 10, 0, BUFF_SIZE);
            while (true) {
                // Three items follow: rcpstat, rcpver, then the two-item acknowledge list.
                rc = HSMS.D_PutITEM_L(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rcpstat, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcpver);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rcp_rsp.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.rcp_rsp.err_count);
                if (rc < 0) break;
                // Each error entry is a two-item list of a U1 code and ASCII text, err_count of
                // them taken from err_list.
                for (int i = 0; i < rsp_info.rcp_rsp.err_count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref rsp_info.rcp_rsp.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcp_rsp.err_list[i].errtext);
                }
                break;
            }
            // On failure the partly built message is freed, so smsg must not be sent or reused.
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        public static int DecodeS15F10(ref DSHMSG smsg, ref TRCP_S15F10_INFO info)
        {
            int rc = 0;
            if (info == null) { info = new TRCP_S15F10_INFO(); }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rcpstat, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rcpver);

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                // A fresh TRCP_ERR_INFO replaces any existing rcp_rsp, so error data already in
                // info is dropped before the acknowledge is read.
                info.rcp_rsp = new TRCP_ERR_INFO();
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.rcp_rsp.rmack, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                // For example a list header of 2 gives err_count 2 and two TERR_INFO entries, each
                // read from a two-item list of code and text.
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
                        // A break here only leaves the for loop; the negative rc then passes the
                        // outer break and produces -1.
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
