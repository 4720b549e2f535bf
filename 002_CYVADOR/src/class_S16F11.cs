/*
 * Encodes and decodes SECS stream 16 function 11 process job requests and their function 12
 * replies. DecodeS16F11 and EncodeS16F11 handle the seven-item outer list and the DATAID, and they
 * delegate the remaining six items to DecodePrj and EncodePrj, which must walk the same order: job
 * id, material-format byte, carrier or material list, three-item recipe list, process-start flag
 * and pause event list. The F12 pair wraps DecodeS16Fxx and EncodeS16Fxx, which handle only the
 * body of job id, acknowledge and error list, so header setup and the read-position reset happen
 * in the wrappers. Failures return -1; decoders clear info and encoders release the buffer.
 */
using System;
using CYVADOR;

namespace CYVADOR
{
    public class class_S16F11
    {
        private static int BUFF_SIZE = 4096;
        /// <summary>
        /// Caps how much data is read for a single recipe attribute value, and sizes the unmanaged
        /// scratch buffer that DecodePrj allocates for it.
        /// </summary>
        private static int O_SIZE = 1000;
        public static int DecodeS16F11(ref DSHMSG smsg, ref TPRJ_INFO info)
        {
            // A reused info is cleared so that no fields from an earlier job survive the decode.
            if (info == null) info = new TPRJ_INFO();
            else info.clear();

            int rc;
            uint dataid = 0;
            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                // Seven items: the DATAID, then the six that DecodePrj reads, namely prjid, mf,
                // the carrier or material list, the recipe list, prprocessstart and the pause CEID
                // list.
                rc = HSMS.D_GetITEM_LX(ref smsg, 7);
                if (rc < 0) break;
                // The DATAID is read into a local and then discarded. A return of 0 also ends
                // decoding, but because rc is not negative the method returns 0 without calling
                // DecodePrj.
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rc <= 0) break;
                rc = DecodePrj(ref smsg, ref info);
                break;
            }

            if (rc < 0) return -1;

            return 0;
        }
        /// <summary>
        /// Reads from the current position, which must be just after the DATAID. One scratch buffer
        /// is used for all attribute values, and info is cleared on any failure.
        /// </summary>
        public static int DecodePrj(ref DSHMSG smsg,ref TPRJ_INFO info)
        {
            int rc = 0,ncount,ii,kk,mm;
            IntPtr data_buf = DSH_Malloc.AllocMem(O_SIZE, 9130);
            while (true)
            {
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.B, ref info.mf, 1);
                if (rc < 0) break;
                // mf selects the shape of the material list: carriers with slot ids, or a flat
                // list of material ids; any other value fails with -1.
                if (info.mf == class_const.MF_CARRIER)
                {
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0) break;
                    // For example a header of 2 gives car_count 2, and each carrier is a two-item
                    // list of carid and a list of U1 slot ids; a carrier with 3 slots gets a
                    // slot_list of 3.
                    ncount = info.car_count = rc;
                    if (info.car_count > 0)
                    {
                        info.car_list = new TCAR_INFO[ncount];
                        for (ii=0; ii < ncount; ii++)
                        {
                            info.car_list[ii] = new TCAR_INFO();
                            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rc < 0) break;
                            rc = HSMS.D_GetITEM_A(ref smsg, ref info.car_list[ii].carid);
                            if (rc < 0) break;
                            rc = HSMS.D_GetITEM_L(ref smsg);
                            if (rc < 0) break;
                            mm = info.car_list[ii].slot_count = rc;
                            // slot_list is allocated even for zero slots, so it is an empty array
                            // rather than left unset.
                            info.car_list[ii].slot_list = new TSLOT_INFO[mm];
                            for (kk = 0; kk < mm; kk++)
                            {
                                info.car_list[ii].slot_list[kk] = new TSLOT_INFO();
                                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.car_list[ii].slot_list[kk].slotid, 1);
                                if (rc < 0) break;
                            }
                            // Carries a slot failure out of the carrier loop; the check after the
                            // loop then leaves the outer while.
                            if (rc < 0) break;
                        }

                        if (rc < 0) break;
                    }
                }
                else if (info.mf == class_const.MF_MATERIAL)
                {
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0) break;
                    info.mid_count = rc;
                    if (rc > 0)
                    {
                        // mid_list is sized to the header count, and each entry is read as an
                        // ASCII item.
                        info.mid_list = new string[rc];
                        for (ii = 0; ii < info.mid_count; ii++)
                        {
                            rc = HSMS.D_GetITEM_A(ref smsg, ref info.mid_list[ii]);
                            if (rc < 0) break;
                        }
                        if (rc < 0) break;
                    }
                }
                else
                {
                    rc = -1;
                    break;
                }
                // The recipe part is a three-item list: prrecipemethod as U1, rcpid, and the list
                // of parameter pairs.
                rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.prrecipemethod, 1);
                if (rc < 0) break;
                info.rcp_info = new TRCP_INFO();
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_info.rcpid);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                info.rcp_info.para_count = rc;
                if (rc > 0)
                {
                    info.rcp_info.attr_list = new TRCP_ATTR[rc];
                    for (ii = 0; ii < info.rcp_info.para_count; ii++)
                    {
                        info.rcp_info.attr_list[ii] = new TRCP_ATTR();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_info.attr_list[ii].attrid);
                        if (rc < 0) break;
                        // smsg.next holds the format code of the item about to be read. Storing it
                        // in format lets EncodePrj write the value back in the same type, and
                        // passing it to D_GetItem reads whatever type the sender used.
                        mm = info.rcp_info.attr_list[ii].format = smsg.next;

                        // The read is limited to O_SIZE. The returned count is kept as asize and,
                        // together with the format, converts the scratch buffer into attrdata.
                        rc = HSMS.D_GetItem(ref smsg, mm, data_buf, O_SIZE);
                        if (rc < 0) break;
                        info.rcp_info.attr_list[ii].asize = rc;
                        info.rcp_info.attr_list[ii].attrdata = class_data_lib.PtrToFormatData(data_buf, mm, rc, 5542);
                    }
                    if (rc < 0) break;
                }
                // After the parameters come the prprocessstart boolean and a list of pause CEIDs
                // read in the format from get_CEID_format.
                rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.BOOLEAN, ref info.prprocessstart, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                info.ceid_count = rc;
                if (rc > 0)
                {
                    info.ceid_count = rc;
                    info.pause_ceid_list = new uint[rc];
                    for (ii = 0; ii < info.ceid_count; ii++) {
                        rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.pause_ceid_list[ii], 1);
                        if (rc < 0) break;
                    }
                }
                break;
            }
            // The scratch buffer is freed after the loop, which is reached on every exit path
            // because each failure only breaks.
            DSH_Malloc.FreeMemory(data_buf);
            if (rc < 0)
            {
                // Clearing info on failure keeps the caller from seeing a half-filled job.
                info.clear();
                return -1;
            }
            return 0;
        }
        public static int EncodeS16F12(ref DSHMSG smsg,TPRJ_ERR_INFO info)
        {
            // The reply is set up with a flag of 0; the request in EncodeS16F11 uses 1.
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 12, 0, BUFF_SIZE);
            int rc = EncodeS16Fxx(ref smsg, info);
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Writes only the body, a list of prjid and a two-item list of acka and the error list;
        /// the caller sets up the header and frees the message on failure.
        /// </summary>
        public static int EncodeS16Fxx(ref DSHMSG smsg,TPRJ_ERR_INFO info)
        {
            int rc = 0;
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_A(ref smsg, info.prjid);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.BOOLEAN, ref info.acka, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, info.err_count);
                if (rc < 0) break;
                // Each error entry is a two-item list of a U1 code and text, err_count of them
                // taken from err_list.
                for (int i = 0; i < info.err_count; i++) {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, info.err_list[i].errtext);
                    if (rc < 0) break;
                }
                break;
            }
            if (rc < 0) return -1;
            return 0;
        }
        public static int EncodeS16F11(ref DSHMSG smsg, TPRJ_INFO info)
        {
            // The request is set up with a flag of 1.
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 11, 1, BUFF_SIZE);

            int rc;
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 7);
                if (rc < 0) break;
                // The DATAID comes from get_dataid(16) and is written in get_dataid_format, the
                // same format DecodeS16F11 reads it with.
                uint dataid = HSMS_LIB.get_dataid(16);
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rc < 0) break;
                rc = EncodePrj(ref smsg, info);
                break;
            }

            if (rc < 0)
            {
                // On failure only smsg.buffer is released, through DSH_Malloc.FreeMemory, rather
                // than through free_DSHMSG as EncodeS16F12 does.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Appends the six items after the DATAID in the order DecodePrj reads them. mf must be
        /// MF_CARRIER or MF_MATERIAL or the result is -1, and each count must not exceed its list
        /// length.
        /// </summary>
        public static int EncodePrj(ref DSHMSG smsg, TPRJ_INFO info)
        {
            int rc = 0;
            while (true) {
                rc = HSMS.D_PutITEM_A(ref smsg, info.prjid);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.B, ref info.mf, 1);
                if (rc < 0) break;
                int mm;
                if (info.mf == class_const.MF_CARRIER)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, info.car_count);
                    if (rc < 0) break;
                    int ncount = info.car_count;
                    if (info.car_count > 0) {
                        for (int i = 0; i < ncount; i++) {
                            rc = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (rc < 0) break;
                            rc = HSMS.D_PutITEM_A(ref smsg, info.car_list[i].carid);
                            if (rc < 0) break;
                            rc = HSMS.D_PutITEM_L(ref smsg, info.car_list[i].slot_count);
                            if (rc < 0) break;
                            mm = info.car_list[i].slot_count;
                            for (int j = 0; j < mm; j++) {
                                // Slot ids are written as U1, matching the decoder.
                                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.car_list[i].slot_list[j].slotid, 1);
                                if (rc < 0) break;
                            }
                            if (rc < 0) break;
                        }
                        if (rc < 0) break;
                    }
                }
                else if (info.mf == class_const.MF_MATERIAL)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, info.mid_count);
                    if (rc < 0) break;
                    if (info.mid_count > 0) {
                        for (int i = 0; i < info.mid_count; i++) {
                            rc = HSMS.D_PutITEM_A(ref smsg, info.mid_list[i]);
                            if (rc < 0) break;
                        }
                        if (rc < 0) break;
                    }
                }
                else
                {
                    rc = -1;
                    break;
                }
                rc = HSMS.D_PutITEM_L(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.prrecipemethod, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_A(ref smsg, info.rcp_info.rcpid);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, info.rcp_info.para_count);
                if (rc < 0) break;
                mm = info.rcp_info.para_count;
                if (rc > 0) {
                    for (int i = 0; i < info.rcp_info.para_count; i++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_PutITEM_A(ref smsg, info.rcp_info.attr_list[i].attrid);
                        if (rc < 0) break;
                        // Each value is written with its stored format and asize, so an attribute
                        // decoded by DecodePrj goes back out with the same type and length.
                        int format = info.rcp_info.attr_list[i].format;
                        rc = HSMS.D_PutItem(ref smsg, format, info.rcp_info.attr_list[i].attrdata, info.rcp_info.attr_list[i].asize);
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;
                }
                rc = HSMS.D_PutItem(ref smsg, HSMS.SECSI_FMT_CODE.BOOLEAN, ref info.prprocessstart, 1);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_L(ref smsg, info.ceid_count);
                if (rc < 0) break;
                if (info.ceid_count > 0) {
                    for (int i = 0; i < info.ceid_count; i++) {
                        // CEIDs use get_CEID_format, the same format the decoder reads them with.
                        rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.pause_ceid_list[i], 1);
                        if (rc < 0)
                            break;
                    }
                }
                break;
            }

            if (rc < 0)
            {
                return -1;
            }

            return 0;
        }
        public static int DecodeS16F12(ref DSHMSG smsg, ref TPRJ_ERR_INFO info)
        {
            // The read position is reset here because DecodeS16Fxx reads from the current
            // position.
            HSMS.D_InitItemGet(ref smsg);
            int rc = DecodeS16Fxx(ref smsg, ref info);
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// info must be non-null, since its fields are written directly and no object is created.
        /// err_list is allocated even for a zero count, and info is cleared on failure.
        /// </summary>
        public static int DecodeS16Fxx(ref DSHMSG smsg,ref TPRJ_ERR_INFO info)
        {
            int rc = 0;
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.BOOLEAN, ref info.acka, 1);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                // For example a header of 1 gives err_count 1 and an err_list of one TERR_INFO
                // filled from a two-item list of a U1 code and text.
                int ncount = info.err_count = rc;
                info.err_list = new TERR_INFO[ncount];
                for (int i = 0; i < info.err_count; i++)
                {
                    info.err_list[i] = new TERR_INFO();
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_GetItem(ref smsg, HSMS.SECSI_FMT_CODE.U1, ref info.err_list[i].errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.err_list[i].errtext);
                    if (rc < 0) break;
                }
                break;
            }

            if (rc < 0) {
                info.clear();
                return -1;
            }
            return 0;
        }
    }
}
