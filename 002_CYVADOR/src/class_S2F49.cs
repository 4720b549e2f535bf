/*
 * Handles the S2F49 extended remote command and its S2F50 reply in both directions. A command
 * carries a DATAID, object specifier, command name and a list of named parameters; a parameter
 * value is a single item, a list of plain items (link_case 1) or a list of named single items
 * (link_case 2). DecodeS2F49 tells these apart by peeking at smsg.next before reading and hands
 * named sub-items to decode_ObjPara; EncodeS2F49 writes them back according to link_case. The
 * S2F50 reply pairs an HCACK byte with a list of parameter names and acknowledge codes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S2F49    //Enhanced Remote Command Extended
    {

        /// <summary>
        /// Size of each encoded message buffer and of the scratch buffer that decoded items are
        /// read into.
        /// </summary>
        private static int BUFF_SIZE = 8192;

        /// <summary>
        /// Fills info from an S2F49 body, creating info if null or clearing it if not; on any
        /// failure info is cleared and -1 returned.
        /// </summary>
        public static int DecodeS2F49(ref DSHMSG smsg, ref TERCMD_INFO info)
        {
            if (info == null)
                info = new TERCMD_INFO();
            else
                info.clear();

            // One scratch buffer serves every item read in this call, including reads passed down
            // to decode_ObjPara and TDATA_ITEM.decode_dataitem, and is freed after the loop on
            // both paths.
            IntPtr tmp = DSH_Malloc.AllocMem(BUFF_SIZE, 1210);

            HSMS.D_InitItemGet(ref smsg);
            int rc = 0;

            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 4);               //List:DATAID & OBJSPEC & RCMD & L: count
                if (rc < 0)
                {
                    break;
                }

                // The DATAID is read into the scratch buffer only; no field of info receives it.
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), tmp, BUFF_SIZE);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_A(ref smsg, ref info.objspec);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_A(ref smsg, ref info.rcmd);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);                   //#of CPNAME---CPVAL
                if (rc < 0) break;

                info.count = rc;
                info.list = new TOBJ_PARA[info.count];

                // With no parameters the method is done and info.list stays an empty array.
                if (info.count == 0) break;

                for (int i = 0; i < info.count; i++ )
                {
                    info.list[i] = new TOBJ_PARA();

                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);            //list
                    if (rc < 0) break;

                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].name);    //Cname
                    if (rc < 0) break;

                    // The format of the next item is checked before reading it, since a list takes
                    // a different read path than a single item.
                    int format = smsg.next;                               //Cval

                    info.list[i].val_data.format = format;

                    if (format != HSMS.ICODE_L)
                    {
                        rc = HSMS.D_GetItem(ref smsg, format, tmp, BUFF_SIZE);  //data item
                        if (rc < 0) break;

                        // The return of D_GetItem is used as the element count of the value.
                        info.list[i].val_data.size = rc;
                        info.list[i].val_data.value = class_data_lib.PtrToFormatData(tmp, format, rc, 5547);

                        continue;
                    }

                    rc = HSMS.D_GetITEM_L(ref smsg);                //list:#of data item
                    if (rc < 0) break;

                    // After the list header a second peek picks the case: a non-list item means a
                    // list of plain items (case 1), a list means named sub-items (case 2).
                    if (smsg.next != format)
                    {
                        info.list[i].val_data.size = rc;

                        // An empty value list stops here with size 0, before any link fields are
                        // set.
                        if (rc == 0) continue;

                        info.list[i].val_data.link_case = 1;
                        info.list[i].val_data.link_size = rc;
                        info.list[i].val_data.link_count = rc;
                        info.list[i].val_data.link_list = new TDATA_ITEM[rc];
                        rc = TDATA_ITEM.decode_dataitem(ref smsg, tmp, BUFF_SIZE, info.list[i].val_data.link_list, info.list[i].val_data.link_size);
                        if (rc < 0) break;
                    }
                    else   //case 2
                    {
                        info.list[i].val_data.link_case = 2;
                        // In case 2 the count from the first list header is not stored; this
                        // second header gives the number of name/value pairs.
                        rc = HSMS.D_GetITEM_L(ref smsg);                   //list; #of link list
                        if (rc < 0) break;

                        int k = info.list[i].val_data.linkx_count = rc;
                       
                        info.list[i].val_data.linkx_list = new TOBJ_PARA[rc];

                        for (int n = 0; n < k; n++)
                        {
                            info.list[i].val_data.linkx_list[n] = new TOBJ_PARA();

                            rc = decode_ObjPara(ref smsg, tmp, ref info.list[i].val_data.linkx_list[n]);
                            if (rc < 0) break;
                            
                        }
                        if (rc < 0) break;
                    }
                    if (rc < 0) break;

                }

                break;
            }

            DSH_Malloc.FreeMemory(tmp);

            if (rc < 0)
            {
                info.clear();
                return -1;
            }
                     
            return 0;
        }

        /// <summary>
        /// Reads one L,2 named value into pinfo: an ASCII name and a single non-list item, using
        /// buff as scratch space. A list value is rejected with -1, so only one level of nesting is
        /// accepted here.
        /// </summary>
        public static int decode_ObjPara(ref DSHMSG smsg, IntPtr buff, ref TOBJ_PARA pinfo)
        {
            int rc;
            rc = HSMS.D_GetITEM_LX(ref smsg, 2);
            // Any nonzero result from this header read is treated as failure.
            if (rc != 0) return -1;

            rc = HSMS.D_GetITEM_A(ref smsg, ref pinfo.name);
            if (rc < 0) return -1;

            int format = pinfo.val_data.format = smsg.next;

            if (format == HSMS.ICODE_L)
            {
                return -1;
            }
            else
            {
                rc = HSMS.D_GetItem(ref smsg, format, buff, BUFF_SIZE);
                if (rc < 0) return -1;

                pinfo.val_data.size = rc;
                pinfo.val_data.value = class_data_lib.PtrToFormatData(buff, format, rc, 5548);
            }

            return 0;
        }

        /// <summary>
        /// Writes the S2F50 reply: L,2 holding the HCACK byte and a list of rejected parameters.
        /// </summary>
        public static int EncodeS2F50(ref DSHMSG smsg, TRCMD_ERR_INFO rsp_info)
        {
            int rc = 0;

            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 2, 50, 0, BUFF_SIZE);

                rc = HSMS.D_PutITEM_L(ref smsg, 2);                 //List: HCACK and error list
                if (rc < 0)
                {
                    break;
                }

                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                if (rc < 0) break;

                // Each entry writes the ASCII name and B acknowledge code directly after the list
                // header.
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rc = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].cp_name);
                    if (rc < 0) break;

                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0)
            {
                // On failure the message is released through HSMS_LIB.free_DSHMSG.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

       

        /// <summary>
        /// Writes the S2F49 command from info, taking its DATAID from HSMS_LIB.get_dataid(2) before
        /// the message is set up.
        /// </summary>
        public static int EncodeS2F49(ref DSHMSG smsg, TERCMD_INFO info)
        {
            int rc = 0;

            uint dataid = HSMS_LIB.get_dataid(2);

            while (true)
            {

                HSMS_LIB.setup_DSHMSG(ref smsg, 2, 49, 1, BUFF_SIZE);

                rc = HSMS.D_PutITEM_L(ref smsg, 4);           //DATAID & OBJSPEC & RCMD & L:count
                if (rc < 0)
                {
                    break;
                }

                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_A(ref smsg, info.objspec);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_A(ref smsg, info.rcmd);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (rc < 0) break;

                int i, n;
                TOBJ_PARA item;

                for (i = 0; i < info.count; i++)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);           //List:CPNAME & CPVAL
                    if (rc < 0) break;

                    rc = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);
                    if (rc < 0) break;

                    // link_case picks the value layout; any value other than 0, 1 or 2 writes no
                    // value item after the name.
                    switch (info.list[i].val_data.link_case)
                    {
                        case 0:
                            rc = HSMS.D_PutItem(ref smsg, info.list[i].val_data.format, info.list[i].val_data.value, info.list[i].val_data.size);
                            break;

                        // Case 1 writes link_count plain items, each with its own link_list format
                        // and size.
                        case 1:  //general data item
                            n = info.list[i].val_data.link_count;

                            rc = HSMS.D_PutITEM_L(ref smsg, n);
                            for (int j = 0; j < n; j++)
                            {
                                rc = HSMS.D_PutItem(ref smsg, info.list[i].val_data.link_list[j].format, info.list[i].val_data.link_list[j].value, info.list[i].val_data.link_list[j].size);
                                if (rc < 0) break;
                            }
                            break;

                        // Case 2 writes one L,2 per linkx_list entry: its name followed by its
                        // single value item.
                        case 2: 
                            n = info.list[i].val_data.linkx_count;
                            rc = HSMS.D_PutITEM_L(ref smsg, n);    //List:num of CPVAL-link-item

                            for (int j = 0; j < n; j++)
                            {
                                item = info.list[i].val_data.linkx_list[j];

                                rc = HSMS.D_PutITEM_L(ref smsg, 2);   //List: CPVAL-NAME & CPVAL-item
                                if (rc < 0) break;

                                rc = HSMS.D_PutITEM_A(ref smsg, item.name);
                                if (rc < 0) break;

                                rc = HSMS.D_PutItem(ref smsg, item.val_data.format, item.val_data.value, item.val_data.size);
                                if (rc < 0) break;
                            }
                            break;
                    }

                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Writes dinfo's link_list as a list, recursing for any element whose format is ICODE_L,
        /// so nested lists are written to any depth; a failure at any depth returns -1 through
        /// every level.
        /// </summary>
        public static int encode_link_data_value(ref DSHMSG smsg, TDATA_ITEM dinfo)
        {
            int rc;
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, dinfo.link_count);
                if(rc < 0)break;

                for (int i = 0; i < dinfo.link_count; i++)
                {
                    if (dinfo.link_list[i].format == HSMS.ICODE_L)
                    {
                        rc = encode_link_data_value(ref smsg, dinfo.link_list[i]);
                    }
                    else
                    {
                        rc = HSMS.D_PutItem(ref smsg, dinfo.link_list[i].format, dinfo.link_list[i].value, dinfo.link_list[i].size);
                    }

                    if (rc < 0) break;
                }

                break;
            }

            return rc < 0 ? -1 : 0;
        }

        /// <summary>
        /// Parses an S2F50 reply into rsp_info: HCACK byte, then a list of L,2 entries each holding
        /// a parameter name and its acknowledge code.
        /// </summary>
        public static int DecodeS2F50(ref DSHMSG smsg, ref TRCMD_ERR_INFO rsp_info)      //M  H<--E
        {
            int rc = 0;

            while (true)
            {

                HSMS.D_InitItemGet(ref smsg);
                rsp_info.clear();

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);   //List
                if (rc < 0) break;

                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                rsp_info.err_count = rc;
                rsp_info.err_list = new TCP_ACK_INFO[rc];

                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rsp_info.err_list[i] = new TCP_ACK_INFO();

                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (rc < 0) break;

                    rc = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].cp_name);
                    if (rc < 0) break;

                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
                    if (rc < 0) break;
                }

               break;
            }

            // On failure the entries read so far stay in rsp_info; only the return value signals
            // the error.
            return rc < 0 ? -1 : 0;
        }
    }

}
