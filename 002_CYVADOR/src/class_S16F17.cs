/*
 * Handles stream 16 functions 17 and 18. F17 carries a bare list of ASCII project ids, and F18
 * answers with those ids, an acknowledge boolean and a list of U1 code / ASCII text error pairs.
 * The F18 layout is the same one class_S16F15 uses for F16, and both read and fill TMPRJ_ERR_INFO.
 * The encoders set up the buffer and write the items, and on failure they release smsg.buffer. The
 * decoders reset their target first and clear it again on failure, so callers see either a whole
 * message or an empty record.
 */
namespace CYVADOR
{
    public class class_S16F17
    {
        static int BUFF_SIZE = 4096;
        /// <summary>
        /// The message is a single L[n] of ASCII ids with no wrapping list. info is created when
        /// null and otherwise cleared before reading.
        /// </summary>
        public static int DecodeS16F17(ref DSHMSG smsg , ref TPRJ_DEQ_INFO info)
        {
            if (info == null) info = new TPRJ_DEQ_INFO();
            else info.clear();

            int rc = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                // An empty list allocates no array and returns 0 with prj_count 0.
                info.prj_count = rc;
                if (rc > 0)
                {
                    info.prj_list = new string[rc];
                    for (int loop = 0; loop < info.prj_count; loop++)
                    {
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.prj_list[loop]);
                        // This break only leaves the for loop. Because the while always breaks
                        // right after it, the negative rc still reaches the failure check and
                        // clears info.
                        if (rc < 0) break;
                    }

                }
                break;
            } // while

            if (rc < 0)
            {
                info.clear();
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Writes L[2]{L[n] ASCII ids, L[2]{boolean acka, L[m]{L[2]{U1 errcode, ASCII errtext}}}}.
        /// The third setup_DSHMSG argument is 0 here, as in the other replies, and 1 for the
        /// odd-numbered primary messages.
        /// </summary>
        public static int EncodeS16F18(ref DSHMSG smsg , TMPRJ_ERR_INFO rsp_info)
        {
            int rc = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 18, 0, BUFF_SIZE);

            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.prj_count);
                if (rc < 0) break;
                // The negative case has already broken out above, so this block always runs once
                // execution gets here.
                if (rc >= 0)      // the status L[2] follows an empty PRJOBID list too
                {
                    for (int loop = 0; loop < rsp_info.prj_count; loop++)
                    {
                        rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.prj_list[loop]);
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;

                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref rsp_info.acka, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                    if (rc < 0) break;

                    // err_list.err_list is only read when err_count is above 0. A record with
                    // err_count 0 therefore encodes as L[0] even if err_list was never allocated.
                    for (int loop = 0; loop < rsp_info.err_count; loop++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list.err_list[loop].errcode, 1);
                        if (rc < 0) break;
                        rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list.err_list[loop].errtext);
                        if (rc < 0) break;
                    }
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
        /// Writes L[n] followed by one ASCII item per id. A prj_count of 0 gives an empty L[0].
        /// prj_list must hold at least prj_count entries.
        /// </summary>
        public static int EncodeS16F17(ref DSHMSG smsg , TPRJ_DEQ_INFO info)
        {
            int rc = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 17, 1, BUFF_SIZE);

            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, info.prj_count);
                if (rc < 0) break;
                for (int loop = 0; loop < info.prj_count; loop++)
                {
                    rc = HSMS.D_PutITEM_A(ref smsg, info.prj_list[loop]);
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
        /// Reads the layout EncodeS16F18 writes. rsp_info is created when null and otherwise
        /// cleared, then filled in message order.
        /// </summary>
        public static int DecodeS16F18(ref DSHMSG smsg , ref TMPRJ_ERR_INFO rsp_info)
        {
            if (rsp_info == null) rsp_info = new TMPRJ_ERR_INFO();
            else rsp_info.clear();

            int rc = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                rsp_info.prj_count = rc;
                // The id array is allocated even for a zero count, so prj_list is a usable empty
                // array afterwards.
                rsp_info.prj_list = new string[rc];
                for (int loop = 0; loop < rsp_info.prj_count; loop++)
                {
                    rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.prj_list[loop]);
                    if (rc < 0) break;
                }
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref rsp_info.acka, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                rsp_info.err_count = rc;
                // A new error container replaces any previous one, sized to the count read from
                // the message.
                rsp_info.err_list = new TERR_INFO_LIST();
                rsp_info.err_list.err_list = new TERR_INFO[rc];
                for (int loop = 0; loop < rsp_info.err_count; loop++)
                {
                    // Each entry is created before its items are read, so a failure part-way still
                    // leaves a non-null slot until the clear below.
                    rsp_info.err_list.err_list[loop] = new TERR_INFO();
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list.err_list[loop].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list.err_list[loop].errtext);
                    if (rc < 0) break;
                }

                break;
            } // while

            if (rc < 0)
            {
                rsp_info.clear();
                return -1;
            }
            return 0;
        }
    } // class class_S16F17
}
