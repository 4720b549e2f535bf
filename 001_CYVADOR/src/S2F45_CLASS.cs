/*
 * Decodes and encodes the SECS-II S2F45 variable limit attribute request and its S2F46
 * acknowledge, and applies a decoded request to the variable table. S2F45_r_proc calls
 * DecodeS2F45, which looks up each VID in class_V so that its limit values can be read in the
 * variable's own format. It then replaces the limit set of each listed variable, or clears the
 * limits of every EC, SV and DV variable when the VID list is empty. The first failure stops
 * processing and becomes the single error entry of the S2F46 reply built by EncodeS2F46.
 * EncodeS2F45 and DecodeS2F46 serve the other direction, building a request and reading its reply.
 */
using System;

namespace CYVADOR
{
    //********************************************************
    //
    //              class_S2F45
    //
    //********************************************************
    public class class_S2F45
    {
        /// <summary>
        /// Buffer size that EncodeS2F46 and EncodeS2F45 pass to setup_DSHMSG. It is static, so a
        /// value set through set_S2F45_MSG_size applies to every later message built by this class.
        /// </summary>
        private static int BUFF_SIZE = 32 * 1024;

        //************************************
        public static void set_S2F45_MSG_size(int buff_size)
        {
            class_S2F45.BUFF_SIZE = buff_size;
        }
        //************************************


        //------------------------------------		
        // Decode S2F45
        public static int DecodeS2F45(ref DSHMSG smsg, ref TLIMIT_LIST lmt_list)
        {
            int ret;
            uint vid = 0;
            int format = 0;

            // A caller's list is reused with its count reset, so on success vid_count always
            // describes this message. Each failure path calls clear() before it returns -1.
            if (lmt_list == null)
                lmt_list = new TLIMIT_LIST();
            else
                lmt_list.vid_count = 0;

            HSMS.D_InitItemGet(ref smsg);
            // Reads the outer list header with an expected count of 2, which holds DATAID followed
            // by the VID list.
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);  // {
            if (ret < 0)
            {
                lmt_list.clear();

                return -1;
            }

            // DATAID only goes into the local vid, which is reused nowhere; it is read to move
            // past it and is not stored in lmt_list.
            ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref vid, 1);  // DATAID
            if (ret < 0)
            {
                lmt_list.clear();

                return -1;
            }
            // VID List
            ret = HSMS.D_GetITEM_L(ref smsg);
            if (ret < 0)
            {
                lmt_list.clear();

                return -1;
            }
            lmt_list.vid_count = ret;
            // An empty VID list succeeds with vid_count 0 and no limit_list. S2F45_r_proc takes
            // that as the request to clear the limits of every variable.
            if (ret == 0) // VID List Is Empty ???
                return 0;

            // One slot per VID. Entries are created inside the loop, so after an early break the
            // later slots stay null until clear() runs.
            lmt_list.limit_list = new TLIMIT_INFO[ret];
            for (int i = 0; i < lmt_list.vid_count; i++)
            {
                lmt_list.limit_list[i] = new TLIMIT_INFO();

                ret = HSMS.D_GetITEM_LX(ref smsg, 2);  // {
                if (ret < 0)
                    break;

                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref lmt_list.limit_list[i].vid, 1);  // vid
                if (ret < 0)
                    break;

                // The VID must be known to class_V because its format decides how the upper and
                // lower limit items below are read. An unknown VID fails the whole decode.
                TV_INFO tv = class_V.get_TV_INFO(lmt_list.limit_list[i].vid);
                if (tv == null)
                {
                    ret = -1;
                    break;
                }
                // The format goes into a local so that the inner loop reads every limit value of
                // this VID in the variable's own format.
                format = lmt_list.limit_list[i].format = tv.format;
                lmt_list.limit_list[i].asize = tv.asize;

                ret = HSMS.D_GetITEM_L(ref smsg);  // limitid_count
                if (ret < 0)
                    break;
                lmt_list.limit_list[i].limitid_count = ret;
                // A VID with an empty limit ID list keeps limitid_count 0 and gets no array.
                // S2F45_r_proc then leaves that variable with its limits cleared.
                if (ret == 0) // LimitID List Is Empty ???
                    continue;

                lmt_list.limit_list[i].limitid_list = new TLIMIT_ID_INFO[ret];
                for (int j = 0; j < lmt_list.limit_list[i].limitid_count; j++)
                {
                    lmt_list.limit_list[i].limitid_list[j] = new TLIMIT_ID_INFO();

                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);  // {
                    if (ret < 0)
                        break;

                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref lmt_list.limit_list[i].limitid_list[j].limit_id, 1); // limitid
                    if (ret < 0)
                        break;

                    // Each limit ID is followed either by an empty list, meaning no limit values,
                    // or by a two-item list holding the upper and then the lower value. Any other
                    // count sets ret to -1 and fails the decode.
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    switch (ret)
                    {
                        case 0:    // no upper and lower
                            break;
                        case 2:    // upperdb lowerdb
                            break;
                        default:
                            ret = -1;
                            break;
                    }
                    if (ret < 0)
                        break;
                    // ret is 0 or 2 here. For 0, upperdb and lowerdb stay IntPtr.Zero, and
                    // EncodeS2F45 writes that case back as an empty list.
                    if (ret == 0) // no upper and lower ??
                        continue;

                    // upper limit
                    lmt_list.limit_list[i].limitid_list[j].upperdb = DSH_Malloc.AllocMem(8, 9200); // for 64-bit data type : I64, U64, F64
                    ret = HSMS.D_GetItem(ref smsg, format, lmt_list.limit_list[i].limitid_list[j].upperdb, 1);
                    if (ret < 0)
                        break;
                    // lower limit
                    lmt_list.limit_list[i].limitid_list[j].lowerdb = DSH_Malloc.AllocMem(8, 9201); // for 64-bit data type : I64, U64, F64
                    ret = HSMS.D_GetItem(ref smsg, format, lmt_list.limit_list[i].limitid_list[j].lowerdb, 1);
                    if (ret < 0)
                        break;
                }
                if (ret < 0)
                    break;
            }
            // Any break out of the nested loops arrives here with ret negative, so a partially
            // decoded list is cleared instead of being returned.
            if (ret < 0)
            {
                lmt_list.clear();

                return -1;
            }

            return 0;
        }

        //------------------------------------		
        // Encode S2F46
        public static int EncodeS2F46(ref DSHMSG smsg, TLIMIT_ERR_LIST list)
        {
            int ret;

            // Sets smsg up as stream 2, function 46 with BUFF_SIZE. The do/while(false) below lets
            // any failing put jump straight to the single cleanup after the loop.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 46, 0, BUFF_SIZE);

            do
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 2);  // {L,2
                if (ret < 0)
                    break;

                // VLAACK comes first, then one three-item entry per error. With err_count 0 the
                // reply holds only the ack and an empty list.
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.vlaack, 1);  // vlaack
                if (ret < 0)
                    break;

                // Put LVACK List
                ret = HSMS.D_PutITEM_L(ref smsg, list.err_count);  // <L n>
                if (ret < 0)
                    break;

                // Put LIMIT_INFO
                for (int i = 0; i < list.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);  // {L,3
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.limit_list[i].vid, 1);  // vid
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].lvack, 1);  // lvack
                    if (ret < 0)
                        break;

                    // limit list error: each limit ID and ack pair goes flat in the list (one pair: L,2),
                    // as DecodeS2F46 reads it
                    ret = HSMS.D_PutITEM_L(ref smsg, 2 * list.limit_list[i].lmt_count);  // <L n>
                    if (ret < 0)
                        break;
                    // With no pairs, the empty list already written completes this entry.
                    if (list.limit_list[i].lmt_count == 0)
                        continue;

                    for (int j = 0; j < list.limit_list[i].lmt_count; j++)
                    {
                        ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limit_id[j], 1);  // limitid
                        if (ret < 0)
                            break;

                        ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitack[j], 1);  // limitack
                        if (ret < 0)
                            break;
                    }
                    if (ret < 0)
                        break;
                }
            } while (false);

            // On any put failure smsg.buffer is freed here, so a caller that receives -1 must not
            // send smsg or reuse its buffer.
            if (ret < 0)
            {   // Sending Fail => Free Malloc Memory
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        //------------------------------------		
        // Encode S2F45
        public static int EncodeS2F45(ref DSHMSG smsg, TLIMIT_LIST list)
        {
            uint dataid = HSMS_LIB.get_dataid(2); // dataid = 0SRRRFF (S2F45-ED Function Report Format : S=(reserved 2 bit) RRR=002 FF=00)
            int vid_format = HSMS_LIB.get_VID_format();
            int ret = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 45, 1, BUFF_SIZE);

            do
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 2);  // {L,2
                if (ret < 0)
                    break;

                ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);  // dataid
                if (ret < 0)
                    break;

                // Put LIMIT_INFO List
                ret = HSMS.D_PutITEM_L(ref smsg, list.vid_count);  // <{L,...}>
                if (ret < 0)
                    break;

                TV_INFO vinfo;
                for (int i = 0; i < list.vid_count; i++)
                {
                    // put Limit ID list
                    vinfo = class_V.get_TV_INFO(list.limit_list[i].vid);
                    if (vinfo == null)
                    {
                        ret = -1;
                        break;
                    }

                    ret = HSMS.D_PutITEM_L(ref smsg, 2);  // {L,2
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutItem(ref smsg, vid_format, ref list.limit_list[i].vid, 1);  // vid
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutITEM_L(ref smsg, list.limit_list[i].limitid_count);  // {L,...} <{L,2}
                    if (ret < 0)
                        break;

                    for (int k = 0; k < list.limit_list[i].limitid_count; k++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);  // {L,2
                        if (ret < 0)
                            break;

                        ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitid_list[k].limit_id, 1);  // limitid
                        if (ret < 0)
                            break;

                        // A limit ID whose upperdb is IntPtr.Zero is written as an empty list,
                        // which matches the L,0 case that DecodeS2F45 accepts. Otherwise the upper
                        // and then the lower value are written in the variable's format.
                        if (list.limit_list[i].limitid_list[k].upperdb == IntPtr.Zero)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 0);
                        }
                        else
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 2);
                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, list.limit_list[i].limitid_list[k].upperdb, 1);
                            if (ret < 0)
                                break;

                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, list.limit_list[i].limitid_list[k].lowerdb, 1);
                            if (ret < 0)
                                break;
                        }
                    }
                    if (ret < 0)
                        break;
                }
            } while (false);

            // On failure the partly built buffer is freed before -1 is returned, as in
            // EncodeS2F46.
            if (ret < 0)
            {   // Sending Fail => Free Malloc Memory
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        //------------------------------------		
        // Decode S2F46
        public static int DecodeS2F46(ref DSHMSG smsg, ref TLIMIT_ERR_LIST list)
        {
            int ret;
            int vid_format = HSMS_LIB.get_VID_format();

            // Cleared first so that nothing from an earlier message remains in list before the new
            // fields are read.
            list.clear();

            HSMS.D_InitItemGet(ref smsg);
            do
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);  // {
                if (ret < 0)
                    break;

                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.vlaack, 1);  // vlaack
                if (ret < 0)
                    break;

                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                    break;
                list.err_count = ret;

                // Entries are created inside the loop, so after a break the later slots remain
                // null.
                list.limit_list = new TLIMIT_ERR_INFO[ret];
                for (int i = 0; i < list.err_count; i++)
                {
                    list.limit_list[i] = new TLIMIT_ERR_INFO();

                    ret = HSMS.D_GetITEM_LX(ref smsg, 3);  // {
                    if (ret < 0)
                        break;

                    ret = HSMS.D_GetItem(ref smsg, vid_format, ref list.limit_list[i].vid, 1);  // vid
                    if (ret < 0)
                        break;

                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].lvack, 1);  // lvack
                    if (ret < 0)
                        break;

                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret < 0)
                        break;
                    // Worked example: an L,2 gives lmt_count 1 and one limit ID and ack are read;
                    // an L,0 gives 0 and the entry gets no limit_id or limitack array.
                    list.limit_list[i].lmt_count = ret / 2;
                    // An L,2 holds the one limit ID and ack of the VID (lmt_count 1); L,0 holds none.
                    if (ret == 2)
                    {
                        list.limit_list[i].limit_id = new int[1];
                        list.limit_list[i].limitack = new int[1];

                        ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limit_id[0], 1);  // limit_id
                        if (ret < 0)
                            break;

                        ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitack[0], 1);  // limitack
                        if (ret < 0)
                            break;
                    }
                    if (ret < 0)
                        break;
                }
            } while (false);

            // Unlike DecodeS2F45, this path returns -1 without clearing, so list may still hold
            // the entries read before the failure.
            if (ret < 0)
                return -1;

            return 0;
        }
    }

    //********************************************************
    //
    //              S2F45_Proc
    //
    //********************************************************
    public class S2F45_Proc
    {
        //		Variable Data Limit Attribute Definition	//
        //		            Variable Limit Request		    //
        public static int S2F45_r_proc(ref DSHMSG smsg, int trid)
        {
            int vla = 0;
            DSHMSG rsp_smsg = new DSHMSG();
            int ret = 0;
            TLIMIT_LIST lmt_list = new TLIMIT_LIST();
            TLIMIT_ERR_LIST lmt_err = new TLIMIT_ERR_LIST();
            TLIMIT_INFO lmt_info = new TLIMIT_INFO();
            // err_vid and lack fill the single error entry of S2F46. err_vid is set to each VID
            // before that VID is checked, so on failure it names the VID that failed.
            uint err_vid = 0xFFFFFFFF;
            int lack = 1;

            ret = class_S2F45.DecodeS2F45(ref smsg, ref lmt_list);
            // On a decode failure no VID was reached. The reply carries VLAACK 1 and one error
            // entry with the initial VID 0xFFFFFFFF and LVACK 1.
            if (ret < 0) // Decode S2F45 Message Fail ?
            {
                vla = 1;
                lmt_err.vlaack = vla;
            }
            else
            {
                // For All VID
                if (lmt_list.vid_count == 0)
                {	// Clear All VID Limit Attribute
                    clear_all_vid_limit();
                }
                else
                {	// Check VID
                    TV_INFO tv;
                    // Worked example: a request for VIDs A, B and C where B has a list format. A's
                    // limits are replaced, B gets lack 2, C is never touched, and the reply names
                    // B. A stays changed.
                    for (int i = 0; i < lmt_list.vid_count; i++)
                    {
                        err_vid = lmt_list.limit_list[i].vid;

                        tv = class_V.get_TV_INFO(err_vid);
                        if (tv == null)
                        {
                            vla = 1;
                            lack = 1;
                            break;
                        }
                        // The lack codes are 1 for an unknown VID, 2 for a format that cannot
                        // carry limits and 4 for a failed add_limitid.
                        ret = check_limit_v_format(tv.format);
                        if (ret < 0)
                        {
                            vla = 1;
                            lack = 2;
                            break; // failed
                        }

                        // The variable's old limits are cleared before the new ones are added. A
                        // VID sent with no limit IDs therefore ends up with none, and if
                        // add_limitid fails partway the entries added before it remain.
                        tv.limit.clear();
                        for (int j = 0; j < lmt_list.limit_list[i].limitid_count; j++)
                        {
                            TLIMIT_ID_INFO lmtid = lmt_list.limit_list[i].limitid_list[j];
                            ret = tv.limit.add_limitid(lmtid.limit_id, lmtid.upperdb, lmtid.lowerdb);
                            if (ret < 0)
                            {
                                vla = 1;
                                lack = 4;
                                break; // failed
                            }
                        }
                        if (vla != 0)
                            break; // failed
                    }
                }

                // Write MSG To RMSG
                lmt_err.vlaack = vla;
            }

            if (vla != 0)
            {
                lmt_err.err_count = 1;
                lmt_err.limit_list = new TLIMIT_ERR_INFO[1];
                lmt_err.limit_list[0] = new TLIMIT_ERR_INFO();
                lmt_err.limit_list[0].vid = err_vid;
                lmt_err.limit_list[0].lvack = lack;
            }

            // The reply is sent only if encoding succeeded. On failure EncodeS2F46 has already
            // freed the buffer, and -1 is returned.
            ret = class_S2F45.EncodeS2F46(ref rsp_smsg, lmt_err);

            // Send Response Message (S2F46)
            if (ret >= 0)
                ret = EngAPI.SendResponse(ref rsp_smsg, (uint)trid);

            lmt_info.Dispose();
            lmt_err.clear();

            return ret;
        }

        //
        //**************************************************
        //  Clear All VID Limit Attribute
        public static void clear_all_vid_limit()
        {
            // Runs the same pass over the EC, SV and DV tables. Each id array has max_count slots,
            // every slot is looked up, and a slot whose lookup returns null is skipped.
            uint[] id_list = new uint[EngAPI.M_EC.max_count];
            EngAPI.M_EC.get_id_list(id_list, EngAPI.M_EC.max_count);
            for (int i = 0; i < EngAPI.M_EC.max_count; i++)  // Clear-ECID Limit Attribute
            {
                TV_INFO tv = EngAPI.M_EC.get_TV_INFO(id_list[i]);
                if (tv != null)
                    tv.limit.clear();
            }

            id_list = new uint[EngAPI.M_SV.max_count];
            EngAPI.M_SV.get_id_list(id_list, EngAPI.M_SV.max_count);
            for (int i = 0; i < EngAPI.M_SV.max_count; i++)  // Clear-SVID Limit Attribute
            {
                TV_INFO tv = EngAPI.M_SV.get_TV_INFO(id_list[i]);
                if (tv != null)
                    tv.limit.clear();
            }

            id_list = new uint[EngAPI.M_DV.max_count];
            EngAPI.M_DV.get_id_list(id_list, EngAPI.M_DV.max_count);
            for (int i = 0; i < EngAPI.M_DV.max_count; i++)  // Clear-DVID Limit Attribute
            {
                TV_INFO tv = EngAPI.M_DV.get_TV_INFO(id_list[i]);
                if (tv != null)
                    tv.limit.clear();
            }
        }

        //-------------------------------------------------		
        // Check Variable Data Limit Set Format
        private static int check_limit_v_format(int format)
        {

            // Rejects list, ASCII, ICODE_J and boolean variables; any other format passes and may
            // carry limits.
            switch (format)
            {
                case HSMS.ICODE_L:
                case HSMS.ICODE_A:
                    return -1; // Failed
                default:
                    if (format == HSMS.ICODE_J || format == HSMS.ICODE_BOOLEAN)
                        return -1; // Failed
                    break;
            }

            return 0; // Scusses
        }
    }
}
