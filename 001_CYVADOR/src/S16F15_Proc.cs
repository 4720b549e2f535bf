/*
 * Decodes and encodes the S16F15 request that creates several process jobs and its S16F16 reply,
 * and handles an incoming S16F15. Each job in the request is a list of 6, and its body is read by
 * class_S16F11.DecodePrj and written by class_S16F11.EncodePrj, so any change to the job layout
 * there also applies here. S16F15_r_proc decodes the list and replaces any stored job with the
 * same id in EngAPI.M_PRJ. It then collects the accepted ids and the per-job errors into a
 * TMPRJ_ERR_INFO and answers with S16F16.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// S16F15/S16F16 Procedure를 처리하기 위한 Class
    /// </summary>
    public class class_S16F15
    {
        /// <summary>
        /// Buffer size for S16F15 and S16F16, larger than the S16F11 size because one message can
        /// carry several jobs.
        /// </summary>
        static int BUFF_SIZE = 32768;
        /// <summary>
        /// S16F15/S16F16 메시지의 최대 크기 설정
        /// </summary>
        /// <param name="buff_size">버퍼 크기</param>
        public static void set_S16F15_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }
        /// <summary>
        /// 수신된 메시지로부터 Process Job 리스트 추출하는 함수
        /// </summary>
        /// <param name="smsg">수신 메시지</param>
        /// <param name="list">Process Job 리스트 담을 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F15(ref DSHMSG smsg, ref TPRJ_LIST list)
        {
            int rtn = 0;
            uint dataid = 0;

            // A null list is replaced by a new object and an existing one is cleared before any
            // decoding starts.
            if (list == null)
            {
                list = new TPRJ_LIST();
            }
            else
            {
                list.clear();
            }
            

            HSMS.D_InitItemGet(ref smsg);

            // Outer list of 2: DATAID and the list of jobs.
            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);

            //DataID : uint
            if (rtn >= 0)
            {
                rtn = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                // As in DecodeS16F11, only a positive return from the DATAID read goes on to the
                // job list.
                if (rtn > 0)
                {
                    //PRJOBLIST
                    rtn = HSMS.D_GetITEM_L(ref smsg);
                    if (rtn >= 0)
                    {
                        list.prj_count = rtn;
                        if (rtn > 0)
                        {
                            // The job array is created only when the header count is above zero,
                            // so for an empty request prj_list is not created here.
                            list.prj_list = new TPRJ_INFO[rtn];
                            for (int i = 0; i < list.prj_count; i++)
                            {
                                list.prj_list[i] = new TPRJ_INFO();

                                // Each job is wrapped in a list of 6, the same six items that
                                // follow DATAID in S16F11.
                                rtn = HSMS.D_GetITEM_LX(ref smsg, 6);
                                if (rtn < 0)
                                    break;

                                rtn = CYVADOR.class_S16F11.DecodePrj(ref smsg, ref list.prj_list[i]);
                                if (rtn < 0)
                                    break;
                            }
                        }
                    }
                }
            }

            if (rtn < 0)
            {
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }

        /// <summary>
        /// Reply body: a list of 2 holding the list of accepted job ids and a list of 2 with ACKA
        /// and the error list. prj_count and err_count decide how many entries are written, so both
        /// arrays must be at least that long.
        /// </summary>
        public static int EncodeS16F16(ref DSHMSG smsg, TMPRJ_ERR_INFO erinfo)
        {
            int rtn = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F16, PRILAVEL_SEND_MSG_YN.KEEP_HEADER, BUFF_SIZE);

            rtn = HSMS.D_PutITEM_L(ref smsg, 2);

            if (rtn >= 0)
            {
                // Only the first prj_count ids are written, even when prj_list is longer.
                rtn = HSMS.D_PutITEM_L(ref smsg, erinfo.prj_count);

                if (rtn >= 0)
                {
                    //object id
                    for (int i = 0; i < erinfo.prj_count; i++)
                    {
                        rtn = HSMS.D_PutITEM_A(ref smsg, erinfo.prj_list[i]);
                        if (rtn < 0)
                            break;
                    }

                    if (rtn >= 0)
                    {

                        rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rtn >= 0)
                        {
                            //ACKA
                            HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref erinfo.acka, 1);

                            if (rtn >= 0)
                            {
                                rtn = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                                if (rtn >= 0)
                                {
                                    for (int i = 0; i < erinfo.err_count; i++)
                                    {
                                        rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                                        if (rtn < 0)
                                            break;

                                        //EAC
                                        rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list.err_list[i].errcode, 1);
                                        if (rtn < 0)
                                            break;

                                        //etxt
                                        rtn = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list.err_list[i].errtext);
                                        if (rtn < 0)
                                            break;
                                    }//for (i = 0; i < erinfo.err_count; i++)
                                }//if (rtn >= 0)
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
        /// Mirrors DecodeS16F15: a list of 2 holding DATAID and a list of jobs, each job written as
        /// a list of 6 followed by the EncodePrj body.
        /// </summary>
        public static int EncodeS16F15(ref DSHMSG smsg, TPRJ_LIST list)
        {
            int rtn = 0;

            uint dataid = HSMS_LIB.get_dataid(DVALUE.F_PR_JOB_MGT);

            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F15, PRILAVEL_SEND_MSG_YN.SEND_HEADER, BUFF_SIZE);

            rtn = HSMS.D_PutITEM_L(ref smsg, 2);

            if (rtn >= 0)
            {
                rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);

                // As in the decoder, only a positive return from writing DATAID goes on to the job
                // list.
                if (rtn > 0)
                {
                    rtn = HSMS.D_PutITEM_L(ref smsg, list.prj_count);
                    if (rtn >= 0)
                    {
                        if (list.prj_count > 0)
                        {
                            for (int i = 0; i < list.prj_count; i++)
                            {
                                rtn = HSMS.D_PutITEM_L(ref smsg, 6);
                                if (rtn < 0)
                                    break;

                                rtn = class_S16F11.EncodePrj(ref smsg, list.prj_list[i]);

                                if (rtn < 0)
                                    break;
                            }//for (int i = 0; i < list.prj_count; i++)
                        }//if (list.prj_count > 0)
                    }//if (rtn >= 0)
                }//if (rtn > 0)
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
        /// Reads the layout that EncodeS16F16 writes. The erinfo passed in must not be null, since
        /// this method does not create it.
        /// </summary>
        public static int DecodeS16F16(ref DSHMSG smsg, ref TMPRJ_ERR_INFO erinfo)
        {
            int rtn = 0;


            HSMS.D_InitItemGet(ref smsg);

            rtn = HSMS.D_GetITEM_LX(ref smsg, 2);

            if (rtn >= 0)
            {
                rtn = HSMS.D_GetITEM_L(ref smsg);

                if (rtn >= 0)
                {
                    erinfo.prj_count = rtn;
                    // The id array is sized from the header even when that size is 0, so an empty
                    // list gives an empty array rather than null.
                    erinfo.prj_list = new string[rtn];

                    for (int i = 0; i < erinfo.prj_count; i++)
                    {
                        rtn = HSMS.D_GetITEM_A(ref smsg, ref erinfo.prj_list[i]);
                        if (rtn < 0)
                            break;
                    }//for (int i = 0; i < erinfo.prj_count; i++)
                    if (rtn >= 0)
                    {
                        rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rtn >= 0)
                        {
                            //ACKA
                            rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref erinfo.acka, 1);

                            if (rtn >= 0)
                            {
                                rtn = HSMS.D_GetITEM_L(ref smsg);
                                if (rtn >= 0)
                                {
                                    erinfo.err_count = rtn;
                                    // A new TERR_INFO_LIST is created here, so error entries from
                                    // any earlier use of erinfo are not kept.
                                    erinfo.err_list = new TERR_INFO_LIST();
                                    erinfo.err_list.err_list = new TERR_INFO[rtn];

                                    for (int i = 0; i < erinfo.err_count; i++)
                                    {
                                        erinfo.err_list.err_list[i] = new TERR_INFO();

                                        rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
                                        if (rtn < 0)
                                            break;

                                        rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list.err_list[i].errcode, 1);
                                        if (rtn < 0)
                                            break;

                                        rtn = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list.err_list[i].errtext);
                                        if (rtn < 0)
                                            break;
                                    }//for (i = 0; i < erinfo.err_count; i++) 
                                }//if (rtn >= 0)
                            }//if (rtn >= 0)
                        }//if (rtn >= 0)
                    }//if (rtn >= 0)
                }//if (rtn >= 0)
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On any failure erinfo is cleared before COMM_ERR is returned.
                erinfo.clear(); 
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
    }

    public class S16F15_Proc
    {
        /// <summary>
        /// Handles a received S16F15 and always sends an S16F16 reply. It returns the result of
        /// SendResponse.
        /// </summary>
        public static int S16F15_r_proc(ref DSHMSG smsg, int trid)
        {
            bool ack_ok = true;
            DSHMSG r_smsg = new DSHMSG();

            TPRJ_INFO rssinfo;

            TPRJ_LIST list = new TPRJ_LIST();

            TMPRJ_ERR_INFO erinfo = new TMPRJ_ERR_INFO();

            int rtn = 0;

            rtn = class_S16F15.DecodeS16F15(ref smsg, ref list);

            if (rtn < 0)
            {
                // A decode failure gives a single error entry with code 1 and empty text, and no
                // accepted job ids.
                ack_ok = false;
                erinfo.err_count = 1;
                erinfo.err_list.err_list = new TERR_INFO[1];

                erinfo.err_list.err_list[0] = new TERR_INFO();
                erinfo.err_list.err_list[0].errcode = 1;
                erinfo.err_list.err_list[0].errtext = "";

            }
            else if (list.prj_count > 0)
            {
                //acka
                erinfo.prj_list = new string[list.prj_count];
                for (int i = 0; i < list.prj_count; i++)
                {
                    string prjid = list.prj_list[i].prjid;

                    // An existing job with the same id is cleared before the new one is stored
                    // under that id.
                    rssinfo = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);

                    if (rssinfo != null)
                    {
                        //전의 것이 있으면 제거
                        rssinfo.clear();
                    }
                    rtn = EngAPI.M_PRJ.set(prjid, list.prj_list[i]);
                    if (rtn < 0)
                    {
                        // err_list grows by one entry for each failed job: the first failure
                        // creates a 1-entry array and later failures resize it to err_count + 1.
                        // For example, failures on jobs 2 and 4 of 5 leave err_count at 2, with
                        // those two ids as the texts.
                        if (erinfo.err_count == 0)
                        {
                            erinfo.err_list.err_list = new TERR_INFO[1];
                        }
                        else
                        {
                            Array.Resize(ref erinfo.err_list.err_list, erinfo.err_count + 1);
                        }

                        erinfo.err_list.err_list[erinfo.err_count] = new TERR_INFO();

                        erinfo.err_list.err_list[erinfo.err_count].errcode = 1;
                        erinfo.err_list.err_list[erinfo.err_count].errtext = prjid;
                        erinfo.err_count++;
                        ack_ok = false;
                        
                    }//if (rtn < 0)
                    else
                    {
                        // prj_list was sized to the full job count, but prj_count counts only the
                        // stored jobs. With 5 jobs and 2 failures, only the first 3 slots are
                        // filled and only those 3 are encoded.
                        erinfo.prj_list[erinfo.prj_count++] = prjid;
                    }
                }//for (int i = 0; i < list.prj_count; i++)


            }//if (rtn < 0)

            // ACKA is false after a decode failure or any failed store. An empty job list leaves
            // it true and sends no ids.
            erinfo.acka = ack_ok;
            
            class_S16F15.EncodeS16F16(ref r_smsg, erinfo);

            rtn = EngAPI.SendResponse(ref r_smsg, (uint)trid);

            // The decoded list is cleared after the reply is sent.
            list.clear();

            return rtn;
        }
    }
}
