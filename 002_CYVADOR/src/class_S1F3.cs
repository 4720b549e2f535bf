/*
 * Handles stream 1 functions 3 and 4, where F3 lists status variable ids and F4 returns their
 * current values in the same order. Encoding each value is left to class_V_LIB.encode_var.
 * Decoding builds a tree of TV_VALUE entries: a list item holds a nested TV_VALUE_LIST filled by
 * the recursive decode_v_list_data. A scalar item owns native memory from DSH_Malloc.CAllocMem. An
 * empty request is answered with every id known to EngAPI.M_SV, up to 2048.
 */
namespace CYVADOR
{
    public class class_S1F3
    {
        static int BUFF_SIZE = 1024 * 8;
        static int ID_LIST_SIZE = 2048;
        /// <summary>
        /// FMT_L is compared with smsg.next to recognise a list item. A smsg.next equal to
        /// FMT_L_END_ONLY is where decoding stops.
        /// </summary>
        const int FMT_L = 0;
        const int FMT_L_END_ONLY = 61;
        public static int DecodeS1F3(ref DSHMSG smsg , ref TVID_LIST sv_list)
        {
            int ret = 0;
            ret = class_V_LIB.Deocde_SVID_LIST(ref smsg, ref sv_list);
            return ret;
        }

        /// <summary>
        /// Writes L[n] with one encode_var item per id. When count is 0, the list is first refilled
        /// with every known id.
        /// </summary>
        public static int EncodeS1F4(ref DSHMSG smsg , TVID_LIST list)
        {
            if (list.count == 0)
            {
                list.id_list = new uint[ID_LIST_SIZE];
                list.count = EngAPI.M_SV.get_id_list(list.id_list, ID_LIST_SIZE);
            }

            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 4, 0, BUFF_SIZE);
            int rc = 0;
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (rc < 0) break;
                for (int loop = 0; loop < list.count; loop++)
                {                   
                    uint ctl_id = list.id_list[loop];
                    TV_INFO tv = EngAPI.M_SV.get_TV_INFO(ctl_id);
                    // Each id is looked up before encoding, so an unknown id fails the whole reply
                    // instead of writing a partial item.
                    if (tv == null)
                    {
                        rc = -1;
                        break;
                    }
                    rc = class_V_LIB.encode_var(ref smsg, ctl_id);
                    if (rc < 0) break;
                } // for
                break;
            } // while

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// A null list returns -1 before any buffer is set up, so that path has nothing to free.
        /// </summary>
        public static int EncodeS1F3(ref DSHMSG smsg , TVID_LIST list)
        {
            if (list == null) return -1;

            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 3, 1, BUFF_SIZE);

            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (rc < 0) break;
                for (int loop = 0; loop < list.count; loop++)
                {
                    rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.id_list[loop], 1);
                    if (rc < 0) break;
                }
                break;
            } // while

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// The list is cleared and then filled. The while loop is left only when smsg.next reaches
        /// FMT_L_END_ONLY, which leaves rc at 0, or on a failure. Each pass reads a top-level list
        /// and overwrites count and list with it.
        /// </summary>
        public static int DecodeS1F4(ref DSHMSG smsg , ref TV_VALUE_LIST list)
        {
            int rc = 0;
            int size = 0;
            int format = 0;
            HSMS.D_InitItemGet(ref smsg);
            list.clear();
            
            while (true)
            {
                rc = 0;
                if (smsg.next == FMT_L_END_ONLY) break;          
                rc = HSMS.D_GetITEM_L(ref smsg);
               if (rc < 0) break;
                list.count = rc; 
                if (rc > 0)
                {
                    list.list = new TV_VALUE[rc];
                    for (int loop = 0; loop < list.count; loop++)
                    {
                        list.list[loop] = new TV_VALUE();
                        // The format is recorded from smsg.next before the item is consumed, and
                        // it decides whether to recurse or to read a scalar.
                        format = list.list[loop].format = smsg.next;
                        if (format == FMT_L)
                        {
                            rc = HSMS.D_GetITEM_L(ref smsg);
                            if (rc < 0) break;
                            list.list[loop].size = rc;
                            if (rc > 0)
                            {
                                list.list[loop].V_L_list = new TV_VALUE_LIST();
                                list.list[loop].V_L_list.list = new TV_VALUE[rc];
                                list.list[loop].V_L_list.count = rc;
                                rc = decode_v_list_data(ref smsg, ref list.list[loop].V_L_list, rc);
                                if (rc < 0) break;
                            }
                        }
                        else
                        {
                            // get_fmt_data_size reports the data size of the next item and may
                            // update format through its ref argument.
                            size = HSMS.get_fmt_data_size(ref smsg, ref format, ref size);
                            if (size > 0)
                            {
                                int alloc_size = size;
                                // ASCII data gets one byte more than its size, so the text buffer
                                // always has room past the last character.
                                if (format == HSMS.ICODE_A) alloc_size++; // just plus one 

                                list.list[loop].value = DSH_Malloc.CAllocMem(alloc_size, 1791);
                            }

                            // When size is 0, no memory is allocated and D_GetItem is given a size
                            // of 0.
                            rc = HSMS.D_GetItem(ref smsg, format, list.list[loop].value, size);
                            if (rc < 0) break;
                            list.list[loop].size = rc;
                        }
                    } // for
                    if (rc < 0) break;
                }
                else
                {
                    // An empty top-level list is treated as a failure, and the list is cleared
                    // below.
                    rc = -1;
                    break;
                }
            } // while     
      
            if (rc < 0)
            {
                list.clear();
                return -1;
            }
            else
            {
                return 0;
            }
        }
        /// <summary>
        /// Fills count entries of list.list, which the caller must already have allocated with at
        /// least count slots. Nested lists recurse with their own counts. For example, a value
        /// L[2]{U4, L[1]{A}} makes the top call read the U4 and then recurse once with count 1 for
        /// the ASCII item. On failure each level clears its own list and returns -1.
        /// </summary>
        public static int decode_v_list_data(ref DSHMSG smsg , ref TV_VALUE_LIST list , int count)
        {
            int rc = 0;

            int size = 0;
            int format = 0;
            for (int loop = 0; loop < count; loop ++)
            {
                list.list[loop] = new TV_VALUE();
                // Reaching the stop marker before count items have been read means the message
                // holds fewer items than its list header promised.
                if (smsg.next == FMT_L_END_ONLY) return -1;

                format = list.list[loop].format = smsg.next;
                if (format == FMT_L)
                {
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0) break;
                    list.list[loop].size = rc;
                    if (rc > 0)
                    {
                        list.list[loop].V_L_list = new TV_VALUE_LIST();
                        list.list[loop].V_L_list.list = new TV_VALUE[rc];
                        list.list[loop].V_L_list.count = rc;
                        rc = decode_v_list_data(ref smsg, ref list.list[loop].V_L_list, rc);
                        if (rc < 0)
                        {
                            // The failed child list is cleared here, and then this level's list is
                            // cleared below as well.
                            list.list[loop].V_L_list.clear();
                            break;
                        }
                    }
                }
                else
                {
                    size = HSMS.get_fmt_data_size(ref smsg, ref format, ref size);
                    if (size > 0)
                    {
                        int alloc_size = size;
                        if (format == HSMS.ICODE_A) alloc_size++; // just plus one 
                        list.list[loop].value = DSH_Malloc.CAllocMem(alloc_size, 1792);
                    }
                    rc = HSMS.D_GetItem(ref smsg, format, list.list[loop].value, size);
                    if (rc < 0) break;
                    list.list[loop].size = rc;
                }
            } // for

            if (rc < 0)
            {
                list.clear();
                return -1;
            }
            return 0;
        }
    } // class class_S1F3
}
