/*
 * Converts S3F27 messages and their S3F28 replies between the item stream and TACCESS_INFO /
 * TACCESS_ERR_INFO. An S3F27 is an access mode plus a list of port numbers. The S3F28 reply is a
 * binary caack plus a list of per-port errors, each a port, an error code and a text. Every method
 * walks its items in message order inside a single-pass loop and turns a negative library result
 * into -1. The encoders release the message with free_DSHMSG when building fails.
 */
namespace CYVADOR
{
    public class class_S3F27
    {
        /// <summary>
        /// Buffer size passed to setup_DSHMSG for both kinds of message built here.
        /// </summary>
        private static int BUFF_SIZE = 0x400;

        /// <summary>
        /// Fills info from an S3F27, creating it if null and clearing it otherwise. Each port is
        /// read in whatever format smsg.next reports, so ports sent in different integer formats
        /// all land in the int list. An empty port list succeeds with count 0 and no list array.
        /// </summary>
        public static int DecodeS3F27(ref DSHMSG smsg, ref TACCESS_INFO info)
        {
            int ret = 0;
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
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.mode, 1);
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                info.count = ret;
                if (ret > 0)
                {
                    info.list = new int[ret];
                    // For example, a list header of 2 gives list = new int[2], and two D_GetItem
                    // calls fill list[0] and list[1].
                    for (int index = 0; index < info.count; index++)
                    {
                        int format = smsg.next;
                        ret = HSMS.D_GetItem(ref smsg, format, ref info.list[index], 1);
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                }
                break;
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes caack as binary, then err_count three-item entries. err_list must hold err_count
        /// non-null entries. The port uses the configured X_FMT_PTN format, while the error code is
        /// always U1.
        /// </summary>
        public static int EncodeS3F28(ref DSHMSG smsg, TACCESS_ERR_INFO rsp_info)
        {
            int ret;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x1c, 0, BUFF_SIZE);
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.caack, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN), ref rsp_info.err_list[i].port, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list[i].errcode, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                // free_DSHMSG releases the partly built message, so smsg must not then be sent.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Builds an S3F27 with a U1 mode and a list of info.count ports, each written as U1; list
        /// must hold at least count entries. For example, mode 1 with ports {1,2} becomes a
        /// two-item list of U1 1 followed by a list of U1 items 1 and 2.
        /// </summary>
        public static int EncodeS3F27(ref DSHMSG smsg, TACCESS_INFO info)
        {
            int ret;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x1b, 1, BUFF_SIZE);
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.mode, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < info.count; i++)
                {
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.list[i], 1);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Parses an S3F28 into an existing erinfo. It is cleared first and again on failure, so a
        /// partial reply is never left behind. Each entry is a three-item list of port, error code
        /// and text, with the numbers read as U1. err_list is created only for a positive count.
        /// </summary>
        public static int DecodeS3F28(ref DSHMSG smsg, ref TACCESS_ERR_INFO erinfo)
        {
            erinfo.clear();
            HSMS.D_InitItemGet(ref smsg);
            int ret;
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref erinfo.caack, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                erinfo.err_count = ret;
                if (ret > 0)
                {
                    erinfo.err_list = new TACCESS_ERR_PORT[ret];
                }
                int index = 0;
                while (true)
                {
                    if (index >= erinfo.err_count)
                    {
                        break;
                    }
                    erinfo.err_list[index] = new TACCESS_ERR_PORT();
                    ret = HSMS.D_GetITEM_LX(ref smsg, 3);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[index].port, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[index].errcode, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[index].errtext);
                    if (ret < 0)
                    {
                        break;
                    }
                    index++;
                }
                break;
            }
            if (ret < 0)
            {
                erinfo.clear();
                return -1;
            }
            return 0;
        }
    }
}
