namespace CYVADOR
{
    public class class_S3F27
    {
        private static int BUFF_SIZE = 0x400;

        public static int DecodeS3F27(ref DSHMSG smsg, ref TACCESS_INFO info)
        {
            int num = 0;
            if (info == null)
            {
                info = new TACCESS_INFO();
            }
            else
            {
                info.clear();
            }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                num = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetItem(ref smsg, 0x29, ref info.mode, 1);
                num = HSMS.D_GetITEM_L(ref smsg);
                if (num < 0)
                {
                    break;
                }
                info.count = num;
                if (num > 0)
                {
                    info.list = new int[num];
                    for (int index = 0; index < info.count; index++)
                    {
                        int format = smsg.next;
                        num = HSMS.D_GetItem(ref smsg, format, ref info.list[index], 1);
                        if (num < 0)
                        {
                            break;
                        }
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

        public static int EncodeS3F28(ref DSHMSG smsg, TACCESS_ERR_INFO rsp_info)
        {
            int num2;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x1c, 0, BUFF_SIZE);
                num2 = HSMS.D_PutITEM_L(ref smsg, 2);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutItem(ref smsg, 8, ref rsp_info.caack, 1);
                if (num2 < 0)
                {
                    break;
                }
                num2 = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                if (num2 < 0)
                {
                    break;
                }
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    num2 = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (num2 < 0)
                    {
                        break;
                    }
                    num2 = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(14), ref rsp_info.err_list[i].port, 1);
                    if (num2 < 0)
                    {
                        break;
                    }
                    num2 = HSMS.D_PutItem(ref smsg, 0x29, ref rsp_info.err_list[i].errcode, 1);
                    if (num2 < 0)
                    {
                        break;
                    }
                    num2 = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);
                    if (num2 < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num2 < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int EncodeS3F27(ref DSHMSG smsg, TACCESS_INFO info)
        {
            int num;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x1b, 1, BUFF_SIZE);
                num = HSMS.D_PutITEM_L(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutItem(ref smsg, 0x29, ref info.mode, 1);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (num < 0)
                {
                    break;
                }
                for (int i = 0; i < info.count; i++)
                {
                    num = HSMS.D_PutItem(ref smsg, 0x29, ref info.list[i], 1);
                    if (num < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (num < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int DecodeS3F28(ref DSHMSG smsg, ref TACCESS_ERR_INFO erinfo)
        {
            erinfo.clear();
            HSMS.D_InitItemGet(ref smsg);
            int num;
            while (true)
            {
                num = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (num < 0)
                {
                    break;
                }
                num = HSMS.D_GetItem(ref smsg, 8, ref erinfo.caack, 1);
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
                if (num > 0)
                {
                    erinfo.err_list = new TACCESS_ERR_PORT[num];
                }
                int index = 0;
                while (true)
                {
                    if (index >= erinfo.err_count)
                    {
                        break;
                    }
                    erinfo.err_list[index] = new TACCESS_ERR_PORT();
                    num = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (num < 0)
                    {
                        break;
                    }
                    num = HSMS.D_GetItem(ref smsg, 0x29, ref erinfo.err_list[index].port, 1);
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
