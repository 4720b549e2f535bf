/*
 * Converts control-job attribute lists between TCJ_INFO / TOBJ_ATTR_INFO objects and nested HSMS
 * message items, reading with the HSMS D_Get* calls and writing with the D_Put* calls.
 * DecodeObject reads the outer list and passes each element to DecodeTOBJ_ATTR_INFO. That method
 * reads the attribute ID, maps it to an index through class_ObjTab, and uses the index to choose
 * between a direct scalar or string read and a Decode* helper for nested lists. EncodeObjAttr
 * walks the same index set, turns each index back into its ID and calls the matching Encode*
 * helper, so each encoder writes the nesting its decoder reads. Reads on smsg are sequential, so
 * items must be consumed in message order, and a failed read ends that attribute. The routines
 * signal failure with a negative return, and EncodeObjAttr also releases the message when it
 * fails.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Has only static methods; its one shared value is the O_SIZE constant, which sizes every
    /// scratch buffer and caps every variable-format read.
    /// </summary>
    class class_OBJ_lib
    {
        /// <summary>
        /// Reads the outer list into info: its count becomes attr_count, each element is decoded in
        /// order by DecodeTOBJ_ATTR_INFO, and the CJID attribute's value is also copied into
        /// info.cjid. Returns -1 if the list header can't be read, otherwise the result of the last
        /// attribute decoded. For example, with three attributes of which the second fails, the
        /// loop stops at index 1, the third entry is never filled, and -1 is returned.
        /// </summary>
        public static int DecodeObject(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            int rt;
            int ret = 0;

            // A negative count means the outer list header could not be read.
            int count = HSMS.D_GetITEM_L(ref smsg);
            if (count < 0)
                return -1;

            info.attr_count = count;
            // With a count of zero, attr_list is not allocated and the loop does not run, so the
            // method returns 0 with attr_count 0.
            if (count > 0)
            {
                info.attr_list = new TOBJ_ATTR_INFO[count];
            }

            IntPtr buff = DSH_Malloc.AllocMem(O_SIZE, 9040);
            for (rt = 0; rt < count; rt++)
            {
                // The entry is created and stored in attr_list before decoding, so a failed decode
                // still leaves a partly filled entry in that slot.
                TOBJ_ATTR_INFO ainfo = info.attr_list[rt] = new TOBJ_ATTR_INFO();
                ret = DecodeTOBJ_ATTR_INFO(ref smsg, ref ainfo);
                if (ret < 0)
                    break;
                // The control job ID is kept both in its attribute entry and on info;
                // EncodeObjAttr copies it back from info into the entry.
                if (ainfo.attr_index == (int)CjObjAttrN.RCP_CJ_OBJ_CJID_INDEX)
                {
                    info.cjid=ainfo.cjid;
                }
                 
            }
            DSH_Malloc.FreeMemory(buff);
            return( ret);
        }
        /// <summary>
        /// Decodes one attribute, a two-item list of an ASCII attribute ID followed by a value
        /// whose shape depends on that ID. ret starts at -1, so a failure before the switch (no
        /// header, an empty ID, or an ID unknown to class_ObjTab) returns -1. List-shaped values
        /// have their count read here and then passed to a Decode* helper together with the scratch
        /// buffer.
        /// </summary>
        public static int DecodeTOBJ_ATTR_INFO(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo)
        {
            int rt;
            int ret = -1;
            int index;
            // Scratch buffer of O_SIZE shared by the helpers. DecodePrCtrlSpec reads
            // variable-format values into it, and it is freed after the switch on every path.
            IntPtr buff=DSH_Malloc.AllocMem(O_SIZE,9041);
            
            // The do/while(true) runs once; each break jumps to the shared cleanup and result
            // check below.
            do
            {
                // Reads the two-item list header that EncodeObjAttr writes for each attribute.
                rt = HSMS.D_GetITEM_LX(ref smsg, 2); 
                if (rt < 0)
                    break;
                /* get attrId */
                rt = HSMS.D_GetITEM_A(ref smsg, ref ainfo.attrid);
                // A zero return also stops decoding here, so an empty attribute ID is treated as a
                // failure.
                if (rt <= 0)
                    break;
                index = class_ObjTab.GetCjObjAttrIdIndex(ainfo.attrid);
                if (index < 0)
                    break;

                ainfo.attr_index = index;
                
                // After this point, success depends on rt (the last read) and on ret (set by the
                // list helpers).
                ret = 0;
                switch (index)
                {
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CJID_INDEX:
                        rt = HSMS.D_GetITEM_A(ref smsg, ref ainfo.cjid);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_DATA_COLPLAN_INDEX:
                        rt = HSMS.D_GetITEM_A(ref smsg, ref ainfo.data_collect_plan);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CARIN_SPEC_INDEX:
                        // The carrier input spec is a list of ASCII strings. The list count sizes
                        // text_list, and a failed string read stops the loop, so the later entries
                        // stay null.
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >=0 )
                        {
                            TOBJ_TEXT_INFO tobj;
                            ainfo.car_input_spec_list= tobj = new TOBJ_TEXT_INFO();
                            tobj.text_count = rt;
                            tobj.text_list=new string[rt];
                            for (int c = 0; c < tobj.text_count; c++)
                            {
                                rt = HSMS.D_GetITEM_A(ref smsg, ref tobj.text_list[c]);
                                if (rt < 0)
                                    break;
                            }
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PRJOB_ID_INDEX:
                        // Uses the same list-of-strings shape as the carrier input spec, but
                        // stores it in curr_prjob_list.
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            TOBJ_TEXT_INFO tobj;
                            ainfo.curr_prjob_list = tobj = new TOBJ_TEXT_INFO();
                            tobj.text_count = rt;
                            tobj.text_list = new string[rt];
                            for (int c = 0; c < tobj.text_count; c++)
                            {
                                rt = HSMS.D_GetITEM_A(ref smsg, ref tobj.text_list[c]);
                                if (rt < 0)
                                    break;
                            }
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_MTRL_OUT_STAT_INDEX:
                        // For nested-list attributes, rt keeps the non-negative count and ret
                        // receives the helper's result; both are checked after cleanup.
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            ret = DecodeMOStat(ref smsg, ref ainfo, rt, buff);
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_MTRL_OUT_SPEC_INDEX:
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            ret = DecodeMOSpec(ref smsg, ref ainfo, rt, buff);
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PAUSE_EVENT_INFO_INDEX:
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            ret = DecodePauseEvent(ref smsg, ref ainfo, rt, buff);
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CTRLSPEC_INDEX:
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            ret = DecodePrCtrlSpec(ref smsg, ref ainfo, rt, buff);
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PROC_ODR_MGMT_ORDER_INDEX:
                        // Scalars are read as one item of a fixed type: U1 for processing order
                        // and state, U4 for the start method.
                        rt= HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.processing_order_mgmt, 1);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_START_METHOD_INDEX:
                         rt= HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U4, ref ainfo.start_method, 1);
                         break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CJ_STATE_INDEX:
                         rt= HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.state, 1);
                         break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PRJOB_STAT_INDEX:
                        rt = HSMS.D_GetITEM_L(ref smsg);
                        if (rt >= 0)
                        {
                            ret = DecodePRJobStatus(ref smsg, ref ainfo, rt, buff);
                        }
                        break;
                }
                break;
            } while (true);
            DSH_Malloc.FreeMemory(buff);
            // The result depends on rt, the status of the last item read, and on ret.
            if( rt < 0 || ret < 0)
                return( -1);
            return( 0);
        }

        /* Mtrl Out Status get */
        public static int DecodeMOStat(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count,IntPtr buff)
        {
            int rc=0;
            // Each entry is a two-item list of a U1 status and a nested two-item list of a carrier
            // ID and a list of U1 slot IDs, which is the layout EncodeMOStat writes. Example:
            // count 1, status 2, carrier "C1", slots 1 and 3 reads L2, U1 2, L2, A "C1", L2, U1 1,
            // U1 3. The list object is attached to ainfo before any read, so a failure leaves a
            // partial list in place.
            TMTRL_OUT_STAT_LIST ls= ainfo.mtrl_out_state_list =new TMTRL_OUT_STAT_LIST();

            ls.count=count;
            if (count > 0)
            {
                ls.mtr_list = new TMTRL_OUT_STAT[count];

                // Runs once; the loop gives the inner breaks a common exit.
                do
                {
                    for (int i = 0; i < count; i++)
                    {
                        ls.mtr_list[i] = new TMTRL_OUT_STAT();
                        
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtr_list[i].mtrl_status,1);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0 )
                            break;

                        rc= HSMS.D_GetITEM_A(ref smsg, ref ls.mtr_list[i].carid);
                        if (rc < 0)
                            break;

                        // The slot list count becomes slot_count; when it is zero, slotid_list is
                        // not allocated.
                        rc = HSMS.D_GetITEM_L(ref smsg);
                        if (rc < 0)
                            break;
                        ls.mtr_list[i].slot_count = rc;

                        if (rc > 0)
                        {
                            ls.mtr_list[i].slotid_list = new int[rc];
                            for (int c = 0; c < ls.mtr_list[i].slot_count; c++)
                            {
                                rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtr_list[i].slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                        }
                        // Carries a failed slot read out of the entry loop, so later entries are
                        // not read.
                        if (rc < 0)
                            break;
                        
                    }
                    break;

                } while (true);
            }
            // Returns the library's negative code unchanged rather than -1; DecodeTOBJ_ATTR_INFO
            // only checks the sign.
            if (rc < 0)
                return (rc);
            return (0);
        }
        /* Mtrl Out spec get */
        public static int DecodeMOSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            // Each entry is a two-item list of a source part and a destination part, and each part
            // is a two-item list of a carrier ID and a list of U1 slot IDs, matching EncodeMOSpec.
            // Example: slot 4 of carrier "S" to slot 1 of carrier "D" reads L2, L2, A "S", L1, U1
            // 4, L2, A "D", L1, U1 1. Any failure returns -1.
            TMTRL_OUT_SPEC_LIST ls= ainfo.mtrl_out_spec_list =new TMTRL_OUT_SPEC_LIST();
            ls.count = count;
            if (count > 0)
            {
                ls.mtrs_list = new TMTRL_OUT_SPEC[count];
                do
                {
                    for (int i = 0; i < count; i++)
                    {

                        ls.mtrs_list[i] = new TMTRL_OUT_SPEC();

                        // The first header is the entry's outer list and the second is the source
                        // part's list.
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetITEM_A(ref smsg, ref ls.mtrs_list[i].src_carid);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetITEM_L(ref smsg);
                        if (rc < 0)
                            break;
                        ls.mtrs_list[i].src_slot_count = rc;
                        if (rc > 0)
                        {
                            ls.mtrs_list[i].src_slotid_list = new int[rc];
                            for (int c = 0; c < ls.mtrs_list[i].src_slot_count; c++)
                            {
                                rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtrs_list[i].src_slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                            // A failed source slot read leaves the entry loop here, so the
                            // destination part is never read.
                            if (rc < 0)
                                break;

                        }
                        // The destination part's header is read only after the whole source slot
                        // list has been read.
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetITEM_A(ref smsg, ref ls.mtrs_list[i].dst_carid);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_GetITEM_L(ref smsg);
                        if (rc < 0)
                            break;
                        ls.mtrs_list[i].dst_slot_count = rc;
                        if (rc > 0)
                        {
                            ls.mtrs_list[i].dst_slotid_list = new int[rc];
                            for (int c = 0; c < ls.mtrs_list[i].dst_slot_count; c++)
                            {
                                rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtrs_list[i].dst_slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                            if (rc < 0)
                                break;

                        }
                        if (rc < 0)
                            break;
                    }

                    break;
                } while (true);
            }
            if (rc < 0)
                return (-1);
            return (0);

        }

        /// <summary>
        /// Each entry is a three-item list: an ASCII process job ID, a list of control rules (each
        /// a two-item list of an ASCII name and a value), and a list of output rules (each a
        /// two-item list of a U1 status and a value). A value may have any item format. The format
        /// is taken from smsg.next, the item is read into buff up to O_SIZE, and
        /// class_data_lib.PtrToFormatData converts it. The fmt and asize stored with each rule let
        /// EncodePrCtrlSpec write the value back in the same format.
        /// </summary>
        public static int DecodePrCtrlSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc=0;
            TCTRL_SPEC_LIST cs =ainfo.ctrl_spec_list  =new TCTRL_SPEC_LIST();
            cs.count=count;

            if (count > 0)
            {
                cs.cslist=new TCTRL_SPEC[count];

                for (int i = 0; i < count; i++)
                {
                    cs.cslist[i]=new TCTRL_SPEC();
                    
                    rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (rc < 0)
                        break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref cs.cslist[i].prjid);
                    if (rc < 0)
                        break;
                    
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                        break;
                    cs.cslist[i].ctrl_rule_count = rc;
                    if (rc > 0)
                    {
                        cs.cslist[i].ctrl_rule_list = new TCTRL_RULE[rc];
                        for (int c = 0; c < cs.cslist[i].ctrl_rule_count; c++)
                        {
                            cs.cslist[i].ctrl_rule_list[c] = new TCTRL_RULE();
                            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rc < 0)
                                break;
                            rc = HSMS.D_GetITEM_A(ref smsg, ref cs.cslist[i].ctrl_rule_list[c].name);
                            if (rc < 0)
                                break;

                            // The format is recorded before the read and then passed to D_GetItem,
                            // so fmt describes exactly the item being read.
                            cs.cslist[i].ctrl_rule_list[c].fmt = smsg.next;
                            rc = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (rc < 0)
                                break;
                            // The non-negative return is kept as asize and given to
                            // PtrToFormatData with the format, so the conversion knows how much of
                            // buff is filled.
                            cs.cslist[i].ctrl_rule_list[c].asize = rc;
                            // Every value goes through the same buff, so each one is converted
                            // immediately, before the next read overwrites the buffer.
                            cs.cslist[i].ctrl_rule_list[c].value = class_data_lib.PtrToFormatData(buff, cs.cslist[i].ctrl_rule_list[c].fmt,
                                cs.cslist[i].ctrl_rule_list[c].asize, 5529);   

                        }
                        if (rc < 0)
                            break;
                    }

                    // The output rule list follows the control rule list inside the same
                    // three-item entry.
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                        break;
                    cs.cslist[i].out_rule_count = rc;
                    if (rc > 0)
                    {
                        cs.cslist[i].out_rule_list = new TOUT_RULE[rc];
                        for (int c = 0; c < cs.cslist[i].out_rule_count; c++)
                        {
                            cs.cslist[i].out_rule_list[c] = new TOUT_RULE();
                            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rc < 0)
                                break;
                            rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref cs.cslist[i].out_rule_list[c].status, 1);
                            if (rc < 0)
                                break;

                            cs.cslist[i].out_rule_list[c].fmt = smsg.next;
                            rc = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (rc < 0)
                                break;
                            cs.cslist[i].out_rule_list[c].asize = rc;
                            cs.cslist[i].out_rule_list[c].value = class_data_lib.PtrToFormatData(buff, cs.cslist[i].out_rule_list[c].fmt,
                                cs.cslist[i].out_rule_list[c].asize, 5530);

                        }
                        if (rc < 0)
                            break;

                    
                    }

                }
            }
            // Returns the raw negative code; callers only test its sign.
            if (rc < 0)
                return (rc);
            return (0);
        }
        /// <summary>
        /// Reads count CEIDs, each a single U4 item, into ceid_list. Here the format comes from
        /// HSMS_LIB.get_data_format and not from the DataItemType value used directly elsewhere. A
        /// negative count returns -1, and a count of zero gives an empty ceid_list and returns 0.
        /// </summary>
        public static int DecodePauseEvent(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            if (count < 0)
                return (-1);
            ainfo.pause_event_list=new TPAUSE_EVENT();
            ainfo.pause_event_list.ce_count = count;
            ainfo.pause_event_list.ceid_list=new uint[count];
            for (int i = 0; i < count; i++)
            {
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format((int)DataItemType.DATA_ITEM_U4), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (rc < 0)
                    break;
            }
            if (rc < 0)
                return (-1);
            return (0);
        }

        /// <summary>
        /// Reads count process job states, each a list of an ASCII process job ID and a U1 state. A
        /// negative count returns -1 before anything is allocated.
        /// </summary>
        public static int DecodePRJobStatus(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            if (count < 0)
                return (-1);
            ainfo.prj_state_list =new TPRJ_STATE_LIST();
            int rc=0;
            ainfo.prj_state_list.count = count;
            ainfo.prj_state_list.prj_state_list = new TPRJ_STATE[count];
            for (int i = 0; i < count; i++)
            {
                ainfo.prj_state_list.prj_state_list[i]=new TPRJ_STATE();
                rc = HSMS.D_GetITEM_L(ref smsg);
                // The header count must be exactly 2. Any other value, such as 3 or 0, becomes -1
                // and stops decoding, so a malformed entry is never read.
                if( rc != 2)
                {
                    rc = -1;
                    break;
                }
                rc = HSMS.D_GetITEM_A(ref smsg, ref ainfo.prj_state_list.prj_state_list[i].prjid);
                if (rc < 0)
                    break;
                rc = HSMS.D_GetItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
                if( rc < 0)
                    break;

            }
            if( rc < 0)
            {
                return( -1);
            }
            return( 0);
        }

        /// <summary>
        /// Writes info's attributes as a list of two-item lists. Each one holds the attribute ID
        /// looked up from attr_index through class_ObjTab, followed by the value in the shape
        /// DecodeTOBJ_ATTR_INFO reads. A null info, or one with attr_count 0, writes an empty list
        /// and returns 0. attr_list must hold at least attr_count entries.
        /// </summary>
        public static int EncodeObjAttr(ref DSHMSG smsg, TCJ_INFO info)
        {
            int rc = 0;
            int count;
            if (info == null)
                count = 0;
            else
                count = info.attr_count;

            rc = HSMS.D_PutITEM_L(ref smsg, count);
            if (count == 0)
                return (0);
            for (int i = 0; i < count; i++)
            {
                int index = info.attr_list[i].attr_index;
                TOBJ_ATTR_INFO ainfo = info.attr_list[i];
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                // The ID string comes from the stored index and not from the attrid field, so
                // attr_index alone decides both the ID and the value layout.
                string s = class_ObjTab.GetCjObjAttrIdByIndex(index);
                HSMS.D_PutITEM_A(ref smsg, s);

                switch (index)
                {
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CJID_INDEX:
                        // The CJID attribute always takes its value from info.cjid and overwrites
                        // the entry's own cjid, so info.cjid is the value that gets sent.
                        ainfo.cjid = info.cjid;
                        rc = HSMS.D_PutITEM_A(ref smsg, ainfo.cjid);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_DATA_COLPLAN_INDEX:
                        rc = HSMS.D_PutITEM_A(ref smsg, ainfo.data_collect_plan);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CARIN_SPEC_INDEX:
                        // Both text-list attributes write the count and then each string;
                        // car_input_spec_list or curr_prjob_list must be set for these indexes.
                        TOBJ_TEXT_INFO tobj=ainfo.car_input_spec_list;
                        rc = HSMS.D_PutITEM_L(ref smsg, tobj.text_count);
                        if (rc >= 0)
                        {
                            for (int c = 0; c < tobj.text_count; c++)
                            {
                                rc = HSMS.D_PutITEM_A(ref smsg, tobj.text_list[c]);
                                if (rc < 0)
                                    break;
                            }
                        }
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PRJOB_ID_INDEX:
                        tobj=ainfo.curr_prjob_list;
                        rc = HSMS.D_PutITEM_L(ref smsg, tobj.text_count);
                        if (rc >= 0)
                        {
                            for (int c = 0; c < tobj.text_count; c++)
                            {
                                rc = HSMS.D_PutITEM_A(ref smsg, tobj.text_list[c]);
                                if (rc < 0)
                                    break;
                            }
                        }
                        break;
                    // Nested-list attributes delegate to the Encode* helper that mirrors the
                    // Decode* helper for the same index.
                    case (int)CjObjAttrN.RCP_CJ_OBJ_MTRL_OUT_STAT_INDEX:
                        rc = EncodeMOStat(ref smsg, ainfo);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_MTRL_OUT_SPEC_INDEX:
                        rc = EncodeMOSpec(ref smsg, ainfo);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PAUSE_EVENT_INFO_INDEX:
                        rc = EncodePauseEvent(ref smsg, ainfo);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CTRLSPEC_INDEX:
                        rc = EncodePrCtrlSpec(ref smsg, ainfo);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PROC_ODR_MGMT_ORDER_INDEX:
                        rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.processing_order_mgmt, 1);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_START_METHOD_INDEX:
                        rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U4, ref ainfo.start_method, 1);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_CJ_STATE_INDEX:
                        rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.state, 1);
                        break;
                    case (int)CjObjAttrN.RCP_CJ_OBJ_PRJOB_STAT_INDEX:
                        rc= EncodePRJobStatus(ref smsg, ainfo);
                        break;
                }
                if (rc < 0)
                    break;

            }
            // On failure the message is handed to HSMS_LIB.free_DSHMSG before returning -1, so
            // after a negative result the caller's smsg has already been released.
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return(-1);
            }
            return( 0);
        }
        /* mtl out stat add */
        public static int EncodeMOStat(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc;
            // Writes the count and then each entry as L2 of a U1 status and an L2 of carrier ID
            // and slot list, which is the layout DecodeMOStat reads. mtr_list and each slotid_list
            // must hold at least the counts given. With count 0 only the empty list header is
            // written, and that write's result decides the return.
            TMTRL_OUT_STAT_LIST ls= ainfo.mtrl_out_state_list;
            rc = HSMS.D_PutITEM_L(ref smsg, ls.count);
            if (ls.count > 0)
            {
                // Runs once; the breaks give one exit to the result check.
                do
                {
                    for (int i = 0; i < ls.count; i++)
                    {
                       
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtr_list[i].mtrl_status, 1);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_PutITEM_A(ref smsg, ls.mtr_list[i].carid);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_PutITEM_L(ref smsg, ls.mtr_list[i].slot_count);
                        if (rc < 0)
                            break;

                        if (rc > 0)
                        {
                            for (int c = 0; c < ls.mtr_list[i].slot_count; c++)
                            {
                                rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtr_list[i].slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                        }
                        if (rc < 0)
                            break;

                    }

                    break;
                } while (true);

                if (rc < 0)
                {
                    // Returns the library's negative code unchanged.
                    return (rc);
                }
                return (0);
            }
            if (rc < 0)
                return (rc);
            return( 0);
        }
        /* mtl out spec add ------------*/
        public static int EncodeMOSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            // Writes count entries, each an L2 of a source L2 (carrier ID, slot list) and a
            // destination L2 of the same shape, matching DecodeMOSpec. Slot arrays are read only
            // when their counts are positive. Any failed write returns -1.
            TMTRL_OUT_SPEC_LIST ls= ainfo.mtrl_out_spec_list;
            rc = HSMS.D_PutITEM_L(ref smsg, ls.count);
            if (ls.count > 0)
            {
                do
                {
                    for(int i=0; i< ls.count; i++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_PutITEM_A(ref smsg, ls.mtrs_list[i].src_carid);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_PutITEM_L(ref smsg, ls.mtrs_list[i].src_slot_count);
                        if (rc < 0)
                            break;
                        if (ls.mtrs_list[i].src_slot_count > 0)
                        {
                            for (int c = 0; c < ls.mtrs_list[i].src_slot_count; c++)
                            {
                                rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtrs_list[i].src_slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                            if (rc < 0)
                                break;

                        }

                        // The destination header is written only after every source slot, so the
                        // nesting matches what DecodeMOSpec expects.
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_PutITEM_A(ref smsg, ls.mtrs_list[i].dst_carid);
                        if (rc < 0)
                            break;

                        rc = HSMS.D_PutITEM_L(ref smsg, ls.mtrs_list[i].dst_slot_count);
                        if (rc < 0)
                            break;
                        if (ls.mtrs_list[i].dst_slot_count > 0)
                        {
                            for (int c = 0; c < ls.mtrs_list[i].dst_slot_count; c++)
                            {
                                rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ls.mtrs_list[i].dst_slotid_list[c], 1);
                                if (rc < 0)
                                    break;
                            }
                            if (rc < 0)
                                break;

                        }
                        if (rc < 0)
                            break;
                    }

                    break;
                } while (true);

                if (rc < 0)
                {
                    return (-1);
                }
                return (0);
            }
            if (rc < 0)
                return (-1);
            return( 0);
        }
        /* control spec add */
        public static int EncodePrCtrlSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;

            // Writes count entries as L3 of the process job ID, the control rules and the output
            // rules, matching DecodePrCtrlSpec. Each value is written with the fmt and asize that
            // were stored when it was decoded.
            TCTRL_SPEC_LIST cs =ainfo.ctrl_spec_list;
            rc = HSMS.D_PutITEM_L(ref smsg, cs.count);
            if (cs.count > 0)
            {
                for (int i = 0; i < cs.count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (rc < 0)
                        break;
                    rc = HSMS.D_PutITEM_A(ref smsg, cs.cslist[i].prjid);
                    if (rc < 0)
                        break;

                    rc = HSMS.D_PutITEM_L(ref smsg, cs.cslist[i].ctrl_rule_count);
                    if (rc < 0)
                        break;
                    if (cs.cslist[i].ctrl_rule_count > 0)
                    {
                        for (int c = 0; c < cs.cslist[i].ctrl_rule_count; c++)
                        {
                            rc = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (rc < 0)
                                break;
                            rc = HSMS.D_PutITEM_A(ref smsg, cs.cslist[i].ctrl_rule_list[c].name);
                            if (rc < 0)
                                break;

                            // The value goes out in its recorded format and size, so a value
                            // decoded by DecodePrCtrlSpec is re-encoded in the same item type.
                            rc = HSMS.D_PutItem(ref smsg, cs.cslist[i].ctrl_rule_list[c].fmt,
                                cs.cslist[i].ctrl_rule_list[c].value, cs.cslist[i].ctrl_rule_list[c].asize);
                            if (rc < 0)
                                break;
                            // asize is replaced with the write's return, so the stored size
                            // follows what D_PutItem reports.
                            cs.cslist[i].ctrl_rule_list[c].asize = rc;
                        }
                        if (rc < 0)
                            break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, cs.cslist[i].out_rule_count);
                    if (rc < 0)
                        break;
                    if (cs.cslist[i].out_rule_count > 0)
                    {
                        for (int c = 0; c < cs.cslist[i].out_rule_count; c++)
                        {
                            rc = HSMS.D_PutITEM_L(ref smsg, 2);
                            // Unlike the other headers in this method, the output rule header must
                            // return exactly 2; any other value becomes -1.
                            if (rc != 2)
                            {
                                rc = -1;
                                break;
                            }
                            rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref cs.cslist[i].out_rule_list[c].status, 1);
                            if (rc < 0)
                                break;

                            rc = HSMS.D_PutItem(ref smsg, cs.cslist[i].out_rule_list[c].fmt,
                                cs.cslist[i].out_rule_list[c].value, cs.cslist[i].out_rule_list[c].asize);
                            if( rc < 0)
                                break;

                        }
                        if (rc < 0)
                            break;
                    }
                }
            }
            // Returns the raw negative code from the call that failed.
            if (rc < 0)
                return (rc);
            return (0);
        }
        /* pause event add */
        public static int EncodePauseEvent(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            // Writes ce_count and then each CEID as one U4 item, using the format from
            // HSMS_LIB.get_data_format as DecodePauseEvent does. pause_event_list must be set. A
            // ce_count of zero writes only an empty list.
            rc = HSMS.D_PutITEM_L(ref smsg, ainfo.pause_event_list.ce_count);
            for (int i = 0; i < ainfo.pause_event_list.ce_count; i++)
            {
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format((int)DataItemType.DATA_ITEM_U4), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (rc < 0)
                    break;
            }
            if (rc < 0)
                return (-1);
            return (0);
        }

        /// <summary>
        /// Writes count entries, each an L2 of an ASCII process job ID and a U1 state, which is the
        /// exact two-item shape DecodePRJobStatus checks for.
        /// </summary>
        public static int EncodePRJobStatus(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            rc = HSMS.D_PutITEM_L(ref smsg, ainfo.prj_state_list.count);
            for( int i=0; i < ainfo.prj_state_list.count; i++)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0)
                    break;
                rc = HSMS.D_PutITEM_A(ref smsg, ainfo.prj_state_list.prj_state_list[i].prjid);
                if (rc < 0)
                    break;
                rc = HSMS.D_PutItem(ref smsg, (int)DataItemType.DATA_ITEM_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
            }
            if (rc < 0)
                return (-1);
            return (0);
        }
        /// <summary>
        /// Size of every scratch buffer allocated through DSH_Malloc.AllocMem, and the size limit
        /// passed to D_GetItem when a variable-format value is read into that buffer.
        /// </summary>
        const int O_SIZE = 8192;

    }
}
