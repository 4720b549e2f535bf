/*
 * Builds and parses S2F13 requests and S2F14 replies. DecodeS2F13 reads the requested ids, and
 * EncodeS2F14 answers with values from EngAPI.M_EC, turning an empty request into all known ids.
 * EncodeS2F13 builds the request from an id list. DecodeS2F14 parses the reply into a
 * TV_VALUE_LIST and descends into nested lists through decode_v_list_data. On failure the encoders
 * free the message and the decoders clear the list, and both then return -1.
 */
namespace CYVADOR
{
    public class class_S2F13
    {
        /// <summary>
        /// Buffer size given to setup_DSHMSG for each message built here.
        /// </summary>
        static int BUFF_SIZE = 8192;
        /// <summary>
        /// Capacity of the id array used to expand an empty request; get_id_list receives it as the
        /// limit.
        /// </summary>
        static int ID_LIST_SIZE = 2048;

        /// <summary>
        /// Process Decode S2F13 DSHMEG
        /// </summary>
        /// <param name="smsg"> [i] DSHMSG </param>
        /// <param name="sv_list"> [o] TVID_LIST </param>
        /// <returns> 0 is normal end. -1 is error. </returns>
        public static int DecodeS2F13(ref DSHMSG smsg, ref TVID_LIST sv_list)
        {
            // An empty list asks for every EC: count 0 lets EncodeS2F14 take the EC ids (the SVID
            // decoder would fill in every SV id).
            HSMS.D_InitItemGet(ref smsg);
            if (HSMS.D_GetITEM_L(ref smsg) == 0) { sv_list.count = 0; return 0; }
            return class_V_LIB.Deocde_SVID_LIST(ref smsg, ref sv_list);
        }


        /// <summary>
        /// Process Make S2F14  DSHMEG
        /// </summary>
        /// <param name="smsg"> [o] DSHMSG </param>
        /// <param name="list"> [i] list (SVID) to add </param>
        /// <returns> 0 is normal end. -1 is error. </returns>
        public static int EncodeS2F14(ref DSHMSG smsg, TVID_LIST list)
        {
            // A count of 0 is replaced by every id M_EC returns, up to 2048.
            if (list.count == 0)
            {
                list.id_list = new uint[ID_LIST_SIZE];
                list.count = EngAPI.M_EC.get_id_list(list.id_list, ID_LIST_SIZE);
            }

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 14, 0, BUFF_SIZE);

            int ret = 0, i = 0;
            TV_INFO v;
            uint svid;
            // The loop body runs once and ends with break, so the inner breaks can leave early on
            // an error.
            while (ret == 0)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (ret < 0) break;

                for (i = 0; i < list.count; i++)
                {
                    svid = list.id_list[i];
                    // One unknown id fails the whole reply; e.g. for ids [1, 999], if 999 is
                    // unknown the message is freed and -1 is returned.
                    v = EngAPI.M_EC.get_TV_INFO(svid);
                    if (v == null)
                    {
                        ret = -1;
                        break;
                    }

                    // The value is encoded from the id; the TV_INFO lookup above only checks that
                    // the id exists.
                    ret = class_V_LIB.encode_var(ref smsg, svid);
                    if (ret < 0) break;
                }
                break;
            }
            // The message is freed on failure, so the caller never gets a partial S2F14.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Process Make S2F13 DSHMEG from host
        /// </summary>
        /// <param name="smsg"> [o] DSHMSG </param>
        /// <param name="list"> [i] list (SVID) to add </param>
        /// <returns></returns>
        public static int EncodeS2F13(ref DSHMSG smsg, TVID_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 13, 1, BUFF_SIZE);

            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (ret < 0) break;
    
                for (int i = 0; i < list.count; i++)
                {
                    // Each id is written as one element in the format that get_VID_format returns.
                    ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.id_list[i], 1);
                    if (ret < 0) break;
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
        /// Process Decode S2F14 DSHMEG from equipment
        /// </summary>
        /// <param name="smsg"> [i] DSHMSG </param>
        /// <param name="list"> [o] TV_VALUE_LIST </param>
        /// <returns></returns>
        public static int DecodeS2F14(ref DSHMSG smsg, ref TV_VALUE_LIST list)
        {
            int ret = 0, size = 0, asize = 0, format = 0;

            HSMS.D_InitItemGet(ref smsg);
            list.clear();

            while (true)
            {
                ret = 0;
                // When the next item code is 61, nothing is read and ret stays 0, so decoding
                // succeeds with the list left empty.
                if (smsg.next == 61)
                {
                    break;
                }

                ret = HSMS.D_GetITEM_L(ref smsg);  //LIST
                if (ret < 0) break;
                // The count is set before the elements are decoded, and clear() resets it if
                // anything later fails.
                list.count = ret;

                if (ret > 0)
                {
                    list.list = new TV_VALUE[ret];
                    for (int i = 0; i < list.count; i++)
                    {
                        list.list[i] = new TV_VALUE();
                        // The format comes from the next item code before that item is consumed,
                        // and it decides between the list and scalar branches.
                        format = list.list[i].format = smsg.next;
                        if (format == HSMS.LdataFormatCode.LIST)
                        {
                            ret = HSMS.D_GetITEM_L(ref smsg);  //LIST
                            // This break leaves only the for loop; the outer break that follows
                            // reaches the ret < 0 cleanup.
                            if (ret < 0) break;
                            list.list[i].size = ret;
                            if (ret > 0)
                            {
                                list.list[i].V_L_list = new TV_VALUE_LIST();
                                list.list[i].V_L_list.list = new TV_VALUE[ret];
                                ret = decode_v_list_data(ref smsg, ref list.list[i].V_L_list, ret);
                                if (ret < 0) break;
                            }
                        }
                        else
                        {
                            // A size of 0 leaves value unallocated, and D_GetItem is still called
                            // with size 0.
                            size = HSMS.get_fmt_data_size(ref smsg, ref format, ref size);
                            if (size > 0)
                            {
                                asize = size;
                                // ASCII values get one extra byte, zeroed, that ends the text
                                // (the display reads it up to its terminator); e.g. a size of 5 allocates 6 bytes.
                                if (format == HSMS.LdataFormatCode.ASCII) asize++;
                                list.list[i].value = DSH_Malloc.CAllocMem(asize, 2212);
                            }
                            ret = HSMS.D_GetItem(ref smsg, format, list.list[i].value, size);
                            if (ret < 0) break;
                            list.list[i].size = ret;
                        }
                    }
                }
                else
                {
                    // An empty top-level list is treated as an error, whereas nested empty lists
                    // are accepted with size 0.
                    ret = -1;
                    break;
                }
                break;
            }
            if (ret < 0)
            {
                list.clear();
                return -1;
            }
            else
                return 0;
        }
        /// <summary>
        /// Fills the first count slots of list.list, which the caller must already have allocated,
        /// and recurses for each nested list. The 61 marker appearing before count items returns -1
        /// without clearing. A failed read clears the list and returns -1.
        /// </summary>
        public static int decode_v_list_data(ref DSHMSG smsg, ref TV_VALUE_LIST list, int count)
        {
            int ret = 0, size = 0, asize = 0, format = 0;
            TV_VALUE tv = new TV_VALUE();

            for (int i = 0; i < count; i++)
            {
                list.list[i] = new TV_VALUE();
                if (smsg.next == 61) return -1;
                ret = format = list.list[i].format = smsg.next;
                if (format == HSMS.LdataFormatCode.LIST)
                {
                    size = HSMS.D_GetITEM_L(ref smsg);  //LIST
                    if (size < 0) break;
                    list.list[i].size = size;
                    if (list.list[i].size > 0)
                    {
                        list.list[i].V_L_list = new TV_VALUE_LIST();
                        list.list[i].V_L_list.list = new TV_VALUE[size];
                        size = decode_v_list_data(ref smsg, ref list.list[i].V_L_list, size);
                        // Clears the nested list, and because size is negative, the check below
                        // clears this level as well.
                        if (size < 0)
                        {
                            list.list[i].V_L_list.clear();
                            break;
                        }
                    }
                }
                else
                {
                    size = HSMS.get_fmt_data_size(ref smsg, ref format, ref size);
                    if (size > 0)
                    {
                        asize = size;
                        if (format == HSMS.LdataFormatCode.ASCII) asize++;
                        list.list[i].value = DSH_Malloc.CAllocMem(asize, 2213);
                    }
                    size = HSMS.D_GetItem(ref smsg, format, list.list[i].value, size);
                    if (size < 0) break;
                    list.list[i].size = size;

                }
            }
            if (size < 0)
            {
                list.clear();
                return -1;
            }
            else
                return 0;

        }
    }
}
