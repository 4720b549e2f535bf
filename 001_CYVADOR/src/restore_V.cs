/*
 * Restores one variable's definition and value from a host message into the variable store kept by
 * class_V. get_v_info parses a seven-item list into a TV_INFO that class_V.get fills first. When f
 * is non-zero, it passes the result to set_v_info, which copies the value, link list, limits and
 * CE list onto the stored TV_INFO; with f set to 0 the message is only parsed. Native buffers come
 * from DSH_Malloc, and a failed parse clears the partly filled TV_INFO before returning -1.
 */
using System;
using System.Linq;

namespace CYVADOR
{
    class restore_V
    {
        /// <summary>
        /// Passed to D_GetItem as the scratch buffer's capacity for each value item.
        /// </summary>
        const int BUFF_SIZE = (256 * 1024); //256K
        //====================================
        //get TV_INFO from host message
        public static int get_v_info(ref DSHMSG smsg, uint vid, int f)
        {
            // The body must be a list of 7 items. A scalar variable sends U4 vid, A name, U4
            // format, the value, a limit list, a CE list and a timestamp list. A list variable
            // replaces the value and the limit list with an I4 link count and a list of link vids,
            // so the total stays 7.
            int ret = HSMS.D_GetITEM_LX(ref smsg, 7);
            if (ret < 0)
            {
                return (-1);
            }

            TV_INFO tv=new TV_INFO();
             // tv is first filled by class_V.get for vid; if that call fails, the method returns
             // -1 before the scratch buffer is allocated.
             ret = class_V.get(vid, ref tv);
            if (ret < 0)
            {
                return (-1);
            }
            // Scratch buffer for value items. It is freed after the loop on every path that
            // reaches this point, whether parsing succeeded or failed.
            IntPtr mbuff = DSH_Malloc.AllocMem(BUFF_SIZE, 7001);

            uint t_vid = 0;
            ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref t_vid, 1);
            // The loop body runs once and ends in the final break; the loop exists so that any
            // failed read can break straight to the shared cleanup.
            while (ret >= 0)
            {
                // The vid in the message must match the requested vid; otherwise the whole restore
                // fails.
                if (vid != t_vid)
                {
                    ret = -1;
                    break;
                }
               
                ret = HSMS.D_GetITEM_A(ref smsg, ref tv.name);
                if (ret < 0)
                {
                    break;
                }

                ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref tv.format, 1);
                if (ret < 0)
                {
                    break;
                }

                int fmt = tv.format;
                if (fmt == HsmsFmt.FMT_LIST)      //link V 
                {
                   int link_v_cnt=0;
                        
                    // For a list variable, the link count arrives as an I4 item, and the following
                    // list is read with that count as its expected length, one U4 link ID per
                    // entry.
                    ret = HSMS.D_GetItem(ref smsg, HSMS.SML__I4, ref link_v_cnt, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                     
                    tv.set_value(link_v_cnt);
                    ret = HSMS.D_GetITEM_LX(ref smsg, link_v_cnt);
                    if(ret< 0)
                    {
                        break;
                    }
                     //get link V 

                    if (link_v_cnt > 0)
                    {
                        // link_v_count and link_vid_list are replaced only when there is at least
                        // one link; with zero links they keep their earlier values.
                        tv.link_v_count = link_v_cnt;
                        tv.link_vid_list = new uint[link_v_cnt];
                        for (int n = 0; n < link_v_cnt; n++)
                        {
                            ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref tv.link_vid_list[n], 1);
                            if (ret < 0)
                                break;
                        }
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                }
                else if ((fmt != HsmsFmt.FMT_ASCII) && (fmt != HsmsFmt.FMT_JIS))
                {
                    // smsg.next supplies the item's own format. The element count comes back in
                    // ret and becomes asize, and the native copy is sized as element size times
                    // count; if get_data_fmt_size gives 4, three elements take 12 bytes.
                    ret = HSMS.D_GetItem(ref smsg, smsg.next, mbuff, BUFF_SIZE);
                    if (ret < 0)
                    {
                        break;
                    }
                    tv.asize = ret;
                 
                    int fmt_size = HSMS_LIB.get_data_fmt_size(tv.format) * ret;
                    tv.value = DSH_Malloc.AllocMem(fmt_size, 7010);
                    class_data_lib.copy_memory(mbuff, tv.value, fmt_size);
                }
                else if ((fmt == HsmsFmt.FMT_ASCII) || (fmt == HsmsFmt.FMT_JIS))
                {
                    ret = HSMS.D_GetItem(ref smsg, smsg.next, mbuff, BUFF_SIZE);
                    if (ret < 0)
                    {
                        break;
                    }  
                    // For text, the returned count is used directly as the byte length. An empty
                    // string allocates nothing and leaves tv.value as it was.
                    tv.asize = ret;

                    if (ret > 0)
                    {
                        tv.value = DSH_Malloc.AllocMem(ret, 7011);
                        class_data_lib.copy_memory(tv.value, mbuff, ret);
                    }
                }
                else
                {
                    ret = -1;
                    break;
                }

                // Limits are read only for scalar variables. A count of 0 leaves tv.limit as it
                // was.
                if (fmt != HsmsFmt.FMT_LIST)
                {
                    //get TV Limit
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret < 0)
                    {
                        break;
                    }

                    int limit_count = ret;
                    if (limit_count > 0)
                    {
                        tv.limit = new TLIMIT_INFO();
                        tv.limit.limitid_count = limit_count;
                        tv.limit.limitid_list = new TLIMIT_ID_INFO[limit_count];

                        for (int n = 0; n < tv.limit.limitid_count; n++)
                        {
                            tv.limit.limitid_list[n] = new TLIMIT_ID_INFO();
                            // Each limit entry is a list read with
                            // SEND_ID.LIMITID_UPPERDB_LOWERDB_COUNT expected items: the binary
                            // limit ID, the upper bound, then the lower bound.
                            ret = HSMS.D_GetITEM_LX(ref smsg, (int)SEND_ID.LIMITID_UPPERDB_LOWERDB_COUNT);
                            if (ret < 0)
                            {
                                break;
                            }

                            ret = HSMS.D_GetItem(ref smsg, HsmsFmt.FMT_BINARY, ref tv.limit.limitid_list[n].limit_id, 1);
                            if (ret < 0)
                            {
                                break;
                            }
                            if ((fmt != HsmsFmt.FMT_ASCII) && (fmt != HsmsFmt.FMT_JIS))
                            {                                
                                // Each numeric bound gets a block for one element of the
                                // variable's format, allocated before the read so that D_GetItem
                                // writes straight into it.
                                int fmt_size = HSMS_LIB.get_data_fmt_size(fmt);
                                tv.limit.limitid_list[n].upperdb = DSH_Malloc.AllocMem(fmt_size, 7013);
                                ret = HSMS.D_GetItem(ref smsg, fmt, tv.limit.limitid_list[n].upperdb, 1);
                                if (ret < 0)
                                {
                                    break;
                                }

                                tv.limit.limitid_list[n].lowerdb = DSH_Malloc.AllocMem(fmt_size, 7014);                               
                                ret = HSMS.D_GetItem(ref smsg, fmt, tv.limit.limitid_list[n].lowerdb, 1);
                                if (ret < 0)
                                {
                                    break;
                                }
                            }
                            else if ((fmt == HsmsFmt.FMT_ASCII) || (fmt == HsmsFmt.FMT_JIS))
                            {
                                string mytext = "";
                                ret = HSMS.D_GetITEM_A(ref smsg, ref mytext);
                                if (ret < 0)
                                {
                                    break;
                                }

                                // Text bounds are read as strings and stored as native blocks,
                                // upper bound first.
                                tv.limit.limitid_list[n].upperdb = DSH_Malloc.StrToTasmMem(mytext, 7015);

                                ret = HSMS.D_GetITEM_A(ref smsg, ref mytext);
                                if (ret < 0)
                                {
                                    break;
                                }
                                tv.limit.limitid_list[n].lowerdb = DSH_Malloc.StrToTasmMem(mytext, 7016);
                            }
                        }//)for
                        // Passes a failure from inside the per-limit loop to the outer loop, which
                        // a single break could not leave.
                        if (ret < 0)
                        {
                            break;
                        }
                    }//)if
                }

                //get CEID set
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }

                // ce_count takes the received count; a count of zero keeps the earlier CE arrays.
                tv.ce_count = ret;
                if (tv.ce_count > 0)
                {
                    tv.ce_name_list = new string[tv.ce_count];
                    tv.ceid_list = new uint[tv.ce_count];
                    for (int n = 0; n < tv.ce_count; n++)
                    {
                        // Each CE entry is a list read with SEND_ID.CE_NAME_VID expected items:
                        // the name first, then the U4 CE ID.
                        ret = HSMS.D_GetITEM_LX(ref smsg, (int)SEND_ID.CE_NAME_VID);
                        if (ret < 0)
                        {
                            break;
                        }

                        ret = HSMS.D_GetITEM_A(ref smsg, ref tv.ce_name_list[n]);
                        if (ret < 0)
                        {
                            break;
                        }

                        ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref tv.ceid_list[n], 1);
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

                //get tv timestamp
                ret = HSMS.D_GetITEM_L(ref smsg);
                // A timestamp list whose count differs from SEND_ID.TIMESTAMP_INFO_COUNT is
                // skipped, and ret keeps that non-negative count, so parsing still succeeds; only
                // a failed header read aborts.
                if (ret >= 0)
                {
                    if (ret == (int)SEND_ID.TIMESTAMP_INFO_COUNT)
                    {
                        ret = 0;
                        ushort t = 0;
                        tv.tstamp = new class_DateTime();
                        
                        //year
                        ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                        if (ret >= 0) 
                        {
                            tv.tstamp.Year = t;

                            //month
                            ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                            if (ret >= 0)
                            {
                                tv.tstamp.Month = t;

                                //week
                                ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                if (ret >= 0)
                                {
                                    tv.tstamp.DayOfWeek = t;

                                    //day
                                    ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                    if (ret >= 0)
                                    {
                                        tv.tstamp.Day = t;

                                        //Hour
                                        ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                        if (ret >= 0)
                                        {
                                            tv.tstamp.Hour = t;

                                            //minute
                                            ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                            if (ret >= 0)
                                            {
                                                tv.tstamp.Minute = t;

                                                //second
                                                ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                                if (ret >= 0)
                                                {
                                                    tv.tstamp.Second = t;

                                                    ret = HSMS.D_GetItem_U2(ref smsg, HSMS.SML__U2, ref t, 1);
                                                    if (ret >= 0)
                                                    {
                                                        tv.tstamp.Millsecond = t;
                                                    }                                                    
                                                }
                                            }
                                        }
                                    }
                                }
                            }//)if
                        }//)if
                    }//)if 
                }
                break;
            }//)while ret>=0

            

            DSH_Malloc.FreeMemory(mbuff);
            // On failure tv is cleared and nothing is written to the class_V store.
            if (ret < 0)
            {
                tv.clear();
                return (-1);
            }

            // f chooses between parse only (0) and restore (non-zero).
            if (f != 0)
            {
                restore_V.set_v_info(vid, tv);  
            }
            return (0);
        }

        //====================================
        //restore TV_INFO
        public static int set_v_info(uint vid, TV_INFO src_info)
        {
            // Looks up the stored entry by src_info.vid and overwrites its asize, value, link
            // list, limits and CE list with copies from src_info. The stored entry's name, format
            // and tstamp are left unchanged. Returns -1 when no stored entry exists.
            TV_INFO dst_info = class_V.get_TV_INFO(src_info.vid);
            if ((dst_info == null) || (src_info == null))
            {
                return (-1);
            }

            dst_info.asize = src_info.asize;

      
            // The old native value is freed and zeroed before the copy, so dst does not keep the
            // released pointer.
            if (dst_info.value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(dst_info.value);
                dst_info.value = IntPtr.Zero;
            }
            
            class_data_lib.CopyPtrToFormatData(ref dst_info.value, src_info.value, src_info.format, dst_info.asize);
            // Link names are looked up again in class_V rather than copied, and an unknown link ID
            // gets an empty name. When src has no links, dst keeps its earlier link lists.
            if ((src_info.format == HsmsFmt.FMT_LIST) && (src_info.link_v_count > 0))
            {
                dst_info.link_v_count = src_info.link_v_count;
                dst_info.link_vid_list = new uint[dst_info.link_v_count];
                dst_info.link_vname_list = new string[dst_info.link_v_count];

                for (int n = 0; n < dst_info.link_v_count; n++)
                {
                    dst_info.link_vid_list[n] = src_info.link_vid_list[n];
                    TV_INFO link_info = class_V.get_TV_INFO(dst_info.link_vid_list[n]);
                    dst_info.link_vname_list[n] = (link_info != null) ? link_info.name : "";
                }
            }

            // Old limits are released and dropped first, so when src has no limits, dst ends with
            // none.
            if (dst_info.limit != null)
            {
                dst_info.limit.clear();  //free limit memory...
                dst_info.limit = null;
            }

            if ((src_info.limit != null) && (src_info.limit.limitid_list != null))
            {
                int count = src_info.limit.limitid_count;
                if (count > 0)
                {
                    dst_info.limit = new TLIMIT_INFO(src_info.vid);
                    dst_info.limit.limitid_count = count;
                    dst_info.limit.limitid_list = new TLIMIT_ID_INFO[count];
                    for (int n = 0; n < count; n++)
                    {
                        dst_info.limit.limitid_list[n] = new TLIMIT_ID_INFO();
                        dst_info.limit.limitid_list[n].limit_id = src_info.limit.limitid_list[n].limit_id;

                        // Each bound is copied as one element of src_info.format, with the lower
                        // and upper bounds copied separately.
                        class_data_lib.CopyPtrToFormatData(
                            ref dst_info.limit.limitid_list[n].lowerdb,
                            src_info.limit.limitid_list[n].lowerdb,
                            src_info.format, 1);

                        class_data_lib.CopyPtrToFormatData(
                            ref dst_info.limit.limitid_list[n].upperdb,
                            src_info.limit.limitid_list[n].upperdb,
                            src_info.format, 1);
                    }//)for
                }
             }//)if

            // CE data is reset first, so a source with no CE IDs leaves dst with null arrays and a
            // count of 0.
            dst_info.ce_count = 0;
            dst_info.ceid_list = null;
            dst_info.ce_name_list = null;
            if (src_info.ce_count > 0)
            {
                dst_info.ceid_list = new uint[src_info.ce_count];
                dst_info.ce_name_list = new string[src_info.ce_count];
                dst_info.ce_count = src_info.ce_count;
                for (int n = 0; n < src_info.ce_count; n++)
                {
                    dst_info.ceid_list[n] = src_info.ceid_list[n];
                    dst_info.ce_name_list[n] = src_info.ce_name_list[n];
                }
            }
           
            return (0);
        }
    }
}
