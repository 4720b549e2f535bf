namespace CYVADOR
{
    public class class_S3F17
    {
        private static int BUFF_SIZE = 0x2000;
        private static uint dataid = 0;

        public static int DecodeS3F17(ref DSHMSG smsg, ref TCACT_INFO info)
        {
            if (info == null)
            {
                info = new TCACT_INFO();
            }
            else
            {
                info.clear();
            }
            HSMS.D_InitItemGet(ref smsg);
            int num;
            while (true)
            {
                num = HSMS.D_GetITEM_LX(ref smsg, 5);
                if (num < 0)
                {
                    break;
                }
                int num2 = 0;
                num = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetITEM_A(ref smsg, ref info.action);
                if (num < 0)
                {
                    break;
                }
                info.action_index = class_CACT_TAB.get_cact_action_index(info.action);
                if (info.action_index < 0)
                {
                    num = -1;
                    break;
                }
                num = HSMS.D_GetITEM_A(ref smsg, ref info.carid);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(14), ref info.port, 1);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetITEM_L(ref smsg);
                if (num < 0)
                {
                    break;
                }
                info.attr_count = num;
                if (num == 0)
                {
                    break;
                }
                info.attr_list = new TCACT_ATTR[num];
                num2 = 0;
                while (true)
                {
                    if (num2 >= info.attr_count)
                    {
                        break;
                    }
                    info.attr_list[num2] = new TCACT_ATTR();
                    num = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[num2].attrid);
                    if (num < 0)
                    {
                        break;
                    }
                    num = info.attr_list[num2].attr_index = class_CACT_TAB.get_cact_attrid_index(info.attr_list[num2].attrid);
                    if (num < 0)
                    {
                        break;
                    }
                    switch (info.attr_list[num2].attr_index)
                    {
                        case 0:
                            num = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[num2].objtype);
                            break;

                        case 1:
                            num = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[num2].objid);
                            break;

                        case 2:
                            num = HSMS.D_GetItem(ref smsg, 0x29, ref info.attr_list[num2].capacity, 1);
                            break;

                        case 3:
                            num = HSMS.D_GetItem(ref smsg, 0x29, ref info.attr_list[num2].car_access_status, 1);
                            break;

                        case 4:
                            num = HSMS.D_GetItem(ref smsg, 0x29, ref info.attr_list[num2].id_status, 1);
                            break;

                        case 5:
                            num = HSMS.D_GetITEM_L(ref smsg);
                            if (num <= 0)
                            {
                                break;
                            }
                            num = GetContentMap(ref smsg, ref info.attr_list[num2].content_map, num);
                            break;

                        case 6:
                            num = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[num2].location);
                            break;

                        case 7:
                            num = HSMS.D_GetITEM_L(ref smsg);
                            if (num <= 0)
                            {
                                break;
                            }
                            num = GetSlotMap(ref smsg, ref info.attr_list[num2].slot_map, num);
                            break;

                        case 8:
                            num = HSMS.D_GetItem(ref smsg, 0x29, ref info.attr_list[num2].map_status, 1);
                            break;

                        case 9:
                            num = HSMS.D_GetItem(ref smsg, 0x29, ref info.attr_list[num2].subst_count, 1);
                            break;

                        case 10:
                            num = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[num2].usage);
                            break;

                        default:
                            num = -1;
                            break;
                    }
                    if (num < 0)
                    {
                        break;
                    }
                    num2++;
                }
                break;
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int GetContentMap(ref DSHMSG smsg, ref TCACT_CONTENT info, int count)
        {
            int num = 0;
            if (info == null)
            {
                info = new TCACT_CONTENT();
            }
            info.count = count;
            info.lotid_list = new string[count];
            info.substid_list = new string[count];
            for (int i = 0; i < count; i++)
            {
                num = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetITEM_A(ref smsg, ref info.lotid_list[i]);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetITEM_A(ref smsg, ref info.substid_list[i]);
                if (num < 0)
                {
                    break;
                }
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int GetSlotMap(ref DSHMSG smsg, ref TCACT_SLOT_INFO info, int count)
        {
            int num = 0;
            if (info == null)
            {
                info = new TCACT_SLOT_INFO();
            }
            info.count = count;
            info.slot_list = new int[count];
            for (int i = 0; i < count; i++)
            {
                num = HSMS.D_GetItem(ref smsg, 0x29, ref info.slot_list[i], 1);
                if (num < 0)
                {
                    break;
                }
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int EncodeS3F18(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {
            int num;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x12, 0, BUFF_SIZE);
                num = HSMS.D_PutITEM_L(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutItem(ref smsg, 0x29, ref erinfo.caack, 1);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                if (num < 0)
                {
                    break;
                }
                for (int i = 0; i < erinfo.err_count; i++)
                {
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutItem(ref smsg, 0x29, ref erinfo.err_list[i].errcode, 1);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                    if (num < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int EncodeS3F17(ref DSHMSG smsg, TCACT_INFO info)
        {
            int num2;
            uint srcValue = HSMS_LIB.get_dataid(3);
            int formatId = HSMS_LIB.get_data_format(14);
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x11, 1, BUFF_SIZE);
            while (true)
            {
                num2 = HSMS.D_PutITEM_L(ref smsg, 5);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref srcValue, 1);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutITEM_A(ref smsg, info.action);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutITEM_A(ref smsg, info.carid);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutItem(ref smsg, formatId, ref info.port, 1);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutITEM_L(ref smsg, info.attr_count);
                if (num2 < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_count; i++)
                {
                    int attrIndex = -1;
                    if (info.attr_list[i] == null)
                    {
                        num2 = -1;
                        break;
                    }
                    num2 = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num2 < 0)
                    {
                        break;
                    }
                    attrIndex = class_CACT_TAB.get_cact_attrid_index(info.attr_list[i].attrid);
                    num2 = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].attrid);
                    if (num2 < 0)
                    {
                        break;
                    }
                    if (attrIndex < 0)
                    {
                        num2 = -1;
                        break;
                    }
                    num2 = -1;
                    switch (attrIndex)
                    {
                        case 0:
                            num2 = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objtype);
                            break;

                        case 1:
                            num2 = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objid);
                            break;

                        case 2:
                            num2 = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[i].capacity, 1);
                            break;

                        case 3:
                            num2 = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[i].car_access_status, 1);
                            break;

                        case 4:
                            num2 = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[i].id_status, 1);
                            break;

                        case 5:
                            num2 = DshPutContentMap(ref smsg, info, i);
                            break;

                        case 6:
                            num2 = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].location);
                            break;

                        case 7:
                            num2 = DshPutSlotMap(ref smsg, info, i);
                            break;

                        case 8:
                            num2 = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[i].map_status, 1);
                            break;

                        case 9:
                            num2 = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[i].subst_count, 1);
                            break;

                        case 10:
                            num2 = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].usage);
                            break;
                    }
                    if (num2 < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num2 < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int DshPutContentMap(ref DSHMSG smsg, TCACT_INFO info, int x)
        {
            int num = 0;
            while (true)
            {
                num = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].content_map.count);
                if (num < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_list[x].content_map.count; i++)
                {
                    num = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.lotid_list[i]);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.substid_list[i]);
                    if (num < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DshPutSlotMap(ref DSHMSG smsg, TCACT_INFO info, int x)
        {
            int num = 0;
            while (true)
            {
                num = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].slot_map.count);
                if (num < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_list[x].slot_map.count; i++)
                {
                    num = HSMS.D_PutItem(ref smsg, 0x29, ref info.attr_list[x].slot_map.slot_list[i], 1);
                    if (num < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeS3F18(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
        {
            erinfo.clear();
            int num;
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                num = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                int format = smsg.next;
                if (format != 8 && format != 0x29)
                {
                    num = -1;
                    break;
                }
                num = HSMS.D_GetItem(ref smsg, format, ref erinfo.caack, 1);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetITEM_L(ref smsg);
                if (num < 0)
                {
                    break;
                }
                erinfo.err_count = num;
                erinfo.err_list = new TERR_INFO[num];
                int index = 0;
                while (true)
                {
                    if (index >= erinfo.err_count)
                    {
                        break;
                    }
                    erinfo.err_list[index] = new TERR_INFO();
                    num = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_GetItem(ref smsg, 0x29, ref erinfo.err_list[index].errcode, 1);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[index].errtext);
                    if (num < 0)
                    {
                        break;
                    }
                    index++;
                }
                break;
            }
            if (num < 0)
            {
                erinfo.clear();
                return -1;
            }
            return 0;
        }
    }
}
