/*
 * Builds the S16F19 job-state query, which has no body, and encodes and decodes its S16F20 reply.
 * The reply is a list of pairs, each pair a list of 2 holding a job id and a U1 state.
 */
namespace CYVADOR
{
    /// <summary>
    /// S16F19/S16F20 Procedure를 처리하기 위한 클래스
    /// </summary>
    public class class_S16F19
    {
        /// <summary>
        /// Buffer size for S16F20. EncodeS16F19 passes 0 instead, because its message has no items.
        /// </summary>
        static int BUFF_SIZE = 4096;

        /// <summary>
        /// S16F20 메시지 생성
        /// </summary>
        /// <param name="smsg">생성할 메시지</param>
        /// <param name="list">Project 상태 리스트</param>
        /// <returns></returns>
        public static int EncodeS16F20(ref DSHMSG smsg, TPRJ_STATE_LIST list)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F20, PRILAVEL_SEND_MSG_YN.KEEP_HEADER, BUFF_SIZE);

            int rtn = 0;

            // list.count decides how many pairs are written, so prj_state_list must hold at least
            // that many entries.
            rtn = HSMS.D_PutITEM_L(ref smsg, list.count);
            if (rtn >= 0)
            {
                for (int i = 0; i < list.count; i++)
                {
                    //PR JOB State
                    rtn = HSMS.D_PutITEM_L(ref smsg, 2);

                    if (rtn < 0)
                        break;

                    //PR JOB ID
                    rtn = HSMS.D_PutITEM_A(ref smsg, list.prj_state_list[i].prjid);
                    if (rtn < 0)
                        break;

                    //PR JOB State
                    rtn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref list.prj_state_list[i].state, 1);
                    if (rtn < 0)
                        break;
                }
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On failure the message is released through free_DSHMSG before COMM_ERR is
                // returned.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
        /// <summary>
        /// S16F19 메시지 생성
        /// </summary>
        /// <param name="smsg">생성할 메시지</param>
        /// <returns></returns>
        public static int EncodeS16F19(ref DSHMSG smsg)
        {
            // The query is set up with SEND_HEADER and a buffer size of 0, and no item is written.
            HSMS_LIB.setup_DSHMSG(ref smsg, DVALUE.F_PR_JOB_MGT, DVALUE.F_S16F19, PRILAVEL_SEND_MSG_YN.SEND_HEADER, 0);
            return PRILAVEL_ERR.NO_ERR;            
        }

        /// <summary>
        /// 수신된 메시지에서 Project 상태 리스트 추출
        /// </summary>
        /// <param name="smsg">수신받은 메시지</param>
        /// <param name="list">메시지에 담겨진 내용을 담을 구조체</param>
        /// <returns></returns>
        public static int DecodeS16F20(ref DSHMSG smsg, ref TPRJ_STATE_LIST list)
        {
            int rtn = 0;

            // The list passed in must not be null, since it is cleared here without a null check.
            list.clear();

            HSMS.D_InitItemGet(ref smsg);

            rtn = HSMS.D_GetITEM_L(ref smsg);

            if (rtn >= 0)
            {
                list.count = rtn;
                // The state array is sized from the header even when that size is 0, so an empty
                // reply gives an empty array.
                list.prj_state_list = new TPRJ_STATE[rtn];
                for (int i = 0; i < list.count; i++)
                {
                    list.prj_state_list[i] = new TPRJ_STATE();
                    rtn = HSMS.D_GetITEM_LX(ref smsg, 2);

                    if (rtn < 0)
                        break;

                    rtn = HSMS.D_GetITEM_A(ref smsg, ref list.prj_state_list[i].prjid);
                    if (rtn < 0)
                        break;

                    rtn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref list.prj_state_list[i].state, 1);
                    if (rtn < 0)
                        break;
                }
            }//if (rtn >= 0)

            if (rtn < 0)
            {
                // On any failure the list is cleared so no partial state list is returned.
                list.clear();
                return PRILAVEL_ERR.COMM_ERR;
            }

            return PRILAVEL_ERR.NO_ERR;
        }
    }//class_S16F19

}
