/*
 * Converts control-job object attributes between SECS-II items in a DSHMSG and the TCJ_INFO /
 * TOBJ_ATTR_INFO structures, in both directions. Decoding starts at DecodeObject, which reads the
 * attribute list and hands each entry to DecodeTOBJ_ATTR_INFO. That method maps the attribute name
 * to an index through class_ObjTab and switches on it, reading scalars inline and passing nested
 * structures to the Decode helpers. EncodeObjAttr runs the same switch in reverse through the
 * matching Encode helpers, so the written layout mirrors what the decoders read. Every call
 * advances one message cursor, so items must be read or written in exactly this order.
 */
namespace CYVADOR
{
    using System;

    internal class class_OBJ_lib
    {
        /// <summary>
        /// Byte size of the scratch buffer allocated per decode call (0x2000 is 8192);
        /// DecodePrCtrlSpec also passes it as the upper bound when reading a rule value of any
        /// format into that buffer.
        /// </summary>
        private static int O_SIZE = 0x2000;

        /// <summary>
        /// Reads one list header whose length is the attribute count, then decodes that many
        /// attributes into info.attr_list. Returns -1 if the header cannot be read, otherwise the
        /// last result from DecodeTOBJ_ATTR_INFO, which is 0 on success or -1 at the first failed
        /// attribute. With a count of 0 no array is allocated, the loop is skipped and 0 is
        /// returned.
        /// </summary>
        public static int DecodeObject(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            int i;
            int ret = 0;
            int length = HSMS.D_GetITEM_L(ref smsg);
            if (length < 0)
            {
                return -1;
            }
            // attr_count keeps the announced length even when decoding stops early; slots after
            // the failing attribute are then left unset.
            info.attr_count = length;
            if (length > 0)
            {
                info.attr_list = new TOBJ_ATTR_INFO[length];
            }
            IntPtr buff = DSH_Malloc.AllocMem(O_SIZE, 0x2350);
            for (i = 0; i < length; i++)
            {
                // The new object is stored in the array before decoding, so the entry exists even
                // when its decode fails.
                TOBJ_ATTR_INFO ainfo = info.attr_list[i] = new TOBJ_ATTR_INFO();
                ret = DecodeTOBJ_ATTR_INFO(ref smsg, ref ainfo);
                if (ret < 0)
                {
                    break;
                }
                // The object id is also copied up to info.cjid so callers need not search the
                // list; if the message carries it more than once, the last one wins.
                if (ainfo.attr_index == OBJECT_CONST.EN_ObjID)
                {
                    info.cjid = ainfo.cjid;
                }
            }
            DSH_Malloc.FreeMemory(buff);
            return ret;
        }

        /// <summary>
        /// Reads count CEID items into a newly built pause_event_list. The caller has already
        /// consumed the list header and passes its length as count. Stops at the first failing item
        /// and returns -1; otherwise returns 0, including for a count of 0, where an empty array is
        /// still allocated.
        /// </summary>
        public static int DecodePauseEvent(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            ainfo.pause_event_list = new TPAUSE_EVENT();
            ainfo.pause_event_list.ce_count = count;
            ainfo.pause_event_list.ceid_list = new uint[count];
            for (int i = 0; i < count; i++)
            {
                // The item format comes from HSMS_LIB.get_data_format for X_FMT_CEID, so the type
                // read here is whatever that setting names; each call reads one element into
                // ceid_list[i].
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_CEID), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (rc < 0)
                {
                    break;
                }
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Reads count process-job state entries, each a two-element list of an ASCII process-job
        /// id and a U1 state. An entry whose list header does not report exactly 2 elements, or
        /// whose id read fails, ends decoding with -1.
        /// </summary>
        public static int DecodePRJobStatus(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            ainfo.prj_state_list = new TPRJ_STATE_LIST();
            int rc = 0;
            ainfo.prj_state_list.count = count;
            ainfo.prj_state_list.prj_state_list = new TPRJ_STATE[count];
            for (int i = 0; i < count; i++)
            {
                ainfo.prj_state_list.prj_state_list[i] = new TPRJ_STATE();
                // A length other than 2 covers both a read error and a wrongly shaped entry, so
                // both become -1.
                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc != 2)
                {
                    rc = -1;
                    break;
                }
                rc = HSMS.D_GetITEM_A(ref smsg, ref ainfo.prj_state_list.prj_state_list[i].prjid);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Decodes one attribute laid out as a two-element list: an ASCII attribute name, then a
        /// value whose shape depends on that name. The name becomes an index through
        /// class_ObjTab.GetCjObjAttrIdIndex and is stored in ainfo.attr_index. An unknown name, a
        /// failed header read or a name read returning zero or less gives -1. Results are reduced
        /// to 0 or -1, so callers never see the helpers' raw negative codes.
        /// </summary>
        public static int DecodeTOBJ_ATTR_INFO(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo)
        {
            int i;
            // This buffer is passed to the helpers below and released at the end on every path,
            // since no branch returns before the FreeMemory call.
            IntPtr buff = DSH_Malloc.AllocMem(O_SIZE, 0x2351);
            // The wrapper is read as a list header with 2 passed as the expected count; a negative
            // result goes straight to releasing the buffer.
            int ret = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref ainfo.attrid);
                if (ret > 0)
                {
                    int attr_index = class_ObjTab.GetCjObjAttrIdIndex(ainfo.attrid);
                    if (attr_index >= 0)
                    {
                        ainfo.attr_index = attr_index;
                        // An index that matches no case leaves ret at the positive result of the
                        // name read, so the attribute counts as decoded and its value item is not
                        // consumed.
                        switch (attr_index)
                        {
                            case OBJECT_CONST.EN_ObjID:
                                ret = HSMS.D_GetITEM_A(ref smsg, ref ainfo.cjid);
                                break;

                            case OBJECT_CONST.EN_DataCollectionPlan:
                                ret = HSMS.D_GetITEM_A(ref smsg, ref ainfo.data_collect_plan);
                                break;

                            // The value is a list of ASCII strings whose length sizes text_list.
                            // With length 0 the array is empty and ret stays 0. The inner break
                            // only leaves the for loop; the break after it ends the case carrying
                            // the negative ret.
                            case OBJECT_CONST.EN_CurrentPRJob:
                            {
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret < 0)
                                {
                                    break;
                                }
                                TOBJ_TEXT_INFO tobj = ainfo.curr_prjob_list = new TOBJ_TEXT_INFO();
                                tobj.text_count = ret;
                                tobj.text_list = new string[ret];
                                for (i = 0; i < tobj.text_count; i++)
                                {
                                    ret = HSMS.D_GetITEM_A(ref smsg, ref tobj.text_list[i]);
                                    if (ret < 0)
                                    {
                                        break;
                                    }
                                }
                                break;
                            }
                            // Same list-of-strings layout as EN_CurrentPRJob, stored in
                            // car_input_spec_list.
                            case OBJECT_CONST.EN_CarrierInputSpec:
                            {
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret < 0)
                                {
                                    break;
                                }
                                TOBJ_TEXT_INFO tobj = ainfo.car_input_spec_list = new TOBJ_TEXT_INFO();
                                tobj.text_count = ret;
                                tobj.text_list = new string[ret];
                                for (i = 0; i < tobj.text_count; i++)
                                {
                                    ret = HSMS.D_GetITEM_A(ref smsg, ref tobj.text_list[i]);
                                    if (ret < 0)
                                    {
                                        break;
                                    }
                                }
                                break;
                            }
                            // For nested structures the list header is read here and its length
                            // passed as count, so the helper starts directly at the first entry.
                            case OBJECT_CONST.EN_MtrlOutByStatus:
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret < 0)
                                {
                                    break;
                                }
                                ret = DecodeMOStat(ref smsg, ref ainfo, ret, buff);
                                break;

                            case OBJECT_CONST.EN_MtrlOutSpec:
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret < 0)
                                {
                                    break;
                                }
                                ret = DecodeMOSpec(ref smsg, ref ainfo, ret, buff);
                                break;

                            // A negative header result skips the helper and leaves the switch with
                            // that result, which the check after FreeMemory turns into -1.
                            case OBJECT_CONST.EN_PauseEvent:
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret >= 0)
                                {
                                    ret = DecodePauseEvent(ref smsg, ref ainfo, ret, buff);
                                }
                                break;

                            case OBJECT_CONST.EN_ProcessingCtrlSpec:
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret >= 0)
                                {
                                    ret = DecodePrCtrlSpec(ref smsg, ref ainfo, ret, buff);
                                }
                                break;

                            // Scalar attributes are read as a single U1 or BOOLEAN element
                            // straight into the attribute field.
                            case OBJECT_CONST.EN_ProcessingOrderMgmt:
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.processing_order_mgmt, 1);
                                break;

                            case OBJECT_CONST.EN_PRJobStatusList:
                                ret = HSMS.D_GetITEM_L(ref smsg);
                                if (ret < 0)
                                {
                                    break;
                                }
                                ret = DecodePRJobStatus(ref smsg, ref ainfo, ret, buff);
                                break;

                            case OBJECT_CONST.EN_StartMethod:
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref ainfo.start_method, 1);
                                break;

                            case OBJECT_CONST.EN_State:
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.state, 1);
                                break;
                        }
                    }
                    else
                    {
                        ret = -1;
                    }
                }
                else
                {
                    ret = -1;
                }
            }
            DSH_Malloc.FreeMemory(buff);
            // DecodeMOStat and DecodePrCtrlSpec pass their raw negative rc through, so this maps
            // every failure to -1.
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Decodes count material-out specifications, each L[2] { L[2] { source carrier id, L[n] of
        /// U1 source slots }, L[2] { destination carrier id, L[m] of U1 destination slots } }.
        /// mtrs_list is allocated only for a positive count, and each slot array only for a
        /// positive slot count. Returns -1 on the first failed read, else 0.
        /// </summary>
        public static int DecodeMOSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            TMTRL_OUT_SPEC_LIST tmtrl_out_spec_list = ainfo.mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();
            tmtrl_out_spec_list.count = count;
            if (count > 0)
            {
                tmtrl_out_spec_list.mtrs_list = new TMTRL_OUT_SPEC[count];
                for (int i = 0; i < count; i++)
                {
                    tmtrl_out_spec_list.mtrs_list[i] = new TMTRL_OUT_SPEC();
                    // Two list headers in a row: first the entry pair, then the source pair
                    // holding the source carrier id and its slot list.
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_spec_list.mtrs_list[i].src_carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                    {
                        break;
                    }
                    tmtrl_out_spec_list.mtrs_list[i].src_slot_count = rc;
                    // Example: a slot list of length 3 allocates src_slotid_list[3] and reads
                    // three U1 items; length 0 reads nothing and leaves the array unallocated.
                    if (rc > 0)
                    {
                        tmtrl_out_spec_list.mtrs_list[i].src_slotid_list = new int[rc];
                        for (int j = 0; j < tmtrl_out_spec_list.mtrs_list[i].src_slot_count; j++)
                        {
                            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_spec_list.mtrs_list[i].src_slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        // The inner break only leaves the slot loop; this one carries the failure
                        // out of the entry loop so the destination items are not read.
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    // Header of the destination pair, read only after all source slots have been
                    // consumed.
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_spec_list.mtrs_list[i].dst_carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                    {
                        break;
                    }
                    tmtrl_out_spec_list.mtrs_list[i].dst_slot_count = rc;
                    if (rc > 0)
                    {
                        tmtrl_out_spec_list.mtrs_list[i].dst_slotid_list = new int[rc];
                        for (int j = 0; j < tmtrl_out_spec_list.mtrs_list[i].dst_slot_count; j++)
                        {
                            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_spec_list.mtrs_list[i].dst_slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    if (rc < 0)
                    {
                        break;
                    }
                }
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Decodes count material-out status entries laid out as L[2] { U1 material status, L[2] {
        /// carrier id, L[n] of U1 slot ids } }. Unlike most helpers here it returns the raw
        /// negative rc on failure instead of -1; DecodeTOBJ_ATTR_INFO then reduces it.
        /// </summary>
        public static int DecodeMOStat(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            TMTRL_OUT_STAT_LIST tmtrl_out_stat_list = ainfo.mtrl_out_state_list = new TMTRL_OUT_STAT_LIST();
            tmtrl_out_stat_list.count = count;
            if (count > 0)
            {
                tmtrl_out_stat_list.mtr_list = new TMTRL_OUT_STAT[count];
                for (int i = 0; i < count; i++)
                {
                    tmtrl_out_stat_list.mtr_list[i] = new TMTRL_OUT_STAT();
                    // The first header opens the entry pair, whose first element is the U1 status;
                    // the second opens the carrier pair read next.
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_stat_list.mtr_list[i].mtrl_status, 1);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_stat_list.mtr_list[i].carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                    {
                        break;
                    }
                    tmtrl_out_stat_list.mtr_list[i].slot_count = rc;
                    if (rc > 0)
                    {
                        tmtrl_out_stat_list.mtr_list[i].slotid_list = new int[rc];
                        for (int j = 0; j < tmtrl_out_stat_list.mtr_list[i].slot_count; j++)
                        {
                            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_stat_list.mtr_list[i].slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                    }
                    if (rc < 0)
                    {
                        break;
                    }
                }
            }
            if (rc < 0)
            {
                return rc;
            }
            return 0;
        }

        /// <summary>
        /// Decodes count processing-control specifications, each L[3] { ASCII process-job id, L[n]
        /// control rules, L[m] output rules }. A control rule is L[2] { ASCII name, value } and an
        /// output rule is L[2] { U1 status, value }, where the value may be an item of any format.
        /// Returns the raw negative rc at the first failure, else 0.
        /// </summary>
        public static int DecodePrCtrlSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int rc = 0;
            TCTRL_SPEC_LIST tctrl_spec_list = ainfo.ctrl_spec_list = new TCTRL_SPEC_LIST();
            tctrl_spec_list.count = count;
            if (count > 0)
            {
                tctrl_spec_list.cslist = new TCTRL_SPEC[count];
                for (int i = 0; i < count; i++)
                {
                    tctrl_spec_list.cslist[i] = new TCTRL_SPEC();
                    // Each specification must open with a list header requested with 3 elements; a
                    // negative result abandons the remaining entries.
                    rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_A(ref smsg, ref tctrl_spec_list.cslist[i].prjid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                    {
                        break;
                    }
                    tctrl_spec_list.cslist[i].ctrl_rule_count = rc;
                    if (rc > 0)
                    {
                        tctrl_spec_list.cslist[i].ctrl_rule_list = new TCTRL_RULE[rc];
                        for (int j = 0; j < tctrl_spec_list.cslist[i].ctrl_rule_count; j++)
                        {
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j] = new TCTRL_RULE();
                            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rc < 0)
                            {
                                break;
                            }
                            rc = HSMS.D_GetITEM_A(ref smsg, ref tctrl_spec_list.cslist[i].ctrl_rule_list[j].name);
                            if (rc < 0)
                            {
                                break;
                            }
                            // smsg.next is read before the item is consumed and used as the format
                            // to read, so a value of any item type is accepted and its format is
                            // kept in fmt for re-encoding.
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt = smsg.next;
                            // The value is read into the shared scratch buffer with O_SIZE as the
                            // limit, and the returned size is kept in asize for the conversion and
                            // for EncodePrCtrlSpec.
                            rc = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (rc < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].asize = rc;
                            // The buffer is converted into a managed value at once because the
                            // next rule's read reuses and overwrites the same buffer.
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].value = class_data_lib.PtrToFormatData(buff, tctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt, tctrl_spec_list.cslist[i].ctrl_rule_list[j].asize, 5529);
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    // The output-rule header is read even when the control-rule list was empty,
                    // since every L[3] entry carries both lists.
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0)
                    {
                        break;
                    }
                    tctrl_spec_list.cslist[i].out_rule_count = rc;
                    if (rc > 0)
                    {
                        tctrl_spec_list.cslist[i].out_rule_list = new TOUT_RULE[rc];
                        for (int k = 0; k < tctrl_spec_list.cslist[i].out_rule_count; k++)
                        {
                            tctrl_spec_list.cslist[i].out_rule_list[k] = new TOUT_RULE();
                            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (rc < 0)
                            {
                                break;
                            }
                            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tctrl_spec_list.cslist[i].out_rule_list[k].status, 1);
                            if (rc < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].out_rule_list[k].fmt = smsg.next;
                            // Output rules use the same peek-format, buffer read and conversion
                            // steps as control rules; only the conversion's last argument differs.
                            rc = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (rc < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].out_rule_list[k].asize = rc;
                            tctrl_spec_list.cslist[i].out_rule_list[k].value = class_data_lib.PtrToFormatData(buff, tctrl_spec_list.cslist[i].out_rule_list[k].fmt, tctrl_spec_list.cslist[i].out_rule_list[k].asize, 5530);
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                }
            }
            if (rc < 0)
            {
                return rc;
            }
            return 0;
        }

        /// <summary>
        /// Writes mtrl_out_spec_list in the same nested layout that DecodeMOSpec reads. mtrs_list
        /// must be set when count is positive, and each slot array must hold at least its stated
        /// count. Returns -1 on the first failed write, else 0.
        /// </summary>
        public static int EncodeMOSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            TMTRL_OUT_SPEC_LIST mtrl_out_spec_list = ainfo.mtrl_out_spec_list;
            // The outer list length goes first; with a count of 0 this empty list is the whole
            // output.
            rc = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.count);
            if (mtrl_out_spec_list.count > 0)
            {
                for (int i = 0; i < mtrl_out_spec_list.count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_A(ref smsg, mtrl_out_spec_list.mtrs_list[i].src_carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.mtrs_list[i].src_slot_count);
                    if (rc < 0)
                    {
                        break;
                    }
                    if (mtrl_out_spec_list.mtrs_list[i].src_slot_count > 0)
                    {
                        for (int j = 0; j < mtrl_out_spec_list.mtrs_list[i].src_slot_count; j++)
                        {
                            rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_spec_list.mtrs_list[i].src_slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_A(ref smsg, mtrl_out_spec_list.mtrs_list[i].dst_carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.mtrs_list[i].dst_slot_count);
                    if (rc < 0)
                    {
                        break;
                    }
                    if (mtrl_out_spec_list.mtrs_list[i].dst_slot_count > 0)
                    {
                        for (int j = 0; j < mtrl_out_spec_list.mtrs_list[i].dst_slot_count; j++)
                        {
                            rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_spec_list.mtrs_list[i].dst_slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    if (rc < 0)
                    {
                        break;
                    }
                }
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes mtrl_out_state_list in the layout DecodeMOStat reads: per entry L[2] { U1 status,
        /// L[2] { carrier id, L[n] U1 slots } }. Returns the raw negative rc on failure, else 0.
        /// </summary>
        public static int EncodeMOStat(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc;
            TMTRL_OUT_STAT_LIST mtrl_out_state_list = ainfo.mtrl_out_state_list;
            rc = HSMS.D_PutITEM_L(ref smsg, mtrl_out_state_list.count);
            if (mtrl_out_state_list.count > 0)
            {
                for (int i = 0; i < mtrl_out_state_list.count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_state_list.mtr_list[i].mtrl_status, 1);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_A(ref smsg, mtrl_out_state_list.mtr_list[i].carid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, mtrl_out_state_list.mtr_list[i].slot_count);
                    if (rc < 0)
                    {
                        break;
                    }
                    if (rc > 0)
                    {
                        for (int j = 0; j < mtrl_out_state_list.mtr_list[i].slot_count; j++)
                        {
                            rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_state_list.mtr_list[i].slotid_list[j], 1);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                    }
                    if (rc < 0)
                    {
                        break;
                    }
                }
            }
            if (rc < 0)
            {
                return rc;
            }
            return 0;
        }

        /// <summary>
        /// Writes every attribute of info as L[attr_count] of L[2] { ASCII attribute name, value },
        /// the inverse of DecodeObject. A null info or zero count writes an empty list and returns
        /// 0. On the first failure the whole message is released with HSMS_LIB.free_DSHMSG and -1
        /// is returned, so the caller must not send or reuse smsg afterwards.
        /// </summary>
        public static int EncodeObjAttr(ref DSHMSG smsg, TCJ_INFO info)
        {
            int rc;
            int attr_count = (info == null) ? 0 : info.attr_count;
            rc = HSMS.D_PutITEM_L(ref smsg, attr_count);
            if (attr_count == 0)
            {
                return 0;
            }
            for (int i = 0; i < attr_count; i++)
            {
                int index = info.attr_list[i].attr_index;
                TOBJ_ATTR_INFO ainfo = info.attr_list[i];
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                // The name comes from the stored attr_index through
                // class_ObjTab.GetCjObjAttrIdByIndex, the reverse of the lookup used when
                // decoding.
                string attrid = class_ObjTab.GetCjObjAttrIdByIndex(index);
                HSMS.D_PutITEM_A(ref smsg, attrid);
                // An index with no case below writes nothing after the name.
                switch (index)
                {
                    case OBJECT_CONST.EN_ObjID:
                        // The object-level cjid overwrites the attribute's own copy before
                        // writing, so info.cjid is what goes out.
                        ainfo.cjid = info.cjid;
                        rc = HSMS.D_PutITEM_A(ref smsg, ainfo.cjid);
                        break;

                    case OBJECT_CONST.EN_DataCollectionPlan:
                        rc = HSMS.D_PutITEM_A(ref smsg, ainfo.data_collect_plan);
                        break;

                    case OBJECT_CONST.EN_CurrentPRJob:
                    {
                        TOBJ_TEXT_INFO curr_prjob_list = ainfo.curr_prjob_list;
                        rc = HSMS.D_PutITEM_L(ref smsg, curr_prjob_list.text_count);
                        if (rc < 0)
                        {
                            break;
                        }
                        for (int k = 0; k < curr_prjob_list.text_count; k++)
                        {
                            rc = HSMS.D_PutITEM_A(ref smsg, curr_prjob_list.text_list[k]);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        break;
                    }
                    case OBJECT_CONST.EN_CarrierInputSpec:
                    {
                        TOBJ_TEXT_INFO car_input_spec_list = ainfo.car_input_spec_list;
                        rc = HSMS.D_PutITEM_L(ref smsg, car_input_spec_list.text_count);
                        if (rc < 0)
                        {
                            break;
                        }
                        for (int j = 0; j < car_input_spec_list.text_count; j++)
                        {
                            rc = HSMS.D_PutITEM_A(ref smsg, car_input_spec_list.text_list[j]);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        break;
                    }
                    // Nested attributes go to the Encode helpers, which write their own list
                    // header from the stored count.
                    case OBJECT_CONST.EN_MtrlOutByStatus:
                        rc = EncodeMOStat(ref smsg, ainfo);
                        break;

                    case OBJECT_CONST.EN_MtrlOutSpec:
                        rc = EncodeMOSpec(ref smsg, ainfo);
                        break;

                    case OBJECT_CONST.EN_PauseEvent:
                        rc = EncodePauseEvent(ref smsg, ainfo);
                        break;

                    case OBJECT_CONST.EN_ProcessingCtrlSpec:
                        rc = EncodePrCtrlSpec(ref smsg, ainfo);
                        break;

                    case OBJECT_CONST.EN_ProcessingOrderMgmt:
                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ainfo.processing_order_mgmt, 1);
                        break;

                    case OBJECT_CONST.EN_PRJobStatusList:
                        rc = EncodePRJobStatus(ref smsg, ainfo);
                        break;

                    case OBJECT_CONST.EN_StartMethod:
                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref ainfo.start_method, 1);
                        break;

                    case OBJECT_CONST.EN_State:
                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ainfo.state, 1);
                        break;
                }
                if (rc < 0)
                {
                    break;
                }
            }
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes the pause-event CEIDs as L[ce_count] of items in the configured CEID format,
        /// mirroring DecodePauseEvent. pause_event_list must be set; returns -1 on the first failed
        /// write.
        /// </summary>
        public static int EncodePauseEvent(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            rc = HSMS.D_PutITEM_L(ref smsg, ainfo.pause_event_list.ce_count);
            for (int i = 0; i < ainfo.pause_event_list.ce_count; i++)
            {
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_CEID), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (rc < 0)
                {
                    break;
                }
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes ctrl_spec_list in the L[3] layout DecodePrCtrlSpec reads. Each rule value is
        /// written with its stored fmt, value and asize, so values decoded from a message go back
        /// out in their original item format. Returns the raw negative rc on failure, else 0.
        /// </summary>
        public static int EncodePrCtrlSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            TCTRL_SPEC_LIST ctrl_spec_list = ainfo.ctrl_spec_list;
            rc = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.count);
            if (ctrl_spec_list.count > 0)
            {
                for (int i = 0; i < ctrl_spec_list.count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_A(ref smsg, ctrl_spec_list.cslist[i].prjid);
                    if (rc < 0)
                    {
                        break;
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_count);
                    if (rc < 0)
                    {
                        break;
                    }
                    if (ctrl_spec_list.cslist[i].ctrl_rule_count > 0)
                    {
                        for (int j = 0; j < ctrl_spec_list.cslist[i].ctrl_rule_count; j++)
                        {
                            rc = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (rc < 0)
                            {
                                break;
                            }
                            rc = HSMS.D_PutITEM_A(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_list[j].name);
                            if (rc < 0)
                            {
                                break;
                            }
                            rc = HSMS.D_PutItem(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt, ctrl_spec_list.cslist[i].ctrl_rule_list[j].value, ctrl_spec_list.cslist[i].ctrl_rule_list[j].asize);
                            if (rc < 0)
                            {
                                break;
                            }
                            // The control rule's asize is replaced with the write's result, so the
                            // stored size follows the last encoding.
                            ctrl_spec_list.cslist[i].ctrl_rule_list[j].asize = rc;
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                    rc = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.cslist[i].out_rule_count);
                    if (rc < 0)
                    {
                        break;
                    }
                    if (ctrl_spec_list.cslist[i].out_rule_count > 0)
                    {
                        for (int k = 0; k < ctrl_spec_list.cslist[i].out_rule_count; k++)
                        {
                            // Here the list-header write must return exactly 2; any other result
                            // is treated as failure and set to -1.
                            rc = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (rc != 2)
                            {
                                rc = -1;
                                break;
                            }
                            rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ctrl_spec_list.cslist[i].out_rule_list[k].status, 1);
                            if (rc < 0)
                            {
                                break;
                            }
                            rc = HSMS.D_PutItem(ref smsg, ctrl_spec_list.cslist[i].out_rule_list[k].fmt, ctrl_spec_list.cslist[i].out_rule_list[k].value, ctrl_spec_list.cslist[i].out_rule_list[k].asize);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        if (rc < 0)
                        {
                            break;
                        }
                    }
                }
            }
            if (rc < 0)
            {
                return rc;
            }
            return 0;
        }

        /// <summary>
        /// Writes prj_state_list as L[count] of L[2] { ASCII process-job id, U1 state }, mirroring
        /// DecodePRJobStatus; returns -1 when the loop ends on a negative result, else 0.
        /// </summary>
        public static int EncodePRJobStatus(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int rc = 0;
            rc = HSMS.D_PutITEM_L(ref smsg, ainfo.prj_state_list.count);
            for (int i = 0; i < ainfo.prj_state_list.count; i++)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_PutITEM_A(ref smsg, ainfo.prj_state_list.prj_state_list[i].prjid);
                if (rc < 0)
                {
                    break;
                }
                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
            }
            if (rc < 0)
            {
                return -1;
            }
            return 0;
        }
    }
}
