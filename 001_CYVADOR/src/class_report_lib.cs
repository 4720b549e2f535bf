/*
 * Builds and parses stream 6 collection-event report messages in a DSHMSG, driven by the CE,
 * report and variable definitions in EngAPI and class_V. Encoding runs encode_ce_info, then
 * encode_rp_info for each linked report, then encode_L_link_vdata for list-format variables,
 * giving L,3 {DATAID, CEID, L,n {L,2 {RPID, L,m {values}}}}. Decoding walks the same shape through
 * decode_ce_info, decode_rp_info and decode_L_link_vdata, and checks the received counts against
 * the definitions. Results are 0 on success and negative on failure, and nested lists are handled
 * by recursion.
 */
using System;
namespace CYVADOR
{
    public class class_report_lib
    {

        /// <summary>
        /// 32768 bytes: the buffer size requested for an encoded message, and the maximum length
        /// passed to every value read during decoding.
        /// </summary>
        public static int BUFF_SIZE = 0x8000;
        /// <summary>
        /// Returns 0 on success, including for a CE with no reports. On a negative result
        /// smsg.buffer is freed and set to IntPtr.Zero, so the caller owns the buffer only after
        /// success. An unknown CEID still produces a message, built from a fresh TCE_INFO that
        /// holds just the ceid.
        /// </summary>
        public static int encode_ce_info(ref DSHMSG smsg, UInt32 ceid,
       int f_code, int w_bit)
        {
            UInt32 x=HSMS_LIB.get_dataid(6);
            TCE_INFO info;
            int r = 0;

            info =  EngAPI.M_CE.get_TCE_INFO(ceid);

            if(info == null)
            {
                info = new TCE_INFO();
                info.ceid = ceid;
            }
            HSMS_LIB.setup_DSHMSG_dataid(ref smsg, 6, f_code, w_bit, 
                            BUFF_SIZE, ref x);

            HSMS.D_PutITEM_L(ref smsg, 3);

            HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(),
                                ref x, 1);


            HSMS.D_PutItem(ref smsg, HSMS_LIB.get_CEID_format(),
                            ref ceid, 1);

            // The report count comes from the definition and is written before any report, so each
            // loop pass must emit exactly one L,2 for that count to stay true.
            HSMS.D_PutITEM_L(ref smsg, info.rp_count);

            if(info.rp_count == 0)
                return r;

            for(int i=0;i<info.rp_count;i++)
            {
                HSMS.D_PutITEM_L(ref smsg, 2); /* RPID, L list */

                // rpid_flag 1 makes encode_rp_info write the RPID as the first item of the L,2
                // just opened.
                r = encode_rp_info(ref smsg,
                    info.rpid_list[i], 1);

                if(r < 0)
                    break;
            }

            if(r < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                smsg.buffer = IntPtr.Zero;
            }

            return r;
        }

        /// <summary>
        /// Writes an optional RPID (when rpid_flag is nonzero), then L,m of the report's current
        /// variable values in vid_list order; for example vids {10, 11, 12} give L,3 and three
        /// items. Returns -1 if the report is undefined or if any variable fetch or write fails.
        /// </summary>
        public static int encode_rp_info(ref DSHMSG smsg, 
            UInt32 rpid,
            int rpid_flag)
        {
            int count = 0;
            UInt32 vid;
            TV_INFO info;
            int r = 0;

            if(rpid_flag!=0)
            {
                r = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_RPID_format(),
                                    ref rpid, 1);

                if(r<0)
                    return -1;
            }

            TRP_INFO r_info = EngAPI.M_RP.get_TRP_INFO(rpid);

            if(r_info == null)
                return -1;

            if(r < 0)
                return -1;

            count = r_info.v_count;

            HSMS.D_PutITEM_L(ref smsg, count);

            for(int i=0;i<count;i++)
            {
                vid = r_info.vid_list[i];

                info = new TV_INFO();

                r=class_V.get(vid, ref info);

                if(r < 0)
                    break;

                // A list-format variable is written as a nested list of its linked variables
                // rather than as one item.
                if(info.format == DSHSEMI.DATA_FORMAT_LIST)
                {
                    r = encode_L_link_vdata(ref smsg, info);
                    if(r >= 0)
                        continue;

                    info.Dispose();
                    break;
                }

                // A null value pointer is written with size 0, so an unset variable still fills
                // its slot as an empty item.
                int asize=0;
                if(info.value!=IntPtr.Zero)
                    asize = info.asize;

                r = HSMS.D_PutItem(ref smsg, info.format,
                            info.value, asize);

                info.Dispose();

                if(r < 0)
                    break;
            }//end-of-for

            if(r < 0)
                return -1;

            return 0;
        }

        /// <summary>
        /// Writes L,k with k = link_v_count, then each member of link_vid_list in order; a
        /// list-format member recurses, so nesting depth follows the variable definitions. One
        /// TV_INFO is refilled by class_V.get for every member and disposed after each one.
        /// </summary>
        public static int encode_L_link_vdata(ref DSHMSG smsg, TV_INFO info)
        {
            int count = 0;
            UInt32 vid;
            int r = 0;

            TV_INFO l_info = new TV_INFO();

            count = HSMS.D_PutITEM_L(ref smsg, info.link_v_count);

            if(count < 0)
                return -1;
           

            for(int i=0;i<info.link_v_count;i++)
            {
                vid = info.link_vid_list[i];

                r = class_V.get(vid, ref l_info);

                if(r < 0)
                    break;

                if(l_info.format == DSHSEMI.DATA_FORMAT_LIST)
                {
                    r = encode_L_link_vdata(ref smsg, l_info);
                }else{
                    int asize=0;
                    if(l_info.value!=IntPtr.Zero)
                        asize = l_info.asize;

                    r = HSMS.D_PutItem(ref smsg, l_info.format, 
                                    l_info.value, asize);
                }

                l_info.Dispose();

                if(r < 0)
                    break;
            }// end-of-for

            if(r < 0)
                return -1;

            return 0;
        }
    
        /// <summary>
        /// Reads L,3, DATAID, CEID and the report list into t_info. The CEID must be defined, and a
        /// non-empty report list must have exactly the CE's configured rp_count entries; for
        /// example a CE with 2 reports accepts L,2 or L,0 but not L,1 or L,3. A failure inside the
        /// report loop calls t_info.clear().
        /// </summary>
        public static int decode_ce_info(ref DSHMSG smsg,
                    ref TCE_CONTENT t_info)
        {
            TCE_INFO info;
            int r = 0;
            UInt32 ceid=0;
            UInt32 dataid=0;
            // Rewinds the read position so items come out in the order they were encoded.
            HSMS.D_InitItemGet(ref smsg);

            r = HSMS.D_GetITEM_LX(ref smsg, 3);

            if(r<0)
                return -1;

            r = HSMS.D_GetItem(ref smsg,
                    HSMS_LIB.get_dataid_format(), ref dataid, 1);

            if(r < 0)
                return -1;

            r = HSMS.D_GetItem(ref smsg, 
                HSMS_LIB.get_CEID_format(), ref ceid , 1);

            if(r < 0)
                return -1;

            info = EngAPI.M_CE.get_TCE_INFO(ceid);

            if(info == null)
            {
                r = -1;
                return -1;
            }

            t_info.ceid = ceid;

            r = t_info.rp_count = HSMS.D_GetITEM_L(ref smsg);

            if(r < 0)
            {
                r = -1;
                return -1;
            }

            // An empty list is accepted for any CE and returns with rp_count 0, without allocating
            // rp_list.
            if(r == 0)
                return 0;

            if(info.rp_count != r)
            {
                r = -1;
                return -1;
            }

            t_info.rp_list = new TRP_CONTENT[r];

            for(int i=0;i< info.rp_count;i++)
            {
                t_info.rp_list[i] = new TRP_CONTENT();

                r = HSMS.D_GetITEM_LX(ref smsg, 2);

                if(r < 0)
                {
                    r = -1;
                    break;
                }

                // With rpid_flag 1, the RPID read from the message replaces the configured one
                // passed here, and that received RPID selects the report definition.
                r = decode_rp_info(ref smsg, 
                        ref t_info.rp_list[i],
                        info.rpid_list[i],
                        1);
                
                if(r < 0)
                {
                    r = -1;
                    break;
                }
            }//end-of-for

            if(r < 0)
            {
                t_info.clear();
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Reads an optional RPID, then the report's value list, into t_info. Received item i is
        /// decoded with the format of the report's i-th defined variable. The list may be shorter
        /// than v_count but not longer: with v_count 3, a list of 2 decodes two values and a list
        /// of 4 returns -1. Values pass through one BUFF_SIZE scratch buffer and
        /// class_data_lib.PtrToFormatData.
        /// </summary>
        public static int decode_rp_info(ref DSHMSG smsg,
                ref TRP_CONTENT t_info,
                UInt32 rpid,
                int rpid_flag)
        {
            int count=0;
            UInt32 vid;
            int f=0;
            int r = 0;
            int format;
            TV_INFO info;
            UInt32 l_vid=0;
            TV_INFO l_info;

            l_info = new TV_INFO();

            if(rpid_flag != 0)
            {
                r = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(),
                                ref rpid, 1);
                if(r < 0)
                    return -1;
            }

            TRP_INFO rpt_info=EngAPI.M_RP.get_TRP_INFO(rpid);

            if(rpt_info == null)
                return -1;

            count = rpt_info.v_count;
            r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 0);

            if(r < 0)
                return -1;

            if(r == 0)
                count = 0;

            count = r;

            // When smsg.next is nonzero and the first defined variable is list-format, f becomes
            // its link_v_size. This lifts the v_count limit and selects the linked-member mode
            // below.
            if(smsg.next != 0) // is not last element
            {
                if(rpt_info.v_count > 0)
                {
                    l_vid = rpt_info.vid_list[0];

                    l_info = class_V.get_TV_INFO(l_vid);

                    if(l_info != null &&
                       l_info.format == DSHSEMI.DATA_FORMAT_LIST)
                    {
                        f = l_info.link_v_size;
                    }
                }
                count = r; 
            }

            if(f == 0 && count > rpt_info.v_count)
                return -1;

            t_info.rpid = rpid;
            t_info.v_count = count;


            if(count > 0)
            {
                t_info.v_list = new TV_CONTENT[count];

                // One scratch buffer serves the whole report. It is shared with
                // decode_L_link_vdata and freed at end_of_process on every loop exit.
                IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 9061);

                for(int i=0;i<count;i++)
                {
                    t_info.v_list[i] = new TV_CONTENT();

                    vid = t_info.v_list[i].vid = rpt_info.vid_list[i];

                    info = new TV_INFO();

                    r = class_V.get(vid, ref info);

                    if(r < 0)
                    {
                        r = -1;
                        break;
                    }

                    t_info.v_list[i].vid = vid;
                    format = t_info.v_list[i].format = info.format;
                    t_info.v_list[i].size = info.asize;
                    // Linked-member mode: count must not exceed f. The received items are read as
                    // the first variable's link members and overwrite v_list entries 0 to count-1,
                    // and the outer loop ends after this single pass.
                    if(f > 0)
                    {
                        if(count > f)
                        {
                            r = -1;
                            break;
                        }

                        l_info.link_v_count = count;

                        for(int j=0;j<count;j++)
                        {
                            l_vid = l_info.link_vid_list[j];
                            info = new TV_INFO();
                            r = class_V.get(l_vid, ref info);

                            if(r < 0 )
                            {
                                r = -1;
                                goto end_of_process;
                            }

                            format = info.format;

                            // Each member is read with its own defined format, and r is used as
                            // that value's size.
                            r = HSMS.D_GetItem(ref smsg, format, buff, BUFF_SIZE);

                            info.Dispose();

                            if(r<0)
                            {
                                r = -1;
                                goto end_of_process;                            
                            }

                            t_info.v_list[j] = new TV_CONTENT();
                            t_info.v_list[j].vid = l_vid;

                            t_info.v_list[j].value = 
                                  class_data_lib.PtrToFormatData(buff, format,
                                  r, 5504);

                            t_info.v_list[j].size = r;
                            t_info.v_list[j].format = format;                              
                        }//end-of-for j

                        break;

                    }//end-of-f

                    if(info.format == DSHSEMI.DATA_FORMAT_LIST)
                    {
                       r = decode_L_link_vdata(ref smsg, buff, ref t_info.v_list[i]);
                       info.Dispose();

                       if( r < 0)
                       {
                            r = -1;
                            break;
                       }
                       continue;
                    }

                    // The value is read into the scratch buffer and converted by PtrToFormatData
                    // before the buffer is reused for the next item.
                    r= HSMS.D_GetItem(ref smsg,  format, buff, BUFF_SIZE);

                    info.Dispose();

                    if(r<0)
                    {
                        r = -1;
                        break;
                    }
                            
                    t_info.v_list[i].value = 
                        class_data_lib.PtrToFormatData(buff, 
                            format, r, 5504);

                    // The received length replaces the defined asize set above.
                    t_info.v_list[i].size = r;

                }//end-of-for
            
        end_of_process:
                DSH_Malloc.FreeMemory(buff);
                if(r < 0)
                    return -1;
            }//end-of-count
   
            return 0;
        }

        /// <summary>
        /// Reads the L header of a list-format variable and rejects a length above its
        /// link_v_count; for example 4 linked members accept L,0 to L,4 but not L,5. Members are
        /// decoded in link_vid_list order into the first info.count slots of a link_list sized
        /// link_v_count, recursing for nested lists and reusing the caller's buff. Both count and
        /// size end up as the received length.
        /// </summary>
        public static int decode_L_link_vdata(ref DSHMSG smsg, IntPtr buff, 
                    ref TV_CONTENT info)
        {
            int r = 0;
            int format;
            UInt32 link_vid;
            UInt32 vid;

            vid = info.vid;

            TV_INFO l_info =class_V.get_TV_INFO(vid);

            format = l_info.format;

            info.size = l_info.asize;
            r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L,
                                IntPtr.Zero, 0);

            if(r < 0)
                return -1;

            if(r > l_info.link_v_count)
                return -1;

            info.count = r;

            info.size = r;

            info.link_list = new TV_CONTENT[l_info.link_v_count];

            for(int i=0;i< info.count;i++)
            {
                info.link_list[i] = new TV_CONTENT();
                link_vid = l_info.link_vid_list[i];

                info.link_list[i].vid = link_vid;

                TV_INFO ll_info = class_V.get_TV_INFO(link_vid);

                if(ll_info == null)
                {
                    r = -1;
                    break;
                }

                if(ll_info.format == DSHSEMI.DATA_FORMAT_LIST)
                {
                    info.link_list[i].vid = link_vid;
                    r= decode_L_link_vdata(ref smsg, buff,
                        ref info.link_list[i]);
                    if(r >= 0)
                        continue;
                    r = -1;
                    break;
                }

 
                r = HSMS.D_GetItem(ref smsg, ll_info.format, 
                    buff, BUFF_SIZE);


                if(r < 0)
                {
                    r = -1;
                    break;
                }


                info.link_list[i].format = ll_info.format;

                info.link_list[i].size = r;
                info.link_list[i].value = 
                     class_data_lib.PtrToFormatData(buff,
                     ll_info.format,
                     r, 334455);
            }//end-of-for

            if(r < 0)
                return -1;

            return 0;
        }
    }
}
