/*
 * Encodes and decodes the S5F5 alarm list request and its S5F6 reply with the HSMS item calls. An
 * S5F6 body is a list of three-item lists: alarm code as one byte, alarm id in the configured ALID
 * format, and alarm text. The encoders build it with D_PutITEM_L and D_PutItem, and the decoders
 * read it back in the same order after D_InitItemGet. An empty ALID item in S5F5 means every
 * alarm, which DecodeS5F5 turns into the full id list from M_AL.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    
    public class class_S5F5
    {
        /// <summary>
        /// Returns 0 in every case; if the ALID item can't be read, info keeps what the caller
        /// passed in.
        /// </summary>
        public static int DecodeS5F5(ref DSHMSG smsg, ref TAL_S5F5_INFO info)
        {
            int[] ids4 = new int[MAX_COUNT];
            short[] ids2 = new short[MAX_COUNT];
            var ret = 0;
            var count = 0;
            // Scratch buffer of MAX_COUNT 4-byte slots, 16000 bytes, large enough for the longest
            // array D_GetItem is allowed to write; freed after the loop.
            var mp = DSH_Malloc.AllocMem(MAX_COUNT * 4, 9452);
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                var item_format = HSMS_LIB.get_ALID_format();
                // D_GetItem returns the number of ids read into mp, at most MAX_COUNT, or a
                // negative value on error.
                ret = HSMS.D_GetItem(ref smsg, item_format, mp, MAX_COUNT);
                if (ret < 0)
                {
                    break;
                }
                else
                {
                    // A zero-length item asks for every alarm, so the full id list from M_AL is
                    // used instead; e.g. 12 alarms defined gives count 12.
                    if (ret == 0)
                    {
                        int tmp = EngAPI.M_AL.id_count;
                        count = tmp;
                        ret = tmp;
                        info.count = tmp;
                        info.alid_list = new uint[count];
                        EngAPI.M_AL.get_id_list(info.alid_list, count);
                    }
                    else
                    {
                        info.count = count = ret;
                        info.alid_list = new uint[count];
                        // U2 ids are copied as 16-bit values and any other format as 32-bit
                        // values, then each is cast to uint.
                        if (item_format == HSMS.ICODE_U2)
                        {
                            Marshal.Copy(mp, ids2, 0, count);
                            for (int i = 0; i < count; i++)
                            {
                                info.alid_list[i] = (uint)ids2[i];
                            }
                        }
                        else
                        {
                            Marshal.Copy(mp, ids4, 0, count);
                            for (int i = 0; i < count; i++)
                            {
                                info.alid_list[i] = (uint)ids4[i];
                            }
                        }
                    }
                    break;
                }
            }
            DSH_Malloc.FreeMemory(mp);
            return 0;
        }

        /// <summary>
        /// Largest number of ids DecodeS5F5 reads from one message.
        /// </summary>
        private static int MAX_COUNT = 4000;

        /// <summary>
        /// Always returns 0. If a list header or alarm text can't be written, the body is rewritten
        /// as an empty list so the reply stays well formed; e.g. a failure at the second of three
        /// alarms gives an S5F6 holding L,0.
        /// </summary>
        public static int EncodeS5F6(ref DSHMSG smsg, TAL_S5F6_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 6, 0, class_S5F5.BUFF_SIZE);
            while (true)
            {
                // The outer list length is written first; an empty list ends the body there.
                HSMS.D_PutITEM_L(ref smsg, list.count);
                if (list.count == 0)
                {
                    break;
                }
                else
                {
                    for (int i = 0; i < list.count; i++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 3);
                        if (ret < 0)
                        {
                            break;
                        }
                        HSMS.D_PutItem(ref smsg, HSMS_LIB.FMT_1B, ref list.list[i].alcd, 1);
                        HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ALID_format(), ref list.list[i].alid, 1);
                        String new_altx = class_AL.normalize_altx(list.list[i].altx);
                        ret = HSMS.D_PutITEM_A(ref smsg, new_altx);
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                    break;
                }
            }
            if (ret < 0)
            {
                HSMS.D_InitItemPut(ref smsg);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }
            return 0;
        }

        /// <summary>
        /// Builds an S5F5 request with the reply bit set, holding the ids as one ALID array item; an
        /// empty info gives a zero-length item (every alarm).
        /// </summary>
        public static int EncodeS5F5(ref DSHMSG smsg, TAL_S5F5_INFO info)
        {
            int ret = 0;
            int alid_format = HSMS_LIB.get_ALID_format();
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 5, 1, class_S5F5.BUFF_SIZE);
            while (true)
            {
                if (info.count == 0)
                {
                    ret = HSMS.D_PutItem(ref smsg, alid_format, IntPtr.Zero, 0);
                }
                else
                {
                    ret = HSMS.D_PutItem(ref smsg, alid_format, ref info.alid_list[0], info.count);
                }
                break;
            }
            if (ret < 0)
            {
                // On failure the message buffer is freed and -1 returned, so the caller must not
                // send smsg.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Reads an S5F6 into list and returns -1 at the first item that can't be read, with
        /// list.count already set to the outer length and only earlier entries filled.
        /// </summary>
        public static int DecodeS5F6(ref DSHMSG smsg, ref TAL_S5F6_LIST list)
        {
            int ret = 0;
            var alid_format = HSMS_LIB.get_ALID_format();
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                list.count = ret;
                list.list = new TAL_S5F6_INFO[ret];
                for (int i = 0; i < list.count; i++)
                {
                    list.list[i] = new TAL_S5F6_INFO();
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.FMT_1B, ref list.list[i].alcd, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, alid_format, ref list.list[i].alid, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref list.list[i].altx);
                    if (ret < 0)
                    {
                        break;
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
        /// Buffer size passed to setup_DSHMSG for the S5F5 and S5F6 messages built here.
        /// </summary>
        private static int BUFF_SIZE = 8192;
    }
}
