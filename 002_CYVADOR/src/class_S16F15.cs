/*
 * Converts stream 16 function 15 and 16 messages between HSMS item streams and the program's
 * record types. Decoders call HSMS.D_InitItemGet and then walk the message with the HSMS.D_Get*
 * readers. Encoders call HSMS_LIB.setup_DSHMSG with a 4096-byte buffer and then append items with
 * the HSMS.D_Put* writers. Each method runs its steps inside a while (true) that ends with break,
 * so the first negative return code skips the remaining steps and reaches a single failure check
 * that returns -1. In both directions the body of each project entry is handled by class_S16F11
 * (DecodePrj and EncodePrj), so this file only lays out the outer L[2]{dataid, L[n]{L[6]...}}
 * frame.
 */
namespace CYVADOR
{
    public class class_S16F15
    {
        static int BUFF_SIZE = 4096;
        /// <summary>
        /// Expects L[2]{dataid, L[n]{L[6] project}}. The list is created when null and otherwise
        /// cleared, so entries from an earlier call never mix with the new ones. The data id is
        /// read into a local that is not kept. Its format comes from HSMS_LIB.get_dataid_format,
        /// the same source EncodeS16F15 uses when writing.
        /// </summary>
        public static int DecodeS16F15(ref DSHMSG smsg , ref TPRJ_LIST list)
        {
            if (list == null) list = new TPRJ_LIST();
            else list.clear();
            int rc = 0;
            uint prj_dataid = 0; 

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref prj_dataid, 1);
                if (rc <= 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                // When the count is 0 no array is allocated, so callers must rely on prj_count
                // rather than on prj_list.
                list.prj_count = rc;
                if (rc > 0)
                {
                    list.prj_list = new TPRJ_INFO[rc];
                    for (int loop = 0; loop < list.prj_count; loop++)
                    {
                        list.prj_list[loop] = new TPRJ_INFO();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 6);
                        // A break here only leaves the for loop. The rc check after the loop
                        // carries the negative code out of the while.
                        if (rc < 0) break;
                        rc = class_S16F11.DecodePrj(ref smsg, ref list.prj_list[loop]);
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;
                }
                break;
            } // while

            // On failure, the projects decoded so far stay in list. Only the return value reports
            // the error.
            if (rc < 0) return -1;
            return 0;
        }
        /// <summary>
        /// Writes L[2]{L[n] ASCII project ids, L[2]{boolean acka, L[m]{L[2]{U1 errcode, ASCII
        /// errtext}}}}. prj_list must hold at least prj_count entries, and err_list.err_list must
        /// hold at least err_count entries.
        /// </summary>
        public static int EncodeS16F16(ref DSHMSG smsg , TMPRJ_ERR_INFO erinfo)
        {
            int rc = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 16, 0, BUFF_SIZE);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, erinfo.prj_count);
                if (rc < 0) break;

                for (int loop = 0; loop < erinfo.prj_count; loop++)
                {
                    rc = HSMS.D_PutITEM_A(ref smsg, erinfo.prj_list[loop]);
                    if (rc < 0) break;
                }
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref erinfo.acka, 1);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                if (rc < 0) break;
                for (int loop = 0; loop < erinfo.err_count; loop++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list.err_list[loop].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list.err_list[loop].errtext);
                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0) return -1;
            return 0;
        }
        /// <summary>
        /// Each project is written as an L[6] header followed by class_S16F11.EncodePrj, which has
        /// to supply exactly those six items. The data id comes from HSMS_LIB.get_dataid(16). On
        /// failure the message buffer is released through DSH_Malloc.FreeMemory before returning
        /// -1.
        /// </summary>
        public static int EncodeS16F15(ref DSHMSG smsg , TPRJ_LIST list)
        {
            int rc = 0;
            uint pid = HSMS_LIB.get_dataid(16);
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 15, 1, BUFF_SIZE);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref pid, 1);
                if (rc <= 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, list.prj_count);
                if (rc < 0) break;
                if (list.prj_count > 0)
                {
                    for (int loop = 0; loop < list.prj_count; loop++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 6);
                        if (rc < 0) break;
                        rc = class_S16F11.EncodePrj(ref smsg, list.prj_list[loop]);
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;
                }
                break;
            } // while

            if (rc < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Mirrors EncodeS16F16 field for field. Every array is sized from the list count read out
        /// of the message. erinfo is used without a null check, so the caller must pass an existing
        /// object.
        /// </summary>
        public static int DecodeS16F16(ref DSHMSG smsg , ref TMPRJ_ERR_INFO erinfo)
        {
            int rc = 0;
            
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                erinfo.prj_count = rc;
                // Unlike DecodeS16F15, a zero-length list still gets an empty array here, so
                // prj_list is never left unset after this step.
                erinfo.prj_list = new string[rc];
                for (int loop = 0; loop < erinfo.prj_count; loop++)
                {
                    rc = HSMS.D_GetITEM_A(ref smsg, ref erinfo.prj_list[loop]);
                    if (rc < 0) break;
                }
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref erinfo.acka, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                erinfo.err_count = rc;
                // The error container is replaced on every call, so errors from an earlier decode
                // are dropped even before any clear.
                erinfo.err_list = new TERR_INFO_LIST();
                erinfo.err_list.err_list = new TERR_INFO[rc];
                for (int loop = 0; loop < erinfo.err_count; loop++)
                {
                    erinfo.err_list.err_list[loop] = new TERR_INFO();
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list.err_list[loop].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list.err_list[loop].errtext);
                    if (rc < 0) break;
                }

                break;
            }
            if (rc < 0)
            {
                // Clearing on failure makes sure a partly decoded reply is never handed back
                // together with its -1.
                erinfo.clear();
                return -1;
            }
            return 0;
        }
    } // class class_S16F15
}
