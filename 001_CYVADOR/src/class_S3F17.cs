/*
 * Encodes and decodes the S3F17 carrier action request and its S3F18 reply. The request body is a
 * five-element list of data id, action, carrier id, port and attribute list, and each attribute is
 * an id/value pair whose value type is chosen by looking the id up in class_CACT_TAB; DecodeS3F17
 * and EncodeS3F17 switch on that same index, so their cases must stay in step. Content and slot
 * maps are list-valued attributes handled by helper methods on each side. BUFF_SIZE is static and
 * sets the capacity of every message set up here.
 */
using System;
using HSMSDll ;

namespace CYVADOR
{
	public class class_S3F17
	{
		#region Variable..
		private static int BUFF_SIZE = 8192 ;
        /// <summary>
        /// Holds the data id read by the most recent DecodeS3F17; EncodeS3F17 writes its own local
        /// value from get_dataid instead.
        /// </summary>
        private static uint dataid = 0;
        #endregion Variable..

        #region Init Functions ...
        /**
		@brief 이 라이브러리에서 사용하는 메시지 버퍼 크기를 셋팅한다.

		@param [in] buff_size  Buffer size

		@return None
	*/
        static public void set_S3F17_MSG_size(int buff_size)
		{
			 // Applies to every message set up afterwards by EncodeS3F17 and EncodeS3F18.
			 BUFF_SIZE = buff_size ;
		}
        #endregion Init Functions ...


        /**
			@brief Decode S03F17 Message

			@param [in] smsg	  Recied Message
			@param [out] info     Decoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int DecodeS3F17(ref DSHMSG smsg, ref TCACT_INFO info)
        {
            // A null info is replaced with a new instance seen by the caller through ref;
            // otherwise it is cleared.
            if ( info == null)
                info = new TCACT_INFO() ;
            else
                info.clear();

            HSMS.D_InitItemGet(ref smsg);

            // Failures in this method return -1 without clearing info, so unlike DecodeS2F49 a
            // failed decode can leave it partly filled.
            int retx = HSMS.D_GetITEM_LX(ref smsg, 5) ;
            if (retx < 0)
                return -1;

            int dataid_format = HSMS_LIB.get_dataid_format() ;
            // The data id is stored in the static dataid field, not in info, so each decode
            // overwrites it.
            retx = HSMS.D_GetItem(ref smsg, dataid_format, ref dataid, 1);
            if (retx < 0)
                return -1;

            retx = HSMS.D_GetITEM_A(ref smsg, ref info.action);
            if (retx < 0)
                return -1;

            // The action text must be found in class_CACT_TAB; an unknown action fails the decode
            // even when the message layout is correct.
            info.action_index = class_CACT_TAB.get_cact_action_index(info.action);
            if (info.action_index < 0)
                return -1;

            {
                retx = HSMS.D_GetITEM_A(ref smsg, ref info.carid);
                if (retx < 0)
                    return -1;

                // The port is read in the format get_data_format gives for X_FMT_PTN, the same
                // format EncodeS3F17 writes it with.
                retx = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN), ref info.port, 1) ;
                if (retx < 0)
                    return -1;
            }

            retx = HSMS.D_GetITEM_L(ref smsg);
            if (retx < 0)
                return -1;
            info.attr_count = retx;
            // With an empty attribute list attr_list is not allocated and the jump to TAG_1
            // returns 0, because retx then holds the count 0.
            if (info.attr_count == 0)
                goto TAG_1;

            info.attr_list = new TCACT_ATTR[info.attr_count];
            // Any failed read breaks out with retx negative, and the check after TAG_1 returns -1
            // with the attributes read so far left in info.
            for (int jj = 0; jj < info.attr_count; ++jj)
            {
                info.attr_list[jj] = new TCACT_ATTR();
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0)
                    break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[jj].attrid);
                if (retx < 0)
                    break;

                // The attribute id both names the entry and selects how its value is read; an id
                // unknown to class_CACT_TAB stores a negative attr_index and ends the decode.
                info.attr_list[jj].attr_index = retx = class_CACT_TAB.get_cact_attrid_index(info.attr_list[jj].attrid);
                if (retx < 0)
                    break;

                // Each case must read the type EncodeS3F17 writes for the same index: text for
                // names and ids, one U1 item for capacity, counts and statuses, and a list for the
                // two maps.
                switch (info.attr_list[jj].attr_index)
                {
                    case class_CACT_TAB.CA_ObjType:
                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[jj].objtype);
                        break;

                    case class_CACT_TAB.CA_ObjId:
                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[jj].objid);
                        break;

                    case class_CACT_TAB.CA_Capacity:
                        retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[jj].capacity, 1);
                        break;

                    case class_CACT_TAB.CA_CarrierAccessingStatus:
                        retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[jj].car_access_status, 1);
                        break;

                    case class_CACT_TAB.CA_CarrierIDStatus:
                        retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[jj].id_status, 1);
                        break;

                    case class_CACT_TAB.CA_ContentMap:
                        // An empty map reads only its list header and skips GetContentMap, so
                        // content_map keeps its prior value and retx 0 counts as success.
                        retx = HSMS.D_GetITEM_L(ref smsg);
                        if (retx > 0)
                            retx = GetContentMap(ref smsg, ref info.attr_list[jj].content_map, retx) ;
                        break;

                    case class_CACT_TAB.CA_LocationID:
                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[jj].location);
                        break;

                    case class_CACT_TAB.CA_SlotMap:
                        // Same rule for the slot map: a count of 0 leaves slot_map unchanged.
                        retx = HSMS.D_GetITEM_L(ref smsg);
                        if (retx > 0)
                            retx = GetSlotMap(ref smsg, ref info.attr_list[jj].slot_map, retx) ;
                        break;

                    case class_CACT_TAB.CA_SlotMapStatus:
                        retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[jj].map_status, 1);
                        break;

                    case class_CACT_TAB.CA_SubStrateCount:
                        retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[jj].subst_count, 1);
                        break;

                    case class_CACT_TAB.CA_Usage:
                        retx = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[jj].usage);
                        break;

                    default:
                        // An index class_CACT_TAB knows but this switch does not handle fails the
                        // decode.
                        retx = -1;
                        break;
                }
                if (retx < 0)
                    break;
            }
        TAG_1:;
            if (retx < 0)
                return -1;

            return 0;
        }

        /// <summary>
        /// Reads count pairs of lot id and substrate id, each a two-element list, into parallel
        /// arrays; count is the element count of the content-map header the caller has already
        /// read. A null info is created and returned through ref, and on failure the slots not yet
        /// read stay null.
        /// </summary>
        static public int GetContentMap(ref DSHMSG smsg, ref TCACT_CONTENT info, int count)
        {
            int retx = 0 ;
            if (info == null) info = new TCACT_CONTENT() ;

            info.count = count;
            info.lotid_list = new string[count];
            info.substid_list = new string[count];
            for (int i = 0; i < count; i++)
            {
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0)
                    break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref info.lotid_list[i]);
                if (retx < 0)
                    break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref info.substid_list[i]);
                if (retx < 0)
                    break;
            }

            if (retx < 0)
                return -1;

            return 0;
        }

        /**
        @brief Slot Map Decode

        @param [in] smsg    Recv Message
        @param [out] info   Decoded Info
        @param [in] count   Slot count

        @return 0이상: Success, 0미만: Error
        */
        static public int GetSlotMap(ref DSHMSG smsg, ref TCACT_SLOT_INFO info, int count)
        {
            int retx = 0 ;
            if (info == null)
	            info = new TCACT_SLOT_INFO();

            // slot_list is sized to count, and info.count is set to match.
            info.count = count;
            info.slot_list = new int[count];
            for (int i = 0; i < count; i++)
            {
                // Each slot value is one U1 item; for count 3 the loop reads three items into
                // slot_list[0] through slot_list[2], stopping at the first failure.
                retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.slot_list[i], 1);
                if (retx < 0)
                    break;
            }

            if (retx < 0)
                return -1;

            return 0;
        }

        /// <summary>
        /// Builds the S3F18 reply: a two-element list of caack as one U1 item and a list of error
        /// entries, each a two-element list of a U1 code and its text; err_list must hold err_count
        /// entries.
        /// </summary>
        static public int EncodeS3F18(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 18, 0, BUFF_SIZE);

            int retx = HSMS.D_PutITEM_L(ref smsg, 2);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.caack, 1);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
            if (retx < 0)
                goto error_r;

            for (int i = 0; i < erinfo.err_count; i++)
            {
                retx = HSMS.D_PutITEM_L(ref smsg, 2);
                if (retx < 0)
                    break;

                retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                if (retx < 0)
                    break;

                retx = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                if (retx < 0)
                    break;
            }

        error_r: ;
            return 0 ;
        }

        /**
			@brief Encode S03F17 Message

			@param [out] smsg	Encoded Message
			@param [in] info      Encoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int EncodeS3F17(ref DSHMSG smsg, TCACT_INFO info)
        {
            int retx;
            uint dataid = HSMS_LIB.get_dataid(3);
            int attrIndex;
            // The port format is looked up once so the port item matches what DecodeS3F17 expects.
            int format_id = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN) ;

            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 17, 1, BUFF_SIZE);

            retx = HSMS.D_PutITEM_L(ref smsg, 5);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.action);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.carid);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutItem(ref smsg, format_id, ref info.port, 1);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_L(ref smsg, info.attr_count);
            if (retx < 0)
                goto error_r;

            for (int i = 0; i < info.attr_count; i++)
            {
                // A null attribute entry fails the encode before anything for it is written.
                if (info.attr_list[i] == null)
                {
                    retx = -1;
                    break;
                }

                retx = HSMS.D_PutITEM_L(ref smsg, 2);
                if (retx < 0)
                    break;

                // The index is looked up before the id is written but checked after, so an unknown
                // id still leaves its name item in smsg until the failure path frees the buffer.
                attrIndex = class_CACT_TAB.get_cact_attrid_index(info.attr_list[i].attrid);
                retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].attrid);
                if (retx < 0)
                    break;

                if (attrIndex < 0)
                {
                    retx = -1;
                    break;
                }

                // Presetting -1 makes an index with no case below fail the encode rather than
                // leave the value out.
                retx = -1;
                switch (attrIndex)
                {
                    case class_CACT_TAB.CA_ObjType:
                        retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objtype);
                        break;

                    case class_CACT_TAB.CA_ObjId:
                        retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objid);
                        break;

                    case class_CACT_TAB.CA_Capacity:
                        retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].capacity, 1);
                        break;

                    case class_CACT_TAB.CA_CarrierAccessingStatus:
                        retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].car_access_status, 1);
                        break;

                    case class_CACT_TAB.CA_CarrierIDStatus:
                        retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].id_status, 1);
                        break;

                    case class_CACT_TAB.CA_ContentMap:
                        // The map helpers take the whole info plus position i and write the list
                        // header and its entries themselves.
                        retx = DshPutContentMap(ref smsg, info, i);
                        break;

                    case class_CACT_TAB.CA_LocationID:
                        retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].location);
                        break;

                    case class_CACT_TAB.CA_SlotMap:
                        retx = DshPutSlotMap(ref smsg, info, i);
                        break;

                    case class_CACT_TAB.CA_SlotMapStatus:
                        retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].map_status, 1);
                        break;

                    case class_CACT_TAB.CA_SubStrateCount:
                        retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].subst_count, 1);
                        break;

                    case class_CACT_TAB.CA_Usage:
                        retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].usage);
                        break;
                }

                if (retx < 0)
                    break;
            }

        error_r:
            if (retx < 0)
            {  
                // On failure the message buffer is released with DSH_Malloc.FreeMemory rather than
                // free_DSHMSG as the S2F49 encoders do.
                DSH_Malloc.FreeMemory(smsg.buffer) ;
                return -1;
            }
            return 0 ;
        }

        /**
        @brief Content Map Encode

        @param [out] smsg   Encoded Message
        @param [in] info    Encode Info
        @param [in] x       Attribute index

        @return 0이상: Success, 0미만: Error
        */
        static public int DshPutContentMap(ref DSHMSG smsg, TCACT_INFO info, int x )
        {
            int retx = 0;
            // content_map must be non-null and both arrays must hold at least count entries; for
            // count 2 this writes L2 followed by two pairs, each L2 of lot id and substrate id,
            // the layout GetContentMap reads back.
            retx = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].content_map.count) ;
            if (retx >= 0)
            {
                for (int i = 0; i < info.attr_list[x].content_map.count; i++)
                {
                    retx = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (retx < 0)
                        break;

                    retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.lotid_list[i]);
                    if (retx < 0)
                        break;

                    retx = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.substid_list[i]);
                    if (retx < 0)
                        break;
                }
            }

            if (retx < 0)
                return -1;

            return 0;
        }

        /**
        @brief Slot Map Encode

        @param [out] smsg   Encoded Message
        @param [in] info    Encode Info
        @param [in] x       Attribute index

        @return 0이상: Success, 0미만: Error
        */
        static public int DshPutSlotMap(ref DSHMSG smsg, TCACT_INFO info, int x)
        {
            int retx = 0;
            // slot_map must be non-null with at least count entries; for count 3 this writes an L3
            // header and three U1 items, the layout GetSlotMap reads back.
            retx = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].slot_map.count);
            if (retx >= 0)
            {
                for (int i = 0; i < info.attr_list[x].slot_map.count; i++)
                {
                    retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[x].slot_map.slot_list[i], 1);
                    if (retx < 0)
                        break;
                }
            }

            if (retx < 0)
                return -1;

            return 0;
        }

        /**
			@brief Decode S03F18 Message

			@param [in] smsg		Recieved Message
			@param [out] erinfo     Decoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int DecodeS3F18(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
        {
            int format_id;

	        // erinfo must already exist since it is cleared directly.
	        erinfo.clear() ;

	        HSMS.D_InitItemGet(ref smsg);

            int retx = HSMS.D_GetITEM_LX(ref smsg, 2) ;
            if ( retx < 0 ) goto error_r ;

            // The ack's format is peeked first so both U1, as EncodeS3F18 writes it, and binary
            // are accepted; any other format fails before reading.
            format_id = smsg.next ;
            bool validFormat = (format_id == HSMS.ICODE_B || format_id == HSMS.ICODE_U1) ;
            if ( validFormat == false ) { retx = -1; goto error_r ; }

            retx = HSMS.D_GetItem(ref smsg, format_id  , ref erinfo.caack, 1);
            if (retx < 0) goto error_r;

            retx = HSMS.D_GetITEM_L(ref smsg);
            if (retx < 0) goto error_r;

            erinfo.err_count = retx;
            // err_list is allocated even when the count is 0, unlike DecodeS3F24.
            erinfo.err_list = new TERR_INFO[retx];

            for (int i = 0; i < erinfo.err_count; i++)
            {
                erinfo.err_list[i] = new TERR_INFO() ;
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0) break;

                retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                if (retx < 0) break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[i].errtext);
                if (retx < 0) break;
            }

            error_r:;
            // Any failure clears erinfo, so no partial error list is handed back.
            if (retx < 0)
            {
                erinfo.clear();
                return -1;
            }
            return 0 ;
        }
	}
}
