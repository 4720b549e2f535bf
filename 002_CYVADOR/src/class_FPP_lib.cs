/*
 * Converts TFPP_INFO records to and from HSMS message bodies and restores a backed-up record into
 * EngAPI.M_FPP. The body is a 4-item list: fppid, mdln and softrev as ASCII, then a list of 2-item
 * entries, each a ccode item followed by a list of parameter items. Decoding first records each
 * item's format from smsg.next. It then reads the item into one shared unmanaged buffer and
 * converts the bytes with class_data_lib.PtrToFormatData. class_DateTime is a plain field holder
 * that the codec does not use.
 */
using System;

namespace CYVADOR
{
    public class class_DateTime
    {
        public UInt16 Year;
        public UInt16 Month;
        public UInt16 DayOfWeek;
        public UInt16 Day;
        public UInt16 Hour;
        public UInt16 Minute;
        public UInt16 Second;
        public UInt16 Millsecond;
    }

    public class class_FPP_lib
    {
        /// <summary>
        /// Size of the scratch buffer for decoding, passed as the maximum size on every D_GetItem
        /// call.
        /// </summary>
        private static int BUFF_SIZE = 4096;

        public static int EncodeTFPP_INFO(ref DSHMSG smsg, TFPP_INFO info)
        {
            int ret = 0;

            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 4);
                if (ret < 0)
                    break;

                ret = HSMS.D_PutITEM_A(ref smsg, info.fppid);
                if (ret < 0)
                    break;

                ret = HSMS.D_PutITEM_A(ref smsg, info.mdln);
                if (ret < 0)
                    break;

                ret = HSMS.D_PutITEM_A(ref smsg, info.softrev);
                if (ret < 0)
                    break;

                // The return value of the list header call is stored in both ret and ccode_count,
                // and the loop below uses ccode_count as the number of entries.
                if ((ret = info.ccode_count = HSMS.D_PutITEM_L(ref smsg, info.ccode_count)) < 0)
                    break;

                if (ret > 0)
                {
                    for (int i = 0; i < info.ccode_count; i++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (ret < 0)
                            break;

                        // The ccode item always uses the format from HSMS_LIB.get_ccode_format(),
                        // while each parameter below carries its own format and size.
                        ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ccode_format(),
                            info.ccode_list[i].ccode, info.ccode_list[i].ccode_size);
                        if (ret <= 0)
                            break;

                        ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[i].para_count);
                        if (ret < 0)
                            break;

                        for (int j = 0; j < info.ccode_list[i].para_count; j++)
                        {
                            ret = HSMS.D_PutItem(ref smsg,
                                info.ccode_list[i].para_list[j].para_fmt,
                                info.ccode_list[i].para_list[j].para,
                                info.ccode_list[i].para_list[j].para_size);

                            if (ret < 0)
                                break;
                        }
                        if (ret < 0)
                            break;
                    }
                }
                break;
            }

            if (ret < 0)
            {
                // On failure the message itself is freed here, so a caller must neither use nor
                // free smsg after getting -1.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

        public static int DecodeTFPP_INFO(ref DSHMSG smsg, ref TFPP_INFO info)
        {
            int ret = 0;

            // One buffer serves every item read and is freed once after the loop, whether decoding
            // succeeded or not.
            IntPtr p_para = DSH_Malloc.AllocMem(BUFF_SIZE, 9214);

            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 4);
                if (ret < 0)
                    break;

                ret = HSMS.D_GetITEM_A(ref smsg, ref info.fppid);
                if (ret < 0)
                    break;

                ret = HSMS.D_GetITEM_A(ref smsg, ref info.mdln);
                if (ret < 0)
                    break;

                ret = HSMS.D_GetITEM_A(ref smsg, ref info.softrev);
                if (ret < 0)
                    break;

                if ((ret = info.ccode_count = HSMS.D_GetITEM_L(ref smsg)) < 0)
                    break;

                if (ret > 0)
                {
                    info.ccode_list = new TFPP_CCODE[info.ccode_count];
                    for (int i = 0; i < info.ccode_count; i++)
                    {
                        info.ccode_list[i] = new TFPP_CCODE();

                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (ret < 0)
                            break;


                        // The format is captured before the read so that PtrToFormatData converts
                        // the bytes with the right type.
                        info.ccode_list[i].ccode_fmt = smsg.next;


                        ret = HSMS.D_GetItem(ref smsg, smsg.next, p_para, BUFF_SIZE);
                        if (ret <= 0)
                            break;

                        // Because the buffer is reused for each read, its bytes are converted into
                        // ccode right away, using the size returned by the read.
                        info.ccode_list[i].ccode_size = ret;
                        info.ccode_list[i].ccode = class_data_lib.PtrToFormatData(p_para, info.ccode_list[i].ccode_fmt,
                            info.ccode_list[i].ccode_size, 5500);


                        ret = HSMS.D_GetITEM_L(ref smsg);
                        if (ret < 0)
                            break;

                        info.ccode_list[i].para_count = ret;
                        // An empty parameter list skips allocating para_list and moves on to the
                        // next ccode entry.
                        if (ret == 0)
                            continue;

                        info.ccode_list[i].para_list = new TFPP_PARA[ret];

                        for (int j = 0; j < info.ccode_list[i].para_count; j++)
                        {
                            info.ccode_list[i].para_list[j] = new TFPP_PARA();

                            info.ccode_list[i].para_list[j].para_fmt = smsg.next;

                            ret = HSMS.D_GetItem(ref smsg, smsg.next, p_para, BUFF_SIZE);
                            if (ret < 0)
                                break;

                            info.ccode_list[i].para_list[j].para_size = ret;
                            info.ccode_list[i].para_list[j].para = class_data_lib.PtrToFormatData(p_para, info.ccode_list[i].para_list[j].para_fmt,
                            info.ccode_list[i].para_list[j].para_size, 5501);
                        }
                        // A failed parameter read is carried out of the entry loop here; the outer
                        // break then ends decoding with ret negative.
                        if (ret < 0)
                            break;
                    }

                }
                break;
            }

            // The buffer is released before the result check, so both paths free it.
            DSH_Malloc.FreeMemory(p_para);

            if (ret < 0)
            {
                // A failure clears the partly decoded record before -1 is returned.
                info.clear();
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Clears any live record with the same fppid and then stores info through
        /// EngAPI.M_FPP.set; a negative result from set becomes -1.
        /// </summary>
        public static int restore_backup_data(TFPP_INFO info)
        {
            int ret = 0;

            TFPP_INFO dst_info = EngAPI.M_FPP.get_TFPP_INFO(info.fppid);

            if (dst_info != null)
            {
                dst_info.clear();
                ret = EngAPI.M_FPP.set(info.fppid, info);
            }
            else
            {
                ret = EngAPI.M_FPP.set(info.fppid, info);
            }

            if (ret < 0)
                return -1;

            return 0;
        }
    }
}
