namespace CYVADOR
{
    using System;

    internal class class_OBJ_lib
    {
        private static int O_SIZE = 0x2000;

        public static int DecodeObject(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            int num;
            int num2 = 0;
            int length = HSMS.D_GetITEM_L(ref smsg);
            if (length < 0)
            {
                return -1;
            }
            info.attr_count = length;
            if (length > 0)
            {
                info.attr_list = new TOBJ_ATTR_INFO[length];
            }
            IntPtr buff = DSH_Malloc.AllocMem(O_SIZE, 0x2350);
            for (num = 0; num < length; num++)
            {
                TOBJ_ATTR_INFO toba = info.attr_list[num] = new TOBJ_ATTR_INFO();
                num2 = DecodeTOBJ_ATTR_INFO(ref smsg, ref toba);
                if (num2 < 0)
                {
                    break;
                }
                if (toba.attr_index == 0)
                {
                    info.cjid = toba.cjid;
                }
            }
            DSH_Malloc.FreeMemory(buff);
            return num2;
        }

        public static int DecodePauseEvent(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int num2 = 0;
            ainfo.pause_event_list = new TPAUSE_EVENT();
            ainfo.pause_event_list.ce_count = count;
            ainfo.pause_event_list.ceid_list = new uint[count];
            for (int i = 0; i < count; i++)
            {
                num2 = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(9), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (num2 < 0)
                {
                    break;
                }
            }
            if (num2 < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodePRJobStatus(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            ainfo.prj_state_list = new TPRJ_STATE_LIST();
            int num = 0;
            ainfo.prj_state_list.count = count;
            ainfo.prj_state_list.prj_state_list = new TPRJ_STATE[count];
            for (int i = 0; i < count; i++)
            {
                ainfo.prj_state_list.prj_state_list[i] = new TPRJ_STATE();
                num = HSMS.D_GetITEM_L(ref smsg);
                if (num != 2)
                {
                    num = -1;
                    break;
                }
                num = HSMS.D_GetITEM_A(ref smsg, ref ainfo.prj_state_list.prj_state_list[i].prjid);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeTOBJ_ATTR_INFO(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo)
        {
            int num;
            IntPtr buff = DSH_Malloc.AllocMem(O_SIZE, 0x2351);
            int index = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (index >= 0)
            {
                index = HSMS.D_GetITEM_A(ref smsg, ref ainfo.attrid);
                if (index > 0)
                {
                    int attr_index = class_ObjTab.GetCjObjAttrIdIndex(ainfo.attrid);
                    if (attr_index >= 0)
                    {
                        ainfo.attr_index = attr_index;
                        switch (attr_index)
                        {
                            case 0:
                                index = HSMS.D_GetITEM_A(ref smsg, ref ainfo.cjid);
                                break;

                            case 3:
                                index = HSMS.D_GetITEM_A(ref smsg, ref ainfo.data_collect_plan);
                                break;

                            case 2:
                            {
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index < 0)
                                {
                                    break;
                                }
                                TOBJ_TEXT_INFO toti2 = ainfo.curr_prjob_list = new TOBJ_TEXT_INFO();
                                toti2.text_count = index;
                                toti2.text_list = new string[index];
                                for (num = 0; num < toti2.text_count; num++)
                                {
                                    index = HSMS.D_GetITEM_A(ref smsg, ref toti2.text_list[num]);
                                    if (index < 0)
                                    {
                                        break;
                                    }
                                }
                                break;
                            }
                            case 1:
                            {
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index < 0)
                                {
                                    break;
                                }
                                TOBJ_TEXT_INFO toti = ainfo.car_input_spec_list = new TOBJ_TEXT_INFO();
                                toti.text_count = index;
                                toti.text_list = new string[index];
                                for (num = 0; num < toti.text_count; num++)
                                {
                                    index = HSMS.D_GetITEM_A(ref smsg, ref toti.text_list[num]);
                                    if (index < 0)
                                    {
                                        break;
                                    }
                                }
                                break;
                            }
                            case 4:
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index < 0)
                                {
                                    break;
                                }
                                index = DecodeMOStat(ref smsg, ref ainfo, index, buff);
                                break;

                            case 5:
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index < 0)
                                {
                                    break;
                                }
                                index = DecodeMOSpec(ref smsg, ref ainfo, index, buff);
                                break;

                            case 6:
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index >= 0)
                                {
                                    index = DecodePauseEvent(ref smsg, ref ainfo, index, buff);
                                }
                                break;

                            case 7:
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index >= 0)
                                {
                                    index = DecodePrCtrlSpec(ref smsg, ref ainfo, index, buff);
                                }
                                break;

                            case 8:
                                index = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.processing_order_mgmt, 1);
                                break;

                            case 9:
                                index = HSMS.D_GetITEM_L(ref smsg);
                                if (index < 0)
                                {
                                    break;
                                }
                                index = DecodePRJobStatus(ref smsg, ref ainfo, index, buff);
                                break;

                            case 10:
                                index = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref ainfo.start_method, 1);
                                break;

                            case 11:
                                index = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref ainfo.state, 1);
                                break;
                        }
                    }
                    else
                    {
                        index = -1;
                    }
                }
                else
                {
                    index = -1;
                }
            }
            DSH_Malloc.FreeMemory(buff);
            if (index < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeMOSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int num3 = 0;
            TMTRL_OUT_SPEC_LIST tmtrl_out_spec_list = ainfo.mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();
            tmtrl_out_spec_list.count = count;
            if (count > 0)
            {
                tmtrl_out_spec_list.mtrs_list = new TMTRL_OUT_SPEC[count];
                for (int i = 0; i < count; i++)
                {
                    tmtrl_out_spec_list.mtrs_list[i] = new TMTRL_OUT_SPEC();
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_spec_list.mtrs_list[i].src_carid);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_L(ref smsg);
                    if (num3 < 0)
                    {
                        break;
                    }
                    tmtrl_out_spec_list.mtrs_list[i].src_slot_count = num3;
                    if (num3 > 0)
                    {
                        tmtrl_out_spec_list.mtrs_list[i].src_slotid_list = new int[num3];
                        for (int j = 0; j < tmtrl_out_spec_list.mtrs_list[i].src_slot_count; j++)
                        {
                            num3 = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_spec_list.mtrs_list[i].src_slotid_list[j], 1);
                            if (num3 < 0)
                            {
                                break;
                            }
                        }
                        if (num3 < 0)
                        {
                            break;
                        }
                    }
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_spec_list.mtrs_list[i].dst_carid);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_L(ref smsg);
                    if (num3 < 0)
                    {
                        break;
                    }
                    tmtrl_out_spec_list.mtrs_list[i].dst_slot_count = num3;
                    if (num3 > 0)
                    {
                        tmtrl_out_spec_list.mtrs_list[i].dst_slotid_list = new int[num3];
                        for (int j = 0; j < tmtrl_out_spec_list.mtrs_list[i].dst_slot_count; j++)
                        {
                            num3 = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_spec_list.mtrs_list[i].dst_slotid_list[j], 1);
                            if (num3 < 0)
                            {
                                break;
                            }
                        }
                        if (num3 < 0)
                        {
                            break;
                        }
                    }
                    if (num3 < 0)
                    {
                        break;
                    }
                }
            }
            if (num3 < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeMOStat(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int num3 = 0;
            TMTRL_OUT_STAT_LIST tmtrl_out_stat_list = ainfo.mtrl_out_state_list = new TMTRL_OUT_STAT_LIST();
            tmtrl_out_stat_list.count = count;
            if (count > 0)
            {
                tmtrl_out_stat_list.mtr_list = new TMTRL_OUT_STAT[count];
                for (int i = 0; i < count; i++)
                {
                    tmtrl_out_stat_list.mtr_list[i] = new TMTRL_OUT_STAT();
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_stat_list.mtr_list[i].mtrl_status, 1);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_A(ref smsg, ref tmtrl_out_stat_list.mtr_list[i].carid);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_L(ref smsg);
                    if (num3 < 0)
                    {
                        break;
                    }
                    tmtrl_out_stat_list.mtr_list[i].slot_count = num3;
                    if (num3 > 0)
                    {
                        tmtrl_out_stat_list.mtr_list[i].slotid_list = new int[num3];
                        for (int j = 0; j < tmtrl_out_stat_list.mtr_list[i].slot_count; j++)
                        {
                            num3 = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tmtrl_out_stat_list.mtr_list[i].slotid_list[j], 1);
                            if (num3 < 0)
                            {
                                break;
                            }
                        }
                    }
                    if (num3 < 0)
                    {
                        break;
                    }
                }
            }
            if (num3 < 0)
            {
                return num3;
            }
            return 0;
        }

        public static int DecodePrCtrlSpec(ref DSHMSG smsg, ref TOBJ_ATTR_INFO ainfo, int count, IntPtr buff)
        {
            int num3 = 0;
            TCTRL_SPEC_LIST tctrl_spec_list = ainfo.ctrl_spec_list = new TCTRL_SPEC_LIST();
            tctrl_spec_list.count = count;
            if (count > 0)
            {
                tctrl_spec_list.cslist = new TCTRL_SPEC[count];
                for (int i = 0; i < count; i++)
                {
                    tctrl_spec_list.cslist[i] = new TCTRL_SPEC();
                    num3 = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_A(ref smsg, ref tctrl_spec_list.cslist[i].prjid);
                    if (num3 < 0)
                    {
                        break;
                    }
                    num3 = HSMS.D_GetITEM_L(ref smsg);
                    if (num3 < 0)
                    {
                        break;
                    }
                    tctrl_spec_list.cslist[i].ctrl_rule_count = num3;
                    if (num3 > 0)
                    {
                        tctrl_spec_list.cslist[i].ctrl_rule_list = new TCTRL_RULE[num3];
                        for (int j = 0; j < tctrl_spec_list.cslist[i].ctrl_rule_count; j++)
                        {
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j] = new TCTRL_RULE();
                            num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (num3 < 0)
                            {
                                break;
                            }
                            num3 = HSMS.D_GetITEM_A(ref smsg, ref tctrl_spec_list.cslist[i].ctrl_rule_list[j].name);
                            if (num3 < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt = smsg.next;
                            num3 = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (num3 < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].asize = num3;
                            tctrl_spec_list.cslist[i].ctrl_rule_list[j].value = class_data_lib.PtrToFormatData(buff, tctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt, tctrl_spec_list.cslist[i].ctrl_rule_list[j].asize, 5529);
                        }
                        if (num3 < 0)
                        {
                            break;
                        }
                    }
                    num3 = HSMS.D_GetITEM_L(ref smsg);
                    if (num3 < 0)
                    {
                        break;
                    }
                    tctrl_spec_list.cslist[i].out_rule_count = num3;
                    if (num3 > 0)
                    {
                        tctrl_spec_list.cslist[i].out_rule_list = new TOUT_RULE[num3];
                        for (int k = 0; k < tctrl_spec_list.cslist[i].out_rule_count; k++)
                        {
                            tctrl_spec_list.cslist[i].out_rule_list[k] = new TOUT_RULE();
                            num3 = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (num3 < 0)
                            {
                                break;
                            }
                            num3 = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref tctrl_spec_list.cslist[i].out_rule_list[k].status, 1);
                            if (num3 < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].out_rule_list[k].fmt = smsg.next;
                            num3 = HSMS.D_GetItem(ref smsg, smsg.next, buff, O_SIZE);
                            if (num3 < 0)
                            {
                                break;
                            }
                            tctrl_spec_list.cslist[i].out_rule_list[k].asize = num3;
                            tctrl_spec_list.cslist[i].out_rule_list[k].value = class_data_lib.PtrToFormatData(buff, tctrl_spec_list.cslist[i].out_rule_list[k].fmt, tctrl_spec_list.cslist[i].out_rule_list[k].asize, 5530);
                        }
                        if (num3 < 0)
                        {
                            break;
                        }
                    }
                }
            }
            if (num3 < 0)
            {
                return num3;
            }
            return 0;
        }

        public static int EncodeMOSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int num = 0;
            TMTRL_OUT_SPEC_LIST mtrl_out_spec_list = ainfo.mtrl_out_spec_list;
            num = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.count);
            if (mtrl_out_spec_list.count > 0)
            {
                for (int i = 0; i < mtrl_out_spec_list.count; i++)
                {
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, mtrl_out_spec_list.mtrs_list[i].src_carid);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.mtrs_list[i].src_slot_count);
                    if (num < 0)
                    {
                        break;
                    }
                    if (mtrl_out_spec_list.mtrs_list[i].src_slot_count > 0)
                    {
                        for (int j = 0; j < mtrl_out_spec_list.mtrs_list[i].src_slot_count; j++)
                        {
                            num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_spec_list.mtrs_list[i].src_slotid_list[j], 1);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                        if (num < 0)
                        {
                            break;
                        }
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, mtrl_out_spec_list.mtrs_list[i].dst_carid);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, mtrl_out_spec_list.mtrs_list[i].dst_slot_count);
                    if (num < 0)
                    {
                        break;
                    }
                    if (mtrl_out_spec_list.mtrs_list[i].dst_slot_count > 0)
                    {
                        for (int j = 0; j < mtrl_out_spec_list.mtrs_list[i].dst_slot_count; j++)
                        {
                            num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_spec_list.mtrs_list[i].dst_slotid_list[j], 1);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                        if (num < 0)
                        {
                            break;
                        }
                    }
                    if (num < 0)
                    {
                        break;
                    }
                }
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int EncodeMOStat(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int num;
            TMTRL_OUT_STAT_LIST mtrl_out_state_list = ainfo.mtrl_out_state_list;
            num = HSMS.D_PutITEM_L(ref smsg, mtrl_out_state_list.count);
            if (mtrl_out_state_list.count > 0)
            {
                for (int i = 0; i < mtrl_out_state_list.count; i++)
                {
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_state_list.mtr_list[i].mtrl_status, 1);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, mtrl_out_state_list.mtr_list[i].carid);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, mtrl_out_state_list.mtr_list[i].slot_count);
                    if (num < 0)
                    {
                        break;
                    }
                    if (num > 0)
                    {
                        for (int j = 0; j < mtrl_out_state_list.mtr_list[i].slot_count; j++)
                        {
                            num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref mtrl_out_state_list.mtr_list[i].slotid_list[j], 1);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                    }
                    if (num < 0)
                    {
                        break;
                    }
                }
            }
            if (num < 0)
            {
                return num;
            }
            return 0;
        }

        public static int EncodeObjAttr(ref DSHMSG smsg, TCJ_INFO info)
        {
            int num;
            int attr_count = (info == null) ? 0 : info.attr_count;
            num = HSMS.D_PutITEM_L(ref smsg, attr_count);
            if (attr_count == 0)
            {
                return 0;
            }
            for (int i = 0; i < attr_count; i++)
            {
                int index = info.attr_list[i].attr_index;
                TOBJ_ATTR_INFO toba = info.attr_list[i];
                num = HSMS.D_PutITEM_L(ref smsg, 2);
                string src = class_ObjTab.GetCjObjAttrIdByIndex(index);
                HSMS.D_PutITEM_A(ref smsg, src);
                switch (index)
                {
                    case 0:
                        toba.cjid = info.cjid;
                        num = HSMS.D_PutITEM_A(ref smsg, toba.cjid);
                        break;

                    case 3:
                        num = HSMS.D_PutITEM_A(ref smsg, toba.data_collect_plan);
                        break;

                    case 2:
                    {
                        TOBJ_TEXT_INFO curr_prjob_list = toba.curr_prjob_list;
                        num = HSMS.D_PutITEM_L(ref smsg, curr_prjob_list.text_count);
                        if (num < 0)
                        {
                            break;
                        }
                        for (int k = 0; k < curr_prjob_list.text_count; k++)
                        {
                            num = HSMS.D_PutITEM_A(ref smsg, curr_prjob_list.text_list[k]);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                        break;
                    }
                    case 1:
                    {
                        TOBJ_TEXT_INFO car_input_spec_list = toba.car_input_spec_list;
                        num = HSMS.D_PutITEM_L(ref smsg, car_input_spec_list.text_count);
                        if (num < 0)
                        {
                            break;
                        }
                        for (int j = 0; j < car_input_spec_list.text_count; j++)
                        {
                            num = HSMS.D_PutITEM_A(ref smsg, car_input_spec_list.text_list[j]);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                        break;
                    }
                    case 4:
                        num = EncodeMOStat(ref smsg, toba);
                        break;

                    case 5:
                        num = EncodeMOSpec(ref smsg, toba);
                        break;

                    case 6:
                        num = EncodePauseEvent(ref smsg, toba);
                        break;

                    case 7:
                        num = EncodePrCtrlSpec(ref smsg, toba);
                        break;

                    case 8:
                        num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref toba.processing_order_mgmt, 1);
                        break;

                    case 9:
                        num = EncodePRJobStatus(ref smsg, toba);
                        break;

                    case 10:
                        num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref toba.start_method, 1);
                        break;

                    case 11:
                        num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref toba.state, 1);
                        break;
                }
                if (num < 0)
                {
                    break;
                }
            }
            if (num < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int EncodePauseEvent(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int num2 = 0;
            num2 = HSMS.D_PutITEM_L(ref smsg, ainfo.pause_event_list.ce_count);
            for (int i = 0; i < ainfo.pause_event_list.ce_count; i++)
            {
                num2 = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(9), ref ainfo.pause_event_list.ceid_list[i], 1);
                if (num2 < 0)
                {
                    break;
                }
            }
            if (num2 < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int EncodePrCtrlSpec(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int num = 0;
            TCTRL_SPEC_LIST ctrl_spec_list = ainfo.ctrl_spec_list;
            num = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.count);
            if (ctrl_spec_list.count > 0)
            {
                for (int i = 0; i < ctrl_spec_list.count; i++)
                {
                    num = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, ctrl_spec_list.cslist[i].prjid);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_count);
                    if (num < 0)
                    {
                        break;
                    }
                    if (ctrl_spec_list.cslist[i].ctrl_rule_count > 0)
                    {
                        for (int j = 0; j < ctrl_spec_list.cslist[i].ctrl_rule_count; j++)
                        {
                            num = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (num < 0)
                            {
                                break;
                            }
                            num = HSMS.D_PutITEM_A(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_list[j].name);
                            if (num < 0)
                            {
                                break;
                            }
                            num = HSMS.D_PutItem(ref smsg, ctrl_spec_list.cslist[i].ctrl_rule_list[j].fmt, ctrl_spec_list.cslist[i].ctrl_rule_list[j].value, ctrl_spec_list.cslist[i].ctrl_rule_list[j].asize);
                            if (num < 0)
                            {
                                break;
                            }
                            ctrl_spec_list.cslist[i].ctrl_rule_list[j].asize = num;
                        }
                        if (num < 0)
                        {
                            break;
                        }
                    }
                    num = HSMS.D_PutITEM_L(ref smsg, ctrl_spec_list.cslist[i].out_rule_count);
                    if (num < 0)
                    {
                        break;
                    }
                    if (ctrl_spec_list.cslist[i].out_rule_count > 0)
                    {
                        for (int k = 0; k < ctrl_spec_list.cslist[i].out_rule_count; k++)
                        {
                            num = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (num != 2)
                            {
                                num = -1;
                                break;
                            }
                            num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ctrl_spec_list.cslist[i].out_rule_list[k].status, 1);
                            if (num < 0)
                            {
                                break;
                            }
                            num = HSMS.D_PutItem(ref smsg, ctrl_spec_list.cslist[i].out_rule_list[k].fmt, ctrl_spec_list.cslist[i].out_rule_list[k].value, ctrl_spec_list.cslist[i].out_rule_list[k].asize);
                            if (num < 0)
                            {
                                break;
                            }
                        }
                        if (num < 0)
                        {
                            break;
                        }
                    }
                }
            }
            if (num < 0)
            {
                return num;
            }
            return 0;
        }

        public static int EncodePRJobStatus(ref DSHMSG smsg, TOBJ_ATTR_INFO ainfo)
        {
            int num = 0;
            num = HSMS.D_PutITEM_L(ref smsg, ainfo.prj_state_list.count);
            for (int i = 0; i < ainfo.prj_state_list.count; i++)
            {
                num = HSMS.D_PutITEM_L(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutITEM_A(ref smsg, ainfo.prj_state_list.prj_state_list[i].prjid);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref ainfo.prj_state_list.prj_state_list[i].state, 1);
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }
    }
}
