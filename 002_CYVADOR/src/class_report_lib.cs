/*
 * Encodes collection-event reports into S6 messages and decodes them back into content records,
 * walking the registered event, report and variable definitions. An event holds a list of reports,
 * and each report holds a list of variables. A variable of format 0 is itself a list, and its
 * linked variables are handled by recursion, so nesting depth follows those link definitions.
 * Encoding writes items in definition order into one buffer. Decoding checks received list counts
 * against the definitions and reads values through a shared scratch buffer. Both directions return
 * ERROR on the first item that cannot be written, read or looked up.
 */
using System;

namespace CYVADOR
{
    //--------------------------------
    // report build 관련
    //--------------------------------
    public class class_report_lib		// report spec에서 req를 받아 크기에 맞춰 메모리 할당하여 넘김
    {
        /// <summary>
        /// Capacity in bytes for an encoded event message and for the decode scratch buffer: 32 *
        /// 1024 = 32768.
        /// </summary>
        private static int BUFF_SIZE = 32 * 1024;

        /// <summary>
        ///  L:3
        ///  <1>DATAID
        ///  <2>CEID
        ///  <3>RPTID
        ///    L:m1 + L:n1 + L:i1 + L:j1
        ///          <4>V_ID + <5>V_VALUE
        ///            <5>: only 1 case ( n, a, b, ..)
        ///            <5>: n case(max:5) (n1,n2,n3,n4,n5)
        ///  <5>:  report spec의 인수가 link일 경우 하위 depth -> L
        ///        L:n1 (n:link count)
        ///          <4>V_ID + <5>V_VALUE
        ///            <5>: only 1 case ( n, a, b, ..)
        ///            <5>: n case(max:5) (n1,n2,n3,n4,n5)
        ///  TCE_INFO의 모든 내용이 채워진 상태
        /// </summary>
        public static int encode_ce_info(ref DSHMSG smsg, uint ceid, int f_code, int w_bit)
        {
            // dataid is passed by ref to the setup call and then written as the first body item,
            // so the body carries whatever value the setup leaves in it.
            uint dataid = HSMS_LIB.get_dataid(6);
            TCE_INFO info;
            TRP_INFO info_rp = new TRP_INFO();
            int rc = 0;

            //------------------
            // set ceid info
            //------------------
            info = EngAPI.M_CE.get_TCE_INFO(ceid);
            // An unregistered CEID is still encoded, using a new record that carries only that
            // CEID. Its report count then comes from that record's defaults.
            if (info == null)
            {
                info = new TCE_INFO();
                info.ceid = ceid;
            }

            //----------------
            // build msg
            //----------------
            HSMS_LIB.setup_DSHMSG_dataid(ref smsg, 6, f_code, w_bit, BUFF_SIZE, ref dataid);

            // Opens the L:3 that holds DATAID, CEID and the report list.
            HSMS.D_PutITEM_L(ref smsg, 3);
            HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
            HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(), ref ceid, 1);

            //----------------------
            // put RP info & count
            //----------------------
            HSMS.D_PutITEM_L(ref smsg, info.rp_count);
            // With no reports, the empty list closes the message and rc is still 0, so the built
            // buffer is kept and returned as success.
            if (info.rp_count == 0) return rc;

            for (int i = 0; i < info.rp_count; i++)
            {
                // Each report is an L:2 of RPID and its value list. rpid_flag 1 makes
                // encode_rp_info write the RPID as the first element.
                HSMS.D_PutITEM_L(ref smsg, 2);
                rc = encode_rp_info(ref smsg, info.rpid_list[i], 1);
                if (rc < 0)
                {
                    break;
                }
            }
            // On failure the partly built buffer is freed and the pointer zeroed, so the caller
            // receives no message to send.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                smsg.buffer = IntPtr.Zero;
            }
            return rc;
        }

        /// <summary>
        /// Writes one report's value list into smsg at the current position, optionally preceded by
        /// its RPID. Returns ERROR when the report or any of its variables is not registered, or
        /// when an item cannot be written.
        /// </summary>
        public static int encode_rp_info(ref DSHMSG smsg, uint rpid, int rpid_flag)  	// TRP_INFO의 모든 내용 채워진 상태
        {
            int v_count = 0;
            uint vid;
            TV_INFO info_v;
            int rc = 0;

            //----------------------
            // put rp id
            //-----------------------
            if (rpid_flag != 0)
            {
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
                if (rc < 0) return (int)eERROR.ERROR;
            }
            // The report must be registered; its v_count and vid_list fix how many values are
            // written and in which order.
            TRP_INFO info_rp = EngAPI.M_RP.get_TRP_INFO(rpid);
            if (info_rp == null) return (int)eERROR.ERROR;

            if (rc < 0)
            {
                return (int)eERROR.ERROR;
            }

            //----------------
            // make body
            //----------------
            v_count = info_rp.v_count;
            HSMS.D_PutITEM_L(ref smsg, v_count);

            for (int j = 0; j < v_count; j++)
            {
                vid = info_rp.vid_list[j];

                // Each VID is looked up in turn. An unknown VID stops the loop with rc -1, leaving
                // the list only partly written.
                info_v = class_V.get_TV_INFO(vid);
                if (info_v == null)
                {
                    rc = -1;
                    break;
                }

                // format에 "0"이 들어있으면 다음 Victor 아이템 목록을 읽어드린다.
                // 또한 다음 아이템으로 ListItem이 나온다.
                // 본 함수에서는 ListItem + Victor 아이템 목록을 읽도록 한다.
                if (info_v.format == 0)
                {
                    rc = encode_L_link_vdata(ref smsg, info_v);
                    if (rc < 0)
                    {
                        break;
                    }
                }
                else
                {
                    int size = 0;
                    // A variable with no value pointer is written as a zero-length item of its
                    // format rather than skipped, so the list still holds v_count elements.
                    if (info_v.value != IntPtr.Zero)
                    {
                        size = info_v.asize;
                    }
                    rc = HSMS.D_PutItem(ref smsg, info_v.format,
                            info_v.value, size);

                    if (rc < 0)
                    {
                        break;
                    }
                }
            }

            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }

        //-----------------------------
        // format "0" processing fcn
        //-----------------------------
        /// <summary>
        /// lind_link_count 가 0 이상일 경우 재귀함수 호출
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public static int encode_L_link_vdata(ref DSHMSG smsg, TV_INFO info)
        {
            int rc = 0;

            uint vid;
            TV_INFO info_v = new TV_INFO();

            // The variable's link count becomes the list length, so exactly link_v_count linked
            // variables must follow.
            rc = HSMS.D_PutITEM_L(ref smsg, info.link_v_count);
            if (rc < 0) return (int)eERROR.ERROR;

            for (int i = 0; i < info.link_v_count; i++)
            {
                vid = info.link_vid_list[i];

                info_v = class_V.get_TV_INFO(vid);
                if (info_v == null)
                {
                    rc = -1;
                    break;
                }

                // <1> format에 "0"이 들어있으면 다음 Victor 아이템 목록을 읽어드린다.
                // <2> format에 숫자가 들어있으면 단발성 아이템이다.

                // 하위가 format = 0 L 일 경우 재귀함수
                if (info_v.format == 0)
                {
                    // A nested list variable recurses one level deeper. The recursion ends only
                    // where each chain of links reaches variables with a non-zero format.
                    rc = encode_L_link_vdata(ref smsg, info_v);
                    if (rc < 0)
                    {
                        break;
                    }
                }
                else
                {
                    // As in encode_rp_info, a null value pointer is written as a zero-length item.
                    int size = 0;
                    if (info_v.value != IntPtr.Zero)
                    {
                        size = info_v.asize;
                    }
                    rc = HSMS.D_PutItem(ref smsg, info_v.format, info_v.value, size);

                    if (rc < 0)
                    {
                        break;
                    }
                }
            }

            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }

        /// <summary>
        ///  encode 함수에 맞춰 decoding 별도 구성
        /// </summary>
        public static int decode_ce_info(ref DSHMSG smsg, ref TCE_CONTENT t_info)
        {
            // Parses an event report message into t_info, accepting it only when the CEID is
            // registered and the report count matches its definition. On any failure t_info is
            // cleared and ERROR is returned.
            TCE_INFO info_ce;
            int rc = 0;
            uint rpid = 0;
            uint dataid = 0;

            // Single-pass loop: every break, including the one after a successful parse, exits to
            // the shared rc check below.
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);

                rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (rc < 0) break;

                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rc < 0) break;

                // The CEID is read into rpid, which then serves as the key for the event lookup
                // and is stored as t_info.ceid.
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref rpid, 1);
                if (rc < 0) break;

                info_ce = EngAPI.M_CE.get_TCE_INFO(rpid);

                if (info_ce == null)
                {
                    rc = -1;
                    break;
                }

                t_info.ceid = rpid;
                // The received list length is stored as rp_count and kept in rc, so a negative
                // read error and the count share one variable.
                rc = t_info.rp_count = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                // A zero-length report list ends parsing with rc 0, so an event without reports is
                // a success with no rp_list.
                if (rc == 0) break;	// <20> --> rpt_spec 자체가 list 없이 들어갈 수 있음

                // A non-empty list must hold exactly as many reports as the registered event. For
                // a definition with 2 reports, a received L:3 is rejected.
                if (info_ce.rp_count != rc)
                {
                    rc = -1;
                    break;
                }

                t_info.rp_list = new TRP_CONTENT[rc];

                for (int j = 0; j < info_ce.rp_count; j++)
                {
                    t_info.rp_list[j] = new TRP_CONTENT();

                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);		// <3> <2> <rpt_id> <list>
                    if (rc < 0) break;

                    // With rpid_flag 1, the RPID is read from the message and replaces the
                    // registered rpid_list entry passed in. A break here leaves only the inner for
                    // loop, and the outer break follows.
                    rc = decode_rp_info(ref smsg, ref t_info.rp_list[j], info_ce.rpid_list[j], 1);
                    if (rc < 0)
                    {
                        break;
                    }
                }

                break;
            }

            if (rc < 0)
            {
                t_info.clear();
                return (int)eERROR.ERROR;
            }

            return (int)eERROR.SUCCESS;
        }

        /// <summary>
        /// TRP_CONTENT의 구조체 내용까지 채워진 상태(VID + VALUE)
        /// </summary>
        public static int decode_rp_info(ref DSHMSG smsg, ref TRP_CONTENT t_info, uint rpid,
            int rpid_flag)
        {
            int v_count;
            uint vid;
            int format;
            TV_INFO info_V;
            int rc = 0;

            // TRP_CONTENT의 변수
            // rpid
            // v_count
            // V_CONTEN 구조체 (5개 필드)

            if (rpid_flag != 0)
            {
                // When rpid_flag is set, the received RPID replaces the rpid argument, so the
                // report lookup below uses the ID from the message.
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref rpid, 1);
                if (rc < 0) return (int)eERROR.ERROR;
            }

            TRP_INFO info_RP = EngAPI.M_RP.get_TRP_INFO(rpid);
            if (info_RP == null) return (int)eERROR.ERROR;

            v_count = info_RP.v_count;

            // The registered report's v_count is given as the expected length of the received
            // value list, and it also sizes t_info.v_list.
            rc = HSMS.D_GetITEM_LX(ref smsg, v_count);
            if (rc < 0) return (int)eERROR.ERROR;

            t_info.rpid = rpid;
            t_info.v_count = v_count;
            t_info.v_list = new TV_CONTENT[v_count];

            //--------------------------
            // get ALL data (6. data inputted)
            //--------------------------
            IntPtr buff = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9061);
            // One scratch buffer of BUFF_SIZE bytes is reused for every scalar value and passed
            // down into nested lists, so each value goes to PtrToFormatData before the next item
            // is read.
            for (int j = 0; j < v_count; j++)
            {
                t_info.v_list[j] = new TV_CONTENT();

                // vid is set before any decode_L_link_vdata call because that method looks up its
                // definition from info.vid.
                vid = t_info.v_list[j].vid = info_RP.vid_list[j];
                info_V = class_V.get_TV_INFO(vid); ;

                if (info_V == null)
                {
                    rc = -1;
                    break;
                }

                t_info.v_list[j].vid = vid;
                format = t_info.v_list[j].format = info_V.format;
                t_info.v_list[j].size = info_V.asize;

                // format "0" processing fcn(재귀 처리)
                //<2> RPTID's Var Data has Link
                if (info_V.format == 0)
                {
                    rc = decode_L_link_vdata(ref smsg, buff, ref t_info.v_list[j]);
                    if (rc < 0)
                    {
                        break;
                    }
                }
                else
                {
                    // The non-negative result of D_GetItem is used as the value's size, replacing
                    // the registered asize set above.
                    rc = HSMS.D_GetItem(ref smsg, format, buff, BUFF_SIZE);
                    if (rc < 0)
                    {
                        break;
                    }
                    t_info.v_list[j].value = class_data_lib.PtrToFormatData(buff, format, rc, 5504);
                    t_info.v_list[j].size = rc;
                }
            }
            // The scratch buffer is freed after the loop whether it finished or broke on an error.
            // The early returns above happen before it is allocated.
            PRILAVEL_Malloc.FreeMemory(buff);

            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }

        // format "0" processing fcn(재귀 처리)
        /// <summary>
        /// lind_link_count 가 0 이상일 경우 재귀함수 호출
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public static int decode_L_link_vdata(ref DSHMSG smsg, IntPtr buff, ref TV_CONTENT info)
        {
            int rc = 0;

            // Precondition: info.vid must already be set to a registered variable of format 0.
            // Both callers look it up and set vid first.
            uint vid = info.vid;   //VID
            TV_INFO info_V = class_V.get_TV_INFO(vid);  // VID 전체 셋팅
            int format = info_V.format;		// list
            info.size = info_V.asize;		// list count or link count

            rc = HSMS.D_GetITEM_LX(ref smsg, info_V.link_v_count); // 읽은 현 item을 포함하여  search_count 만큼 item이 있다고 본다
            if (rc < 0) return (int)eERROR.ERROR;

            info.count = info_V.link_v_count;
            info.link_list = new TV_CONTENT[info_V.link_v_count];

            // 현재 수신된 L 개수에 맞춰 Loop.
            for (int i = 0; i < info.count; i++)
            {
                info.link_list[i] = new TV_CONTENT();
                vid = info_V.link_vid_list[i];
                TV_INFO info_V1 = class_V.get_TV_INFO(vid);  // VID 전체 셋팅
                if (info_V1 == null)
                {
                    rc = -1;
                    break;
                }

                // 재귀함수의 대상 경우
                if (info_V1.format == 0)
                {
                    // vid is stored before recursing so the nested call can look up its own
                    // definition.
                    info.link_list[i].vid = vid;

                    rc = decode_L_link_vdata(ref smsg, buff, ref info.link_list[i]);
                    if (rc < 0)
                    {
                        break;
                    }
                }
                else
                {
                    // Scalar links are read into the shared buffer with its full BUFF_SIZE
                    // capacity, and the returned length becomes the entry's size.
                    rc = HSMS.D_GetItem(ref smsg, info_V1.format, buff, BUFF_SIZE);
                    if (rc < 0)
                    {
                        break;
                    }

                    info.link_list[i].vid = vid;
                    info.link_list[i].format = info_V1.format;
                    info.link_list[i].size = rc;
                    IntPtr intPtr = class_data_lib.PtrToFormatData(buff, info_V1.format, rc, 334455);
                    info.link_list[i].value = intPtr;
                }
            }

            if (rc < 0) return (int)eERROR.ERROR;

            return (int)eERROR.SUCCESS;
        }
    }
}
