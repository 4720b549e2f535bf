/*
 * Converts S3F25 messages and their S3F26 replies between the item stream and TPORT_INFO /
 * TCACT_ERR_INFO. An S3F25 carries an action, a U1 port and a list of name/value parameters whose
 * values may be in any item format. The decoder records each value's format and size so the
 * encoder can write it back the same way. Decoders reset the read cursor and stop at the first
 * negative item result, while encoders start a new message with setup_DSHMSG.
 */
namespace CYVADOR
{
    using System;

    public class class_S3F25
    {
        /// <summary>
        /// Used both as the buffer size for built messages and as the size of the scratch buffer
        /// that each parameter value is read into.
        /// </summary>
        private static int BUFF_SIZE = 0x400;

        /// <summary>
        /// A null info is created and an existing one is cleared. A BUFF_SIZE scratch buffer from
        /// DSH_Malloc receives each raw parameter value, and PtrToFormatData turns it into a
        /// managed value. Every break leads to the same FreeMemory call, so the buffer is released
        /// on each exit path.
        /// </summary>
        public static int DecodeS3F25(ref DSHMSG smsg, ref TPORT_INFO info)
        {
            if (info == null)
            {
                info = new TPORT_INFO();
            }
            else
            {
                info.clear();
            }
            IntPtr ptr = DSH_Malloc.AllocMem(BUFF_SIZE, 9210);
            HSMS.D_InitItemGet(ref smsg);
            int ret;
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.action);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.port, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                info.count = ret;
                // An empty parameter list ends decoding successfully with count 0, and no list
                // array is created.
                if (ret <= 0)
                {
                    break;
                }
                info.list = new TPORT_PARA[ret];
                int index = 0;
                while (true)
                {
                    if (index >= info.count)
                    {
                        break;
                    }
                    info.list[index] = new TPORT_PARA();
                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.list[index].name);
                    if (ret < 0)
                    {
                        break;
                    }
                    // The value's format is taken from smsg.next before reading, so any format is
                    // accepted and kept for re-encoding.
                    info.list[index].format = smsg.next;
                    // Reads at most BUFF_SIZE into the scratch buffer. The non-negative result is
                    // stored as size and passed on to PtrToFormatData.
                    ret = HSMS.D_GetItem(ref smsg, smsg.next, ptr, BUFF_SIZE);
                    if (ret < 0)
                    {
                        break;
                    }
                    info.list[index].size = ret;
                    // A zero-length value leaves value unset, so only the format and a size of 0
                    // are recorded.
                    if (ret > 0)
                    {
                        info.list[index].value = class_data_lib.PtrToFormatData(ptr, info.list[index].format, ret, 5549);
                    }
                    index++;
                }
                break;
            }
            DSH_Malloc.FreeMemory(ptr);
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Builds the reply: a two-item list with caack as binary, then an error list of code/text
        /// pairs. err_list must hold err_count entries. A failed put only ends the loop early; this
        /// method returns 0 in every case.
        /// </summary>
        public static int EncodeS3F26(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x1a, 0, BUFF_SIZE);
                int ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref erinfo.caack, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < erinfo.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            return 0;
        }

        /// <summary>
        /// Builds an S3F25 from info in the layout DecodeS3F25 reads. Each parameter value is
        /// written with the format and size stored when it was decoded. A failing list or text put
        /// frees the buffer and returns -1.
        /// </summary>
        public static int EncodeS3F25(ref DSHMSG smsg, TPORT_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x19, 1, BUFF_SIZE);
            int ret;
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 3);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.action);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.port, 1);
                ret = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (ret < 0)
                {
                    break;
                }
                // With count 0 only the empty list header is written. This matches a decoded info
                // that has no list array.
                if (info.count > 0)
                {
                    int index = 0;
                    while (true)
                    {
                        if (index >= info.count)
                        {
                            break;
                        }
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = HSMS.D_PutITEM_A(ref smsg, info.list[index].name);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = HSMS.D_PutItem(ref smsg, info.list[index].format, info.list[index].value, info.list[index].size);
                        if (ret < 0)
                        {
                            break;
                        }
                        index++;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Parses an S3F26 reply into an existing erinfo, reading caack as binary. err_list is
        /// allocated only for a positive count, and the loop reads nothing when the count is zero.
        /// On failure erinfo keeps whatever was read before the error.
        /// </summary>
        public static int DecodeS3F26(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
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
                    erinfo.err_list = new TERR_INFO[ret];
                }
                int index = 0;
                while (true)
                {
                    if (index >= erinfo.err_count)
                    {
                        break;
                    }
                    erinfo.err_list[index] = new TERR_INFO();
                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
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
                return -1;
            }
            return 0;
        }
    }
}
