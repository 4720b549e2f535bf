/*
 * Decodes and encodes the S16F11 request that creates one process job and its S16F12 reply, and
 * handles an incoming S16F11 by storing the job and answering it. DecodeS16F11 reads the outer
 * list and DATAID, then passes the read cursor to DecodePrj, which walks the job body.
 * EncodeS16F11 mirrors this through EncodePrj, and class_S16F15 reuses both body helpers for each
 * job in its list. Every decode step reads in order from the cursor that HSMS.D_InitItemGet
 * resets, so items must be read in exactly the order they were written. Each method chains its
 * calls through rtn, stops at the first negative return and reports PRILAVEL_ERR.COMM_ERR.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    /// <summary>
    /// S16F11/S16F12 Procedure를 처리하기 위한 클래스
    /// </summary>
    public class class_S16F11
    {
        /// <summary>
        /// Buffer size passed to setup_DSHMSG by both EncodeS16F11 and EncodeS16F12. It is shared
        /// by every encode in this class until set_S16F11_MSG_size replaces it.
        /// </summary>
        static int BUFF_SIZE = 16384;
        /// <summary>
        /// S16F11/F12 메시지 최대 크기 세팅
        /// </summary>
        /// <param name="buff_size">버퍼 크기</param>
        public static void set_S16F11_MSG_size(int buff_size)
        {
            // The new size is stored with no range check and applies to every later encode in this
            // class.
            BUFF_SIZE = buff_size;
        }

        /// <summary>
        /// Size of the scratch buffer that DecodePrj allocates. The same value is the limit passed
        /// when one recipe attribute value is read into that buffer.
        /// </summary>
        static int O_SIZE = 1000;
        /// <summary>
        /// 수신 메시지 decoding
        /// </summary>
        /// <param name="smsg">수신 메시지</param>
        /// <param name="info">메시지 내용을 담을 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F11(ref DSHMSG smsg, ref TPRJ_INFO info)
        {
            // A null info is replaced by a new object and an existing one is cleared, so the
            // caller never gets fields left over from an earlier message.
            if (info == null)
            {
                info = new TPRJ_INFO();
            }
            else
            {
                info.clear();
            }

            int rtn;
            uint dataid = 0;

            // Resets the read cursor to the start of the body. Each later D_Get call moves it
            // forward by one item.
            HSMS.D_InitItemGet(ref smsg);

            // Seven is DATAID plus the six job items that DecodePrj reads, the same six that
            // S16F15 wraps in a list of 6.
            rtn = HSMS.D_GetITEM_LX(ref smsg, 7);

            //DataID : uint
            if (rtn >= 0)
            {
                // DATAID is read in the format HSMS_LIB reports and then not used further. Only a
                // positive return goes on to the job body, so a return of 0 skips DecodePrj and
                // still yields NO_ERR.
                rtn = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rtn > 0)
                {
                    rtn = DecodePrj(ref smsg, ref info);
                }
            }

            if (rtn < 0)
            {
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// Reads the six job items that follow DATAID: job id, MF byte, material list, recipe list
        /// of 3, process-start flag and pause CEID list. It leaves the cursor just after the job so
        /// a caller can read the next job. On failure it clears info.
        /// </summary>
        public static int DecodePrj(ref DSHMSG smsg, ref TPRJ_INFO info)
        {
            int rtn = 0;
            int i,j;
            // Unmanaged scratch buffer that holds one recipe attribute value at a time. It is
            // released at error_define, which both fallthrough and every goto reach before the
            // method returns.
            IntPtr buff = PRILAVEL_Malloc.AllocMem(O_SIZE, 9130);

            rtn = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);

            //object id : asc
            if (rtn >= 0)
            {
                // MF is read as one binary byte and chooses which material-list shape comes next.
                rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref info.mf, 1);
                if (rtn >= 0)
                {
                    int i1, len;

                    //MF(S14) : char
                    if (info.mf == DVALUE.S14F13_MF_CAR)
                    {
                        // Carrier form: a list of carriers, where each carrier is a list of 2
                        // holding the carrier id and a list of U1 slot numbers.
                        rtn = HSMS.D_GetITEM_L(ref smsg);
                        if(rtn < 0)
                            goto error_define;
                        // With zero carriers no array is created and parsing jumps straight to the
                        // recipe part at gotoNext.
                        info.car_count = len = rtn;
                        if (info.car_count <= 0)
                            goto gotoNext;
                        
                        info.car_list = new TCAR_INFO[len];


                        for (i = 0; i < len; i++)
                        {
                            info.car_list[i] = new TCAR_INFO();

                            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rtn < 0)
                                break;

                            rtn = HSMS.D_GetITEM_A(ref smsg, ref info.car_list[i].carid);

                            if (rtn < 0)
                                break;

                            rtn = HSMS.D_GetITEM_L(ref smsg);
                            if (rtn < 0)
                                break;

                            // The slot count comes from the list header. For example, a header of
                            // 25 creates a 25-entry slot_list that is filled from 25 U1 items.
                            i1 = info.car_list[i].slot_count = rtn;

                            info.car_list[i].slot_list = new TSLOT_INFO[i1];
                            for (j = 0; j < i1; j++)
                            {
                                info.car_list[i].slot_list[j] = new TSLOT_INFO();
                                rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.car_list[i].slot_list[j].slotid, 1);

                                if (rtn < 0)
                                    break;
                            }//for (j = 0; j < i1; j++)
                            // A failure inside the slot loop only breaks that loop. This check
                            // carries the break out of the carrier loop, and the check after the
                            // loop sends control to error_define.
                            if (rtn < 0)
                                break;

                        }//for (i = 0; i < len; i++)
                        if (rtn < 0)
                            goto error_define;

                    }//if (info.mf == DVALUE.S14F13_MF_CAR)
                    else if (info.mf == DVALUE.S14F13_MF_MID)
                    {
                        // Material-id form: a flat list of ASCII ids, one string per entry.
                        rtn = HSMS.D_GetITEM_L(ref smsg);
                        if (rtn < 0)
                            goto error_define;

                        info.mid_count = len = rtn;
                        if (rtn > 0)
                        {

                            info.mid_list = new string[rtn];
                            for (i1 = 0; i1 < info.mid_count; i1++)
                            {
                                rtn = HSMS.D_GetITEM_A(ref smsg, ref info.mid_list[i1]);
                                if (rtn < 0)
                                    break;

                            }//for (i1 = 0; i1 < info.mid_count; i1++)

                        }//if(rtn > 0)
                    }//else if (info.mf == DVALUE.S14F13_MF_MID)
                    else
                    {
                        // Any MF value other than the carrier and material-id forms is rejected
                        // here, before the recipe part is read.
                        rtn = PRILAVEL_ERR.COMM_ERR;
                        goto error_define;
                    }


                // Both material forms meet here. The recipe section is a list of 3: the recipe
                // method as U1, the recipe id, and the parameter list.
                gotoNext:

                    rtn = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (rtn >= 0)
                    {

                        rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.prrecipemethod, 1);
                        if (rtn >= 0)
                        {
                            // A new TRCP_INFO is created for every decoded job, so recipe data is
                            // never shared between jobs.
                            info.rcp_info = new TRCP_INFO();

                            rtn = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_info.rcpid);
                            if (rtn >= 0)
                            {
                                // Parameter list header. Each parameter is a list of 2 holding an
                                // attribute id and a value whose format varies.
                                rtn = HSMS.D_GetITEM_L(ref smsg);
                                if (rtn >= 0)
                                {
                                    info.rcp_info.para_count = rtn;
                                    if (rtn > 0)
                                    {
                                        info.rcp_info.attr_list = new TRCP_ATTR[rtn];
                                        for (i1 = 0; i1 < info.rcp_info.para_count; i1++)
                                        {
                                            info.rcp_info.attr_list[i1] = new TRCP_ATTR();

                                            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                                            if (rtn < 0)
                                                break;

                                            rtn = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_info.attr_list[i1].attrid);
                                            if (rtn < 0)
                                                break;
                                            //format 가져오기
                                            len = info.rcp_info.attr_list[i1].format = smsg.next;

                                            // The format of the next item is taken from smsg.next
                                            // before it is read and stored in format, so EncodePrj
                                            // can write the value back with the same type. The
                                            // item is then read into buff with O_SIZE as the
                                            // limit.
                                            rtn = HSMS.D_GetItem(ref smsg, len, buff, O_SIZE);
                                            if (rtn < 0)
                                                break;

                                            // The item count returned by the read is kept as
                                            // asize, and EncodePrj later passes it back as the
                                            // count to write.
                                            info.rcp_info.attr_list[i1].asize = rtn;

                                            // Converts the raw bytes in buff into a managed value,
                                            // using the format and count just read.
                                            info.rcp_info.attr_list[i1].attrdata = CYVADOR.class_data_lib.PtrToFormatData(buff, len, rtn, 5542);
                                        }//for (i1 = 0; i1 < info.rcp_info.para_count; i1++)

                                        if (rtn < 0)
                                            goto error_define;

                                    }//if (rtn > 0)


                                    // Process-start flag, read as one boolean.
                                    rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.prprocessstart, 1);
                                    if (rtn >= 0)
                                    {
                                        rtn = HSMS.D_GetITEM_L(ref smsg);
                                        if (rtn >= 0)
                                        {
                                            // Pause CEID list. Each event id is read in the CEID
                                            // format that HSMS_LIB reports.
                                            info.ceid_count = rtn;
                                            if (rtn > 0)
                                            {
                                                info.ceid_count = rtn;
                                                info.pause_ceid_list = new uint[rtn];
                                                for (i1 = 0; i1 < info.ceid_count; i1++)
                                                {
                                                    rtn = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.pause_ceid_list[i1], 1);
                                                    if (rtn < 0)
                                                        break;
                                                }//for (i1 = 0; i1 < info.ceid_count; i1++)
                                            }//if (rtn > 0)
                                        }//if (rtn >= 0)
                                    }//if (rtn >= 0)
                                }//if (rtn >= 0)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }//if (rtn >= 0)
            }//if (rtn >= 0)
        
        // Reached by fallthrough and by every goto. The scratch buffer is released before the
        // result is checked.
        error_define:
            PRILAVEL_Malloc.FreeMemory(buff);

            if (rtn < 0)
            {
                // On failure the partly filled info is cleared, so callers never receive half a
                // job.
                info.clear();
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }


        /// <summary>
        /// S16F12 생성
        /// </summary>
        /// <param name="smsg">생성된 메시지</param>
        /// <param name="info">메시지</param>
        /// <returns></returns>
        public static int EncodeS16F12(ref DSHMSG smsg, TPRJ_ERR_INFO info)
        {
            // The reply is set up with KEEP_HEADER, while the request builders in this file use
            // SEND_HEADER.
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F12, PRILAVEL_SEND_MSG_YN.KEEP_HEADER, BUFF_SIZE);

            int rtn = EncodeS16Fxx(ref smsg, info);

            if (rtn < 0)
            {
                // On failure the message is released through free_DSHMSG, so no half-built buffer
                // is left for sending.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// Writes the reply body: a list of 2 holding the job id and a list of 2 with ACKA and the
        /// error list. Each error is a list of 2 made of a U1 code and a text.
        /// </summary>
        public static int EncodeS16Fxx(ref DSHMSG smsg, TPRJ_ERR_INFO info)
        {
            int rtn = 0;

            rtn = HSMS.D_PutITEM_L(ref smsg, 2);

            if (rtn >= 0)
            {
                rtn = HSMS.D_PutITEM_A(ref smsg, info.prjid);
                if (rtn >= 0)
                {
                    rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rtn >= 0)
                    {
                        //ACKA
                        HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.acka, 1);
                        if (rtn >= 0)
                        {
                            // The header count comes from err_count, so err_list must hold at
                            // least that many entries for the loop below.
                            rtn = HSMS.D_PutITEM_L(ref smsg, info.err_count);
                            if (rtn >= 0)
                            {
                                for (int i = 0; i < info.err_count; i++)
                                {
                                    rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                                    if (rtn < 0)
                                        break;

                                    //EAC
                                    rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.err_list[i].errcode, 1);
                                    if (rtn < 0)
                                        break;
                                    
                                    //etxt
                                    rtn = HSMS.D_PutITEM_A(ref smsg, info.err_list[i].errtext);
                                    if (rtn < 0)
                                        break;
                                }//for (i = 0; i < info.err_count; i++)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }//if (rtn >= 0)
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// S16F11 메시지 생성
        /// </summary>
        /// <param name="smsg">생성된 S16F11 메시지</param>
        /// <param name="info">S16F11 정보가 저장된 구조체</param>
        /// <returns></returns>
        public static int EncodeS16F11(ref DSHMSG smsg, TPRJ_INFO info)
        {
            // The request is set up with SEND_HEADER and the same BUFF_SIZE as the reply.
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F11, PRILAVEL_SEND_MSG_YN.SEND_HEADER, BUFF_SIZE);

            
            int rtn;

            rtn = HSMS.D_PutITEM_L(ref smsg, 7);

            if (rtn >= 0)
            {
                uint dataid;

                // DATAID is taken from HSMS_LIB for the process-job management stream.
                dataid = HSMS_LIB.get_dataid(DVALUE.F_PR_JOB_MGT);

                rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);

                if (rtn >= 0)
                {
                    rtn = EncodePrj(ref smsg, info);
                }//if (rtn >= 0)
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On failure the buffer is freed directly through FreeMemory, unlike the
                // free_DSHMSG call used by EncodeS16F12.
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// Writes the six job items in the same order DecodePrj reads them, so the two methods must
        /// change together. It does not write the enclosing list header: callers first write a list
        /// of 7 that includes DATAID, or a list of 6.
        /// </summary>
        public static int EncodePrj(ref DSHMSG smsg, TPRJ_INFO info)
        {
            int rtn = 0;

            //PJID : asc
            rtn = HSMS.D_PutITEM_A(ref smsg, info.prjid);

            if (rtn >= 0)
            {
                //MF(S14 : char) : 1 item
                rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref info.mf, 1);

                if (rtn >= 0)
                {
                    int i,j, ucnt;

                    //MF(S14 : char)
                    if (info.mf == DVALUE.S14F13_MF_CAR)
                    {
                        rtn = HSMS.D_PutITEM_L(ref smsg, info.car_count);
                        if (rtn < 0)
                            goto error_define;
                        ucnt = info.car_count;
                        // Zero carriers writes an empty list and jumps to the recipe part.
                        if (info.car_count <= 0)
                            goto gotoNext;

                        for (i = 0; i < ucnt; i++)
                        {
                            rtn = HSMS.D_PutITEM_L(ref smsg, 2);

                            if (rtn < 0)
                                break;

                            rtn = HSMS.D_PutITEM_A(ref smsg, info.car_list[i].carid);
                            if (rtn < 0)
                                break;

                            //slot info
                            rtn = HSMS.D_PutITEM_L(ref smsg, info.car_list[i].slot_count);
                            if (rtn < 0)
                                break;

                            // slot_count, not the array length, decides how many slot numbers are
                            // written.
                            int u1 = info.car_list[i].slot_count;
                            for (j = 0; j < u1; j++)
                            {
                                rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.car_list[i].slot_list[j].slotid, 1);


                                if (rtn < 0)
                                    break;
                            }// for (j = 0; j < info.car_list[i].slot_count; j++) 
                            
                            if (rtn < 0)
                                break;

                        }//for (i = 0; i < ucnt; i++)

                        if (rtn < 0)
                            goto error_define;
                    }//if (info.mf == DVALUE.S14F13_MF_CAR)
                    else if (info.mf == DVALUE.S14F13_MF_MID)
                    {
                        rtn = HSMS.D_PutITEM_L(ref smsg, info.mid_count);
                        if (rtn < 0)
                            goto error_define;

                        if (info.mid_count > 0)
                        {

                            for (i = 0; i < info.mid_count; i++)
                            {
                                rtn = HSMS.D_PutITEM_A(ref smsg, info.mid_list[i]);
                                if (rtn < 0)
                                    break;

                            }//for (i = 0; i < info.mid_count; i++)
                        }//if(info.mid_count > 0)
                    }//else if (info.mf == DVALUE.S14F13_MF_MID)
                    else
                    {
                        // An unknown MF stops encoding before any recipe item is written.
                        rtn = PRILAVEL_ERR.COMM_ERR;
                        goto error_define;
                    }

                    gotoNext:

                    rtn = HSMS.D_PutITEM_L(ref smsg, 3);

                    if (rtn >= 0)
                    {
                        rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.prrecipemethod, 1);
                        if (rtn >= 0)
                        {
                            //recipe id
                            rtn = HSMS.D_PutITEM_A(ref smsg, info.rcp_info.rcpid);

                            if (rtn >= 0)
                            {
                                rtn = HSMS.D_PutITEM_L(ref smsg, info.rcp_info.para_count);

                                if (rtn >= 0)
                                {
                                    ucnt = info.rcp_info.para_count;

                                    if (rtn > 0)
                                    {
                                        for (i = 0; i < info.rcp_info.para_count; i++)
                                        {
                                            rtn = HSMS.D_PutITEM_L(ref smsg, 2);

                                            if (rtn < 0)
                                                break;

                                            //attrid
                                            rtn = HSMS.D_PutITEM_A(ref smsg, info.rcp_info.attr_list[i].attrid);
                                            if (rtn < 0)
                                                break;

                                            //attrdata
                                            int format = info.rcp_info.attr_list[i].format;

                                            // Each value is written with the format and asize that
                                            // DecodePrj stored, and attrdata is passed as it is.
                                            rtn = HSMS.D_PutItem(ref smsg, format, info.rcp_info.attr_list[i].attrdata, info.rcp_info.attr_list[i].asize);
                                            if (rtn < 0)
                                                break;

                                        }//for (i = 0; i < ucnt; i++)

                                        if (rtn < 0)
                                            goto error_define;
                                    }//if (rtn > 0)

                                    // Process-start flag, written as one boolean.
                                    rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.prprocessstart, 1);

                                    if (rtn >= 0)
                                    {
                                        rtn = HSMS.D_PutITEM_L(ref smsg, info.ceid_count);

                                        if (rtn >= 0)
                                        {
                                            if (info.ceid_count > 0)
                                            {
                                                for (i = 0; i < info.ceid_count; i++)
                                                {
                                                    rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.pause_ceid_list[i], 1);
                                                    if (rtn < 0)
                                                        break;
                                                }//for (i = 0; i < info.ceid_count; i++)
                                            }//if (info.ceid_count > 0)
                                        }//if (rtn >= 0)
                                    }//if (rtn >= 0)
                                }// if (rtn >= 0)
                            }// if (rtn >= 0)
                        }//if (rtn >= 0)
                    }// if (rtn >= 0)
                }// if (rtn >= 0)
            }//if (rtn >= 0)

            error_define:

            if (rtn < 0)
            {
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// 수신된 S16F12 메시지 decoding
        /// </summary>
        /// <param name="smsg">수신 메시지</param>
        /// <param name="info">메시지 내용을 담을 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F12(ref DSHMSG smsg, ref TPRJ_ERR_INFO info)
        {
            // The cursor is reset here because DecodeS16Fxx reads from wherever the cursor
            // currently is.
            HSMS.D_InitItemGet(ref smsg);

            int rtn = DecodeS16Fxx(ref smsg, ref info);

            if (rtn < 0)
            {
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// Reads the layout that EncodeS16Fxx writes. On any failure it clears info and returns
        /// COMM_ERR.
        /// </summary>
        public static int DecodeS16Fxx(ref DSHMSG smsg, ref TPRJ_ERR_INFO info)
        {
            int rtn = 0;

            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);

            if (rtn >= 0)
            {
                rtn = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);
                if (rtn >= 0)
                {
                    rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rtn >= 0)
                    {
                        //ACKA
                        HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.acka, 1);
                        if (rtn >= 0)
                        {
                            rtn = HSMS.D_GetITEM_L(ref smsg);
                            if (rtn >= 0)
                            {
                                info.err_count = rtn;
                                // The error array is sized from the header even when that size is
                                // 0, so a reply with no errors gives an empty array rather than
                                // null.
                                info.err_list = new TERR_INFO[rtn];

                                for (int i = 0; i < info.err_count; i++)
                                {
                                    info.err_list[i] = new TERR_INFO();

                                    rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                                    if (rtn < 0)
                                        break;

                                    //EAC
                                    rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.err_list[i].errcode, 1);
                                    if (rtn < 0)
                                        break;

                                    //etxt
                                    rtn = HSMS.D_GetITEM_A(ref smsg, ref info.err_list[i].errtext);
                                    if (rtn < 0)
                                        break;
                                }//for (i = 0; i < info.err_count; i++)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }//if (rtn >= 0)
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                info.clear();
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
    }

    public class S16F11_Proc
    {
        /// <summary>
        /// Handles a received S16F11. It decodes the job, stores it under its id through
        /// EngAPI.M_PRJ.set, and then replies with S16F12 in every case, with ACKA and at most one
        /// error entry. It returns the result of SendResponse.
        /// </summary>
        public static int S16F11_r_proc(ref DSHMSG smsg, int trid)
        {
            bool ack_ok = true;

            DSHMSG r_smsg = new DSHMSG();

            string prjid = "";

            // Error code 1 is used both for a decode failure and for a failed store.
            int errcode = 1;

            TPRJ_INFO info = new TPRJ_INFO();

            TPRJ_ERR_INFO rinfo = new TPRJ_ERR_INFO();

            int rtn = 0;

            rtn = class_S16F11.DecodeS16F11(ref smsg, ref info);


            if (rtn < 0)
            {
                ack_ok = false;
                // On a decode failure prjid is still empty, so the error entry and the reply name
                // no job.
                rinfo.add_err(errcode, prjid);
            }
            else
            {
                //acka 처리
                prjid = rinfo.prjid = info.prjid;

                rtn = EngAPI.M_PRJ.set(info.prjid, info);

                if (rtn < 0)
                {
                    ack_ok = false;
                    errcode = 1;
                    rinfo.add_err(errcode, prjid);
                }//if (rtn < 0)
            }//if (rtn < 0)

            // ACKA is true only when both the decode and the store succeeded.
            rinfo.acka = ack_ok;
            rinfo.prjid = prjid;

            class_S16F11.EncodeS16F12(ref r_smsg, rinfo);

            // The reply is sent with the transaction id of the request so the host can match the
            // two.
            rtn = EngAPI.SendResponse(ref r_smsg, (uint)trid);
            info.clear();

            return rtn;
        }
        
    }
}
