/*
 * Builds and parses the S2F49 remote command message and its S2F50 reply through the HSMS item
 * reader and writer. Decoders call D_InitItemGet and then read items strictly in message order,
 * peeking smsg.next where a value's shape varies; encoders call setup_DSHMSG and then append items
 * one after another. BUFF_SIZE is static, so set_S2F49_MSG_size changes the scratch buffer and
 * message size for every later call. Each encode and decode method returns 0 on success and -1 on
 * failure.
 */
using System;
using HSMSDll;

namespace CYVADOR
{
    public class class_S2F49
    {
        /**
            S2F49 Encode/Decode
        */
        #region Variable..
        private static int BUFF_SIZE = 8192;
        #endregion Variable..

        #region Init Functions ...
        /**
        @brief 이 라이브러리에서 사용하는 메시지 버퍼 크기를 셋팅한다.

        @param [in] buff_size  Buffer size

        @return None
        */
        static public void set_S2F49_MSG_size(int buff_size)
        {
            // The new size applies to the scratch buffer in DecodeS2F49, the size decode_ObjPara
            // passes to D_GetItem and the capacity both encoders give to setup_DSHMSG.
            BUFF_SIZE = buff_size;
        }
        #endregion Init Functions ...

        /**
			@brief Decode S02F49 Message

			@param [in] smsg      Recv Message
			@param [out] info      Decoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int DecodeS2F49(ref DSHMSG smsg, ref TERCMD_INFO info)
        {
            // A null info is replaced with a new instance, which reaches the caller through ref;
            // an existing one is cleared so nothing from an earlier decode remains.
            if (info == null)
                info = new TERCMD_INFO() ;
            else
                info.clear();

            // There is no return between this allocation and the free after the nested reads, so
            // the buffer is released on every path, including every break out of the loops.
            nint buff = DSH_Malloc.AllocMem(BUFF_SIZE, 1210) ;

            HSMS.D_InitItemGet(ref smsg);

            // The body is read as the four-element list that EncodeS2F49 writes: data id, object
            // spec, remote command and parameter list.
            int retx = HSMS.D_GetITEM_LX(ref smsg, 4) ;
            if ( retx >= 0 ) {
                retx = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), buff, BUFF_SIZE);

                if (retx >= 0)
                {
                    retx = HSMS.D_GetITEM_A(ref smsg, ref info.objspec);
                    if (retx >= 0)
                    {
                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.rcmd);
                        if (retx >= 0)
                        {
                            retx = HSMS.D_GetITEM_L(ref smsg);
                            if (retx >= 0)
                            {
                                // The parameter list's element count sizes info.list; a count of 0
                                // gives an empty array and skips the loop.
                                info.count = retx;

                                info.list = new TOBJ_PARA[info.count];

                                if (info.count > 0)
                                {
                                    // Any failed read breaks out with retx negative, and the check
                                    // after the free then clears info and returns -1, discarding
                                    // the entries already decoded.
                                    for (int i = 0; i < info.count; i++)
                                    {
                                        info.list[i] = new TOBJ_PARA();
                                        retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                                        if (retx < 0)
                                            break;

                                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].name);
                                        if (retx < 0)
                                            break;

                                        // The next item's format is stored before reading it: a
                                        // nonzero code is read as one value of that format, and 0
                                        // is treated as a list whose contents are examined below.
                                        int val_format = info.list[i].val_data.format = smsg.next ;

                                        if (val_format != 0)
                                        {
                                            retx = HSMS.D_GetItem(ref smsg, val_format, buff, BUFF_SIZE);
                                            if (retx < 0)
                                                break;

                                            info.list[i].val_data.size = retx;
                                            // The count D_GetItem returns is kept as size and also
                                            // tells PtrToFormatData how much of the buffer to
                                            // convert into a managed value.
                                            info.list[i].val_data.value = class_data_lib.PtrToFormatData(buff, val_format, retx, 5547);
                                        }
                                        else
                                        {
                                            retx = HSMS.D_GetITEM_L(ref smsg);
                                            if (retx < 0)
                                                break;

                                            // After the list header the next format decides the
                                            // layout: nonzero means plain values stored in
                                            // link_list with link_case 1, and 0 means name/value
                                            // pairs stored in linkx_list with link_case 2.
                                            if (smsg.next != 0)
                                            {
                                                // For an empty list only size and link_count are set
                                                // to 0; link_case keeps the value the new TOBJ_PARA
                                                // started with.
                                                info.list[i].val_data.size = info.list[i].val_data.link_count = retx;
                                                if (retx > 0)
                                                {
                                                    info.list[i].val_data.link_case = 1 ;
                                                    info.list[i].val_data.link_size = info.list[i].val_data.link_count = retx;
                                                    info.list[i].val_data.link_list = new TDATA_ITEM[retx];
                                                    retx = TDATA_ITEM.decode_dataitem(ref smsg, buff, BUFF_SIZE, info.list[i].val_data.link_list, retx);
                                                    if (retx < 0) break ;
                                                }
                                            }
                                            else
                                            {
                                                info.list[i].val_data.link_case = 2 ;
                                                // A second list header is read here, and its count,
                                                // not the one read above, sizes linkx_list.
                                                retx = HSMS.D_GetITEM_L(ref smsg);
                                                if (retx < 0) break ;

                                                int count = info.list[i].val_data.linkx_count = retx;
                                                info.list[i].val_data.linkx_list = new TOBJ_PARA[retx];
                                                for (int k = 0; k < count; k++)
                                                {
                                                    info.list[i].val_data.linkx_list[k] = new TOBJ_PARA();
                                                    retx = decode_ObjPara(ref smsg, buff, ref info.list[i].val_data.linkx_list[k]);
                                                    if (retx < 0) break;
                                                }
                                                if (retx < 0) break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            DSH_Malloc.FreeMemory(buff) ;

            if (retx < 0)
            {
                info.clear();
                return -1;
            }

            return 0 ;
        }

        /// <summary>
        /// Reads one name/value pair for the link_case 2 path of DecodeS2F49 into pinfo through the
        /// caller's buffer. The pair's header must make D_GetITEM_LX return exactly 0, and a value
        /// whose format is 0 is rejected, so pairs at this level hold only single values.
        /// </summary>
        static public int decode_ObjPara(ref DSHMSG smsg, nint buff, ref TOBJ_PARA pinfo)
        {
            int retx = HSMS.D_GetITEM_LX(ref smsg, 2);
            if ( retx != 0 )
                return -1 ;

            // The name is read into a local string and then stored in pinfo with the value.
            string name = "" ;
            retx = HSMS.D_GetITEM_A(ref smsg, ref name) ;
            if (retx < 0) return -1 ;
            pinfo.name = name ;

            int val_format = pinfo.val_data.format = smsg.next;
            if (val_format != 0)
            {
                retx = HSMS.D_GetItem(ref smsg, val_format, buff, BUFF_SIZE);
                if (retx < 0) return -1;
                pinfo.val_data.size = retx;
                pinfo.val_data.value = class_data_lib.PtrToFormatData(buff, val_format, retx, 5548) ;
            }
            else
            {
                return -1;
            }
            return 0 ;
        }

        /**
			@brief Encode S02F50 Message

			@param [out] smsg	Encoded message
			@param [in] rsp_info  Response Information

			@return 0이상: Success, 0미만: Error
		*/
        static public int EncodeS2F50(ref DSHMSG smsg, TRCMD_ERR_INFO rsp_info)
        {
            // Stream 2, function 50, with a capacity of BUFF_SIZE; this must run before any item
            // is appended to smsg.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 50, 0, BUFF_SIZE);

            int retx = HSMS.D_PutITEM_L(ref smsg, 2);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);
            if (retx < 0) goto error_r;

            // Each of the err_count entries in err_list is written as its name item followed by
            // its ack as one binary item, so err_list must hold at least err_count entries.
            retx = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
            if (retx < 0) goto error_r;

            for (int i = 0; i < rsp_info.err_count; i++)
            {
                retx = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].cp_name);
                if (retx < 0) goto error_r;

                retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
                if (retx < 0) goto error_r;
            }

            error_r:;
            // A failed write frees the partly built message with free_DSHMSG before returning -1.
            if (retx < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /**
			@brief Encode S02F49 Message

			@param [out] smsg	Encoded message
			@param [in] info      Encode Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int EncodeS2F49(ref DSHMSG smsg, TERCMD_INFO info)
        {
            int i, retx;

            // The data id comes from get_dataid for stream 2 and is written in the format
            // get_dataid_format reports, the same format DecodeS2F49 reads it with.
            uint dataid = HSMS_LIB.get_dataid(2);

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 49, 1, BUFF_SIZE);

            retx = HSMS.D_PutITEM_L(ref smsg, 4);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.objspec);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.rcmd);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutITEM_L(ref smsg, info.count);
            if (retx < 0) goto error_r;

            // Each parameter is written as a two-element list of name then value, and the value's
            // link_case selects one of the three layouts below.
            for (i = 0; i < info.count; i++)
            {
                retx = HSMS.D_PutITEM_L(ref smsg, 2);
                if (retx < 0) break;

                retx = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);
                if (retx < 0) break;

                int link_case = info.list[i].val_data.link_case ;
                // A link_case other than 0, 1 or 2 matches no case, so nothing is written for the
                // value and retx keeps the result of the name write.
                switch (link_case) {
                    case 0:		/** Class 1 */
                        retx = HSMS.D_PutItem(ref smsg, info.list[i].val_data.format, info.list[i].val_data.value, info.list[i].val_data.size);
                        break ;
                    case 1:		/** LIST */
                        int count = info.list[i].val_data.link_count ;
                        retx = HSMS.D_PutITEM_L(ref smsg, count);

                        for (int j = 0; j < count; j++)
                        {
                            retx = HSMS.D_PutItem(ref smsg, info.list[i].val_data.link_list[j].format, info.list[i].val_data.link_list[j].value, info.list[i].val_data.link_list[j].size);
                            if (retx < 0) break ;
                        }
                        break ;
                    case 2:		/** Class 2 */
                        count = info.list[i].val_data.linkx_count ;
                        retx = HSMS.D_PutITEM_L(ref smsg, count);
                        for (int k = 0; k < count; k++)
                        {
                            TOBJ_PARA pinfo = info.list[i].val_data.linkx_list[k];
                            retx = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (retx < 0) break;
                            retx = HSMS.D_PutITEM_A(ref smsg, pinfo.name);
                            if (retx < 0) break;
                            retx = HSMS.D_PutItem(ref smsg, pinfo.val_data.format, pinfo.val_data.value, pinfo.val_data.size);
                            if (retx < 0) break;
                        }
                        break ;
                }
                // A break inside the switch only leaves the switch, so this check is what ends the
                // parameter loop after a failed write.
                if (retx < 0) break;
            }
            error_r:;
            if (retx < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0 ;
        }

        /**
            @brief 입력한 data_info의 데이터를 Encode한다.

            @param [out] smsg	Encoded message
            @param [in] dinfo 	Data

            @return 0이상: Success, 0미만: Error
        */
        static public int encode_link_data_value(ref DSHMSG smsg, TDATA_ITEM dinfo)
        {
            // Writes dinfo as a list header of link_count followed by its elements, recursing for
            // any element whose format is 0. For example, a U1 value and a one-element text list
            // give L2, the U1 item, then L1 and the text item. It does not free smsg on failure.
            int retx = HSMS.D_PutITEM_L(ref smsg, dinfo.link_count);
            if (retx < 0) goto error_r;

            for (int i = 0; i < dinfo.link_count; i++)
            {
                if (dinfo.link_list[i].format == 0)
                {
                    retx = encode_link_data_value(ref smsg, dinfo.link_list[i]);
                    if (retx < 0) break;
                }
                else
                {
                    retx = HSMS.D_PutItem(ref smsg, dinfo.link_list[i].format, dinfo.link_list[i].value, dinfo.link_list[i].size);
                    if (retx < 0) break ;
                }
            }
            error_r:;
            if (retx < 0)
            {
                return -1;
            }
            return 0 ;
        }

        /**
            @brief S02F50 Message를 받아서 decode한다.

            @param [in] smsg		Decoded message
            @param [in] rsp_info   Response Info

            @return 0이상: Success, 0미만: Error
        */
        static public int DecodeS2F50(ref DSHMSG smsg, ref TRCMD_ERR_INFO rsp_info)
        {
            // rsp_info must already exist because it is cleared directly; the reply is read as a
            // two-element list of a binary hc_ack and a list of name/ack pairs.
            HSMS.D_InitItemGet(ref smsg);
            rsp_info.clear();

            int retx = HSMS.D_GetITEM_LX(ref smsg, 2) ;
            if ( retx < 0 ) goto error_r ;

            retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);
            if (retx < 0) goto error_r;

            retx = HSMS.D_GetITEM_L(ref smsg);
            if (retx < 0) goto error_r;

            // err_list is sized from the received count before the loop; after a failure the
            // entries read so far stay in rsp_info and only the -1 return signals the error.
            rsp_info.err_count = retx;
            rsp_info.err_list = new TCP_ACK_INFO[retx];
            for (int i = 0; i < rsp_info.err_count; i++)
            {
                rsp_info.err_list[i] = new TCP_ACK_INFO();
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0) break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].cp_name);
                if (retx < 0) break;

                retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
                if (retx < 0) break;
            }
            error_r:;
            if (retx < 0)
            {
                return -1;
            }
            return 0;
        }
    }
}
