/*
 * Handles the S2F47 query for variable limit attributes and its S2F48 reply, in both directions.
 * The S2F47 decoder collects VIDs, and the S2F48 encoder looks each one up through
 * class_V.get_TV_INFO to write its units, minimum, maximum and limit IDs. The S2F48 decoder needs
 * the same lookup because value items are read with the format stored for that variable. VID items
 * use the format from HSMS_LIB.get_VID_format. Failures return -1; encoders also free the message
 * buffer and the S2F48 decoder clears rsp_list.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S2F47            //Variable limit attribute query
                                        //host <--> equipment
    {
        /// <summary>
        /// Used as the message buffer size for the encoders and as the size of the scratch buffer
        /// in DecodeS2F48.
        /// </summary>
        private static int BUFF_SIZE = 16384;

        /// <summary>
        /// Reads the list of requested VIDs into vid_list, creating it if null or resetting its
        /// count if not.
        /// </summary>
        public static int DecodeS2F47(ref DSHMSG smsg, ref TVID_LIST vid_list)     //M H-->E
        {
            if (vid_list == null)
                vid_list = new TVID_LIST();
            else
                vid_list.count = 0;
               
            int rc = 0;
            

            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                rc = HSMS.D_GetITEM_L(ref smsg);                  //List: #of VID
                if (rc < 0) break;

                vid_list.count = rc;

                // With a non-empty list the VIDs are read and the method ends here, skipping the
                // class_V fallback below.
                if (rc > 0)
                {
                    vid_list.id_list = new uint[rc];

                    for (int i = 0; i < vid_list.count; i++)
                    {
                        rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref vid_list.id_list[i], 1);
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;
                    break;
                }

                // An empty request list is replaced by what class_V.get_limit_vid_list fills in,
                // and its return value becomes the count; a request of L,0 therefore yields
                // whatever VIDs that call reports.
                vid_list.count = class_V.get_limit_vid_list(ref vid_list);

                break;
 
            }

            return rc < 0 ? -1 : 0;
        }

        /// <summary>
        /// Writes the S2F48 reply with one L,2 entry per VID in vid_list, in the same order.
        /// </summary>
        public static int EncodeS2F48(ref DSHMSG smsg, TVID_LIST vid_list)                       //S H-->E
        {
            int rc = 0;

            while (true)
            {
                
                HSMS_LIB.setup_DSHMSG(ref smsg, 2, 48, 0, BUFF_SIZE);

                rc = HSMS.D_PutITEM_L(ref smsg, vid_list.count);          //List: 
                if (rc < 0) break;

                TV_INFO vinfo;

                for (int i = 0; i < vid_list.count; i++)
                {
                    vinfo = class_V.get_TV_INFO(vid_list.id_list[i]);

                    // A VID with no TV_INFO fails the whole reply rather than writing a partial
                    // entry.
                    if (vinfo == null)
                    {
                        rc = -1;
                        break;
                    }

                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;

                    rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref vid_list.id_list[i] , 1);
                    if (rc < 0) break;

                    // A variable with no limit IDs gets an empty attribute list in place of the
                    // L,4 block.
                    if (vinfo.limit.limitid_count == 0)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 0);
                        continue;
                    }

                    rc = HSMS.D_PutITEM_L(ref smsg, 4);                  //4
                    if (rc < 0) break;

                    rc = HSMS.D_PutITEM_A(ref smsg, vinfo.units);  //V-info:units
                    if (rc < 0) break;

                    // A null minimum is written as an item of the variable's format with no
                    // elements, so the L,4 still holds four items; the same rule applies to the
                    // maximum and to each upper and lower bound below.
                    if (vinfo.min == IntPtr.Zero)
                    {
                        rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, IntPtr.Zero, 0);
                        if (rc < 0) break;
                    }
                    else
                    {
                        rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, vinfo.min, 1);   //V-info:min
                        if (rc < 0) break;
                    }

                    if (vinfo.max == IntPtr.Zero)
                    {
                        rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, IntPtr.Zero, 0);
                        if (rc < 0) break;
                    }
                    else
                    {
                        rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, vinfo.max, 1);   //V-info:max
                        if (rc < 0) break;
                    }
                   

                    // Each limit entry that follows is L,3: B limit ID, upper bound, then lower
                    // bound, with both bounds in the variable's format.
                    rc = HSMS.D_PutITEM_L(ref smsg, vinfo.limit.limitid_count);       //V-info:limit-id-count
                    if (rc < 0) break;

                    for (int n = 0; n < vinfo.limit.limitid_count; n++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 3);
                        if (rc < 0) break;

                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref vinfo.limit.limitid_list[n].limit_id, 1);  //limit_id
                        if (rc < 0) break;

                        if (vinfo.limit.limitid_list[n].upperdb == IntPtr.Zero)
                        {
                            rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, IntPtr.Zero, 0);
                            if (rc < 0) break;
                        }
                        else
                        {
                            rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, vinfo.limit.limitid_list[n].upperdb, 1);  //upper
                            if (rc < 0) break;
                        }


                        if (vinfo.limit.limitid_list[n].lowerdb == IntPtr.Zero)
                        {
                            rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, IntPtr.Zero, 0);
                            if (rc < 0) break;
                        }
                        else
                        {
                            rc = HSMS.D_PutItem(ref smsg, (int)vinfo.format, vinfo.limit.limitid_list[n].lowerdb, 1);  //lower
                            if (rc < 0) break;
                        }

                        
                    }

                    if(rc < 0) break;

                }

                break;
            }

            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;

        }

        /// <summary>
        /// Writes the S2F47 request: a list of the VIDs in vid_list, each in the VID format read
        /// once into rs.
        /// </summary>
        public static int EncodeS2F47(ref DSHMSG smsg, TVID_LIST vid_list)                       //M H-->E
        {

            int rc = 0;
            int rs = HSMS_LIB.get_VID_format();

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 47, 1, BUFF_SIZE);

            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, vid_list.count);          //List: #of VID
                if (rc < 0) break;

                for (int i = 0; i < vid_list.count; i++)
                {
                    rc = HSMS.D_PutItem(ref smsg, rs, ref vid_list.id_list[i], 1);
                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }


        /// <summary>
        /// Parses an S2F48 reply into rsp_list, one TLIMIT_RSP_INFO per VID.
        /// </summary>
        public static int DecodeS2F48(ref DSHMSG smsg, ref TLIMIT_RSP_LIST rsp_list)            //S  H<--E
        {
            int rc = 0;
            rsp_list.clear();
            
            int rs = HSMS_LIB.get_VID_format();

            HSMS.D_InitItemGet(ref smsg);

            TV_INFO vinfo;
            // Scratch buffer that receives each raw value before PtrToFormatData converts it; it
            // is freed once after the loop, so both success and failure paths release it.
            IntPtr dp = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 2550);


            while (true)
            {
                rc = HSMS.D_GetITEM_L(ref smsg);                  //List: #of pairs
                if (rc < 0) break;
                rsp_list.vid_count = rc;
                rsp_list.limit_list = new TLIMIT_RSP_INFO[rc];

                for (int i = 0; i < rsp_list.vid_count; i++)
                {
                    rsp_list.limit_list[i] = new TLIMIT_RSP_INFO();

                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);            //List
                    if (rc < 0)
                    {
                        break;
                    }

                    rc = HSMS.D_GetItem(ref smsg, rs, ref rsp_list.limit_list[i].vid, 1);       //VID
                    if (rc < 0) break;

                    // The VID must be known locally, since its format decides how min, max and the
                    // bounds are read; an unknown VID fails the decode.
                    vinfo = class_V.get_TV_INFO(rsp_list.limit_list[i].vid);
                    if (vinfo == null)
                    {
                        rc = -1;
                        break;
                    }

                    rc = HSMS.D_GetITEM_L(ref smsg);       //LIST:0 if no LIMIT-VID is defined or 4
                    if (rc < 0) break;
                        
                    // Here limitid_count briefly holds the attribute list size, 0 or 4; an entry
                    // with 0 stops here with no units or limits, and a 4 is replaced below by the
                    // real number of limit IDs.
                    rsp_list.limit_list[i].limitid_count = rc;
                    if (rc == 0) continue;
                       
                    // Any attribute list other than empty or four items is treated as malformed.
                    if (rc != 4)
                    {
                       rc = -1;
                       break;
                    }
                        
                    rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_list.limit_list[i].units);  //ASCII: Eng. unit type
                    if (rc < 0) break;

                    // Min and max reuse the same scratch buffer, so each value is converted before
                    // the next read overwrites it.
                    rc = HSMS.D_GetItem(ref smsg, (int)vinfo.format, dp, 1);          //V: min limit
                    if (rc < 0) break;
                    rsp_list.limit_list[i].limit_min = class_data_lib.PtrToFormatData(dp, (int)vinfo.format, 1, 2551);

                    rc = HSMS.D_GetItem(ref smsg, (int)vinfo.format, dp, 1);
                    if (rc < 0) break;
                    rsp_list.limit_list[i].limit_max = class_data_lib.PtrToFormatData(dp, (int)vinfo.format, 1, 2552);

                    rc = HSMS.D_GetITEM_L(ref smsg);      //L: count of limitID
                    if (rc < 0) break;

                    rsp_list.limit_list[i].limitid_count = rc;
                    rsp_list.limit_list[i].limitid_list = new TLIMIT_ID_INFO[rc];

                    for (int n = 0; n < rsp_list.limit_list[i].limitid_count; n++)
                    {
                        rsp_list.limit_list[i].limitid_list[n] = new TLIMIT_ID_INFO();

                        rc = HSMS.D_GetITEM_LX(ref smsg, 3);            //List
                        if (rc < 0)
                        {
                            break;
                        }

                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_list.limit_list[i].limitid_list[n].limit_id, 1);
                        if (rc < 0) break;


                        // Upper is read before lower, matching the order EncodeS2F48 writes.
                        rc = HSMS.D_GetItem(ref smsg, (int)vinfo.format, dp, 1);   //V
                        if (rc < 0) break;

                        rsp_list.limit_list[i].limitid_list[n].upperdb = class_data_lib.PtrToFormatData(dp, (int)vinfo.format, 1, 2553);
                            

                        rc = HSMS.D_GetItem(ref smsg, (int)vinfo.format, dp, 1);   //V
                        if (rc < 0) break;

                        rsp_list.limit_list[i].limitid_list[n].lowerdb = class_data_lib.PtrToFormatData(dp, (int)vinfo.format, 1, 2554);


                    }

                    if (rc < 0) break;
                }

                break;
            }

            PRILAVEL_Malloc.FreeMemory(dp);

            if (rc < 0)
            {
                // Clearing on failure means the caller does not keep a partial rsp_list.
                rsp_list.clear();
                return -1;
            }

            return 0;
        }
               
    }
}
