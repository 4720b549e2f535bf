/*
 * Encodes and decodes S7F25, the request for a formatted process program by id, and S7F26, the
 * reply that carries that program. Before encoding, GetS7F26Size sizes the reply buffer from its
 * content. The reply body has the same nested shape as S7F23: id, model name and software
 * revision, then command codes, each with a list of parameters. DecodeS7F26 rebuilds that
 * structure, reading every item through one scratch buffer of BUFF_SIZE bytes and converting it
 * with class_data_lib.PtrToFormatData.
 */
using System;
using BelviRen;

namespace CYVADOR
{
    public class class_S7F25
    {
        /// <summary>
        /// The 256-byte buffer gives an 80-char PPID room to spare; S7F26 replies are sized from
        /// their content.
        /// </summary>
        const int BUFF_SIZE = 256; //PP_ID[80] 여유있게.
        public static int DecodeS7F25(ref DSHMSG smsg, ref string ppid)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            // A single ASCII item is the whole request body.
            ret = HSMS.D_GetITEM_A(ref smsg, ref ppid);
            if (ret < 0) return -1;

            return 0;

        }
        public static int EncodeS7F25(ref DSHMSG smsg, string ppid)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 25, 1, BUFF_SIZE);
            ret = HSMS.D_PutITEM_A(ref smsg, ppid);
            if (ret < 0) return -1;

            return 0;

        }
        public static int EncodeS7F26(ref DSHMSG smsg, TFPP_INFO info)
        {
            int ret = 0;
            // The buffer is sized from the content rather than a fixed constant, so GetS7F26Size
            // must stay in step with the items written below.
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 26, 0, GetS7F26Size(info));

            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 4);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.fppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.mdln);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.softrev);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_count);
                if (ret < 0)
                {
                    break;
                }
                // With ccode_count 0, ccode_list is never touched. This is what lets S7F25_Proc's
                // fallback send an info that has no list allocated.
                if (info.ccode_count > 0)
                {
                    int i = 0, j;
                    while (i < info.ccode_count)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (ret < 0)
                        {
                            break;
                        }
                        // Unlike EncodeS7F23, the code is written in its stored ccode_fmt, the
                        // format it was decoded with.
                        ret = HSMS.D_PutItem(ref smsg, info.ccode_list[i].ccode_fmt, info.ccode_list[i].ccode, info.ccode_list[i].ccode_size);
                        if (ret <= 0)
                        {
                            break;
                        }

                        ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[i].para_count);
                        if (ret < 0)
                        {
                            break;
                        }
                        if (info.ccode_list[i].para_count == 0)
                        { }
                        else
                        {
                            for (j = 0; j < info.ccode_list[i].para_count; j++)
                            {
                                ret = HSMS.D_PutItem(ref smsg, info.ccode_list[i].para_list[j].para_fmt, info.ccode_list[i].para_list[j].para, info.ccode_list[i].para_list[j].para_size);
                                if (ret < 0)
                                {
                                    break;
                                }
                            }
                            if (ret < 0)
                            {
                                break;
                            }
                        }
                        i++;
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
        // Upper bound of the S7F26 body: 4 header bytes per item, 8 bytes per data element.
        private static int GetS7F26Size(TFPP_INFO info)
        {
            // The size starts at BUFF_SIZE plus 20 bytes of list headers. Example: fppid "AB",
            // empty model and revision, and one code of size 1 with two parameters of size 1. That
            // gives 256 + 20 + 2 = 278; the code adds 12 + 8 to reach 298, and each parameter adds
            // 4 + 8, for 322 in total.
            int size = BUFF_SIZE + 4 * 5;
            // Null strings count as zero bytes, so an info with unset strings still gets a size.
            size += System.Text.Encoding.UTF8.GetByteCount(info.fppid ?? "");
            size += System.Text.Encoding.UTF8.GetByteCount(info.mdln ?? "");
            size += System.Text.Encoding.UTF8.GetByteCount(info.softrev ?? "");
            // The loops go by ccode_count and para_count, so whenever a count is above 0 its list
            // must hold at least that many entries.
            for (int i = 0; i < info.ccode_count; i++)
            {
                size += 4 * 3 + info.ccode_list[i].ccode_size * 8;
                for (int j = 0; j < info.ccode_list[i].para_count; j++)
                {
                    size += 4 + info.ccode_list[i].para_list[j].para_size * 8;
                }
            }
            return size;
        }
        public static int DecodeS7F26(ref DSHMSG smsg, ref TFPP_INFO info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret, i, j, item_len;
            // The scratch buffer comes from PRILAVEL_Malloc and is released through the same
            // allocator after the loop, on every path.
            IntPtr temp_ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9220);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 4);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.fppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.mdln);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.softrev);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                info.ccode_count = ret;

                if (info.ccode_count > 0)
                {
                    info.ccode_list = new TFPP_CCODE[info.ccode_count];

                    i = 0;
                    while (i < info.ccode_count)
                    {
                        info.ccode_list[i] = new TFPP_CCODE();
                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (ret < 0)
                        {
                            break;
                        }
                        int buff_format;
                        int buff_size;
                        // The format comes from smsg.next before the read, so each item is stored
                        // in its own format. item_len, buff_format and buff_size only copy the
                        // same values.
                        info.ccode_list[i].ccode_fmt = item_len = smsg.next;
                        buff_format = item_len;

                        // Unlike DecodeS7F23, a code item of zero length is accepted here; only a
                        // negative read fails.
                        ret = HSMS.D_GetItem(ref smsg, buff_format, temp_ptr, BUFF_SIZE);
                        if (ret < 0) break;

                        info.ccode_list[i].ccode_size = item_len = ret;
                        buff_size = item_len;

                        info.ccode_list[i].ccode = class_data_lib.PtrToFormatData(temp_ptr, buff_format, buff_size, 5552);

                        ret = HSMS.D_GetITEM_L(ref smsg);
                        if (ret < 0)
                        {
                            break;
                        }
                        info.ccode_list[i].para_count = item_len = ret;
                        int para_count = item_len;

                        if (ret == 0)
                        { }
                        else
                        {
                            info.ccode_list[i].para_list = new TFPP_PARA[para_count];
                            for (j = 0; j < para_count; j++)
                            {
                                info.ccode_list[i].para_list[j] = new TFPP_PARA();

                                info.ccode_list[i].para_list[j].para_fmt = item_len = smsg.next;
                                buff_format = item_len;

                                ret = HSMS.D_GetItem(ref smsg, buff_format, temp_ptr, BUFF_SIZE);
                                if (ret < 0) break;

                                info.ccode_list[i].para_list[j].para_size = item_len = ret;
                                buff_size = item_len;

                                info.ccode_list[i].para_list[j].para = class_data_lib.PtrToFormatData(temp_ptr, buff_format, buff_size, 5553);
                            }
                            if (ret < 0)
                            {
                                break;
                            }
                        }
                        i++;
                    }
                }
                break;
            }
            PRILAVEL_Malloc.FreeMemory(temp_ptr);
            // On any failure info is cleared, so the caller gets -1 and no partial program.
            if (ret < 0)
            {
                info.clear();
                return -1;
            }

            return 0;
        }

    }
}
