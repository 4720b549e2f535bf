/*
 * Decodes and encodes the S16F17 request that dequeues process jobs and its S16F18 reply, and
 * handles an incoming S16F17 by deleting each listed job. The request is a flat list of ASCII job
 * ids with no DATAID. The reply is a list of 2 holding the job-id list and an ACKA and error-list
 * pair, the same layout that S16F16 uses. S16F17_r_proc sets ACKA from the decode result only.
 */
namespace CYVADOR
{
    /// <summary>
    /// S16F17/S16F18 Procedure를 처리하기 위한 클래스
    /// </summary>
    public class class_S16F17
    {
        /// <summary>
        /// Buffer size for S16F17 and S16F18. This class has no setter for it.
        /// </summary>
        static int BUFF_SIZE = 4096;

        /// <summary>
        /// 수신된 S16F17을 통해 삭제할 project 추출
        /// </summary>
        /// <param name="smsg">수신된 메시지</param>
        /// <param name="info">삭제할 project들을 저장하는 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F17(ref DSHMSG smsg, ref TPRJ_DEQ_INFO info)
        {
            int rtn = 0;

            // A null info is replaced by a new object and an existing one is cleared before
            // decoding starts.
            if (info == null)
            {
                info = new TPRJ_DEQ_INFO();
            }
            else
            {
                info.clear();
            }
            
            HSMS.D_InitItemGet(ref smsg);

            // The top-level item is the id list itself, so its header count is the number of jobs.
            rtn = HSMS.D_GetITEM_L(ref smsg);
            if (rtn >= 0)
            {
                info.prj_count = rtn;
                if (rtn > 0)
                {
                    // The id array is created only for a non-zero count, so an empty request
                    // leaves prj_list as it was after clear.
                    info.prj_list = new string[rtn];
                    for (int i = 0; i < info.prj_count; i++)
                    {
                        rtn = HSMS.D_GetITEM_A(ref smsg, ref info.prj_list[i]);
                        if (rtn < 0)
                            break;
                    }
                }
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On failure info is cleared so the caller receives no partial list of ids.
                info.clear();
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// S16F18 메시지 생성
        /// </summary>
        /// <param name="smsg">생성할 메시지</param>
        /// <param name="rsp_info">응답 결과</param>
        /// <returns></returns>
        public static int EncodeS16F18(ref DSHMSG smsg, TMPRJ_ERR_INFO rsp_info)
        {
            // The reply is set up with KEEP_HEADER, and the request builder below uses
            // SEND_HEADER.
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F18, PRILAVEL_SEND_MSG_YN.KEEP_HEADER, BUFF_SIZE);

            int rtn=0;

            //PRJID list
            rtn = HSMS.D_PutITEM_L(ref smsg, 2);
            if (rtn >= 0)
            {
                // prj_count and err_count decide how many entries are written, so both arrays must
                // be at least that long.
                rtn = HSMS.D_PutITEM_L(ref smsg, rsp_info.prj_count);
                if (rtn >= 0)
                {
                    for (int i = 0; i < rsp_info.prj_count; i++)
                    {
                        rtn = HSMS.D_PutITEM_A(ref smsg, rsp_info.prj_list[i]);
                        if (rtn < 0)
                            break;
                    }

                    if (rtn >= 0)
                    {
                        rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rtn >= 0)
                        {
                            //ACKA
                            HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref rsp_info.acka, 1);
                            if (rtn >= 0)
                            {
                                //ERR list
                                rtn = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                                if (rtn >= 0)
                                {
                                    for (int i = 0; i < rsp_info.err_count; i++)
                                    {

                                        //error
                                        rtn = HSMS.D_PutITEM_L(ref smsg, 2);

                                        if (rtn < 0)
                                            break;

                                        //ERRC
                                        rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list.err_list[i].errcode, 1);
                                        if (rtn < 0)
                                            break;

                                        //ERRTEXT
                                        rtn = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list.err_list[i].errtext);
                                        if (rtn < 0)
                                            break;
                                    }
                                }//if (rtn >= 0)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On failure the buffer is freed through FreeMemory before COMM_ERR is returned.
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
        /// <summary>
        /// S16F17 메시지 생성
        /// </summary>
        /// <param name="smsg">생성된 메시지</param>
        /// <param name="info">삭제할 project들을 저장한 구조체</param>
        /// <returns></returns>
        public static int EncodeS16F17(ref DSHMSG smsg, TPRJ_DEQ_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F17, PRILAVEL_SEND_MSG_YN.SEND_HEADER, BUFF_SIZE);


            int rtn;

            // The body is just the id list, and its count comes from prj_count.
            rtn = HSMS.D_PutITEM_L(ref smsg, info.prj_count);

            if (rtn >= 0)
            {
                for (int i = 0; i < info.prj_count; i++)
                {
                    rtn = HSMS.D_PutITEM_A(ref smsg, info.prj_list[i]);
                    if (rtn < 0)
                        break;
                }
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
        /// <summary>
        /// 수신된 S16F18 메시지 decoding
        /// </summary>
        /// <param name="smsg">수신받은 메시지</param>
        /// <param name="rsp_info">메시지에 담겨진 내용을 담을 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F18(ref DSHMSG smsg, ref TMPRJ_ERR_INFO rsp_info)
        {
            int rtn = 0;

            // A null rsp_info is replaced by a new object and an existing one is cleared before
            // decoding starts.
            if (rsp_info == null)
            {
                rsp_info = new TMPRJ_ERR_INFO();
            }
            else
            {
                rsp_info.clear();
            }
            
            HSMS.D_InitItemGet(ref smsg);

            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (rtn >= 0)
            {

                rtn = HSMS.D_GetITEM_L(ref smsg);
                if (rtn >= 0)
                {
                    rsp_info.prj_count = rtn;
                    // Arrays here are sized from their headers even when the size is 0, so an
                    // empty list gives an empty array rather than null.
                    rsp_info.prj_list = new string[rtn];

                    for (int i = 0; i < rsp_info.prj_count; i++)
                    {
                        rtn = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.prj_list[i]);

                        if (rtn < 0)
                            break;
                    }


                    if (rtn >= 0)
                    {
                        rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rtn >= 0)
                        {
                            //PACKA
                            rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref rsp_info.acka, 1);

                            if (rtn >= 0)
                            {

                                rtn = HSMS.D_GetITEM_L(ref smsg);

                                if (rtn >= 0)
                                {
                                    rsp_info.err_count = rtn;
                                    // A new TERR_INFO_LIST is created for the decoded errors.
                                    rsp_info.err_list = new TERR_INFO_LIST();
                                    rsp_info.err_list.err_list = new TERR_INFO[rtn];

                                    for (int i = 0; i < rsp_info.err_count; i++)
                                    {
                                        rsp_info.err_list.err_list[i] = new TERR_INFO();
                                        rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                                        if (rtn < 0)
                                            break;

                                        rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list.err_list[i].errcode, 1);
                                        if (rtn < 0)
                                            break;

                                        rtn = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list.err_list[i].errtext);
                                        if (rtn < 0)
                                            break;
                                    }//for (i = 0; i < rsp_info.err_count; i++)
                                }//if (rtn >= 0)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }//if (rtn >= 0)
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On any failure rsp_info is cleared before COMM_ERR is returned.
                rsp_info.clear();
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
    }//class_S16F17

    public class S16F17_Proc
    {
        /// <summary>
        /// Handles a received S16F17: it decodes the ids, deletes each one from EngAPI.M_PRJ and
        /// always replies with S16F18. In the reply only acka is set here. It returns the result of
        /// SendResponse.
        /// </summary>
        public static int S16F17_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG r_smsg = new DSHMSG();

            TPRJ_DEQ_INFO info = new TPRJ_DEQ_INFO();
            TMPRJ_ERR_INFO rinfo = new TMPRJ_ERR_INFO();

            int rtn = 0;

            rtn = class_S16F17.DecodeS16F17(ref smsg, ref info);
            if (rtn < 0)
            {
                rinfo.acka = false;
            }
            else
            {
                rinfo.acka = true;
                for (int i = 0; i < info.prj_count; i++)
                {
                    // Results of the deletes do not affect ACKA, which is true whenever decoding
                    // succeeded.
                    EngAPI.M_PRJ.delete(info.prj_list[i]);
                }//for (int i = 0; i < info.prj_count; i++)

            }//else

            class_S16F17.EncodeS16F18(ref r_smsg, rinfo);

            rtn = EngAPI.SendResponse(ref r_smsg, (uint)trid);
            info.clear();
            // rinfo is disposed only after the reply has been encoded and sent.
            rinfo.Dispose();

            return rtn;
        }
    }

}
