/*
 * Handles the S2F47 variable limit attribute request and builds its S2F48 reply. S2F47_r_proc
 * calls DecodeS2F47, which uses class_V.get_limit_vid_list when the request's VID list is empty.
 * EncodeS2F48 then writes each VID's units, minimum, maximum and stored limit IDs, with upper and
 * lower values in the variable's format. If encoding fails, the reply is rebuilt with an empty
 * list so that an S2F48 is still sent. EncodeS2F47 and DecodeS2F48 build the request and parse its
 * reply. The shared BUFF_SIZE sizes both encoders and the temporary value buffer of the decoder.
 */
using System;

namespace CYVADOR
{
    //********************************************************
    //
    //              class_S2F47
    //
    //********************************************************
    public class class_S2F47
    {
        /// <summary>
        /// Sizes the buffers of both encoders and the temporary value buffer of DecodeS2F48, so a
        /// change through set_S2F47_MSG_size affects all three.
        /// </summary>
        private static int BUFF_SIZE = 16 * 1024;

        //************************************
        public static void set_S2F47_MSG_size(int buff_size)
        {
            class_S2F47.BUFF_SIZE = buff_size;
        }
        //************************************


        //------------------------------------		
        // Decode S2F47
        public static int DecodeS2F47(ref DSHMSG smsg, ref TVID_LIST vid_list)
        {
            int ret;

            if (vid_list == null)
                vid_list = new TVID_LIST();
            else
                vid_list.count = 0;

            HSMS.D_InitItemGet(ref smsg);
            // The while(true) runs only once; each break leads to the shared ret check below it.
            while (true)
            {
                // VID List
                ret = HSMS.D_GetITEM_L(ref smsg);  // <L n> / <L 0>
                if (ret < 0)
                    break;
                vid_list.count = ret;
                // A non-empty list is read and returned as sent. Only an empty list falls through
                // to the all-VID lookup.
                if (ret > 0)
                {
                    vid_list.id_list = new uint[ret];

                    for (int i = 0; i < vid_list.count; i++)
                    {
                        // Each VID is read with the VID format, and EncodeS2F48 writes it back
                        // with the same format.
                        ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref vid_list.id_list[i], 1); // VID List
                        if (ret < 0)
                            break;
                    }
                    if (ret < 0)
                        break;

                    break;
                }
                // Get All VID List
                vid_list.count = class_V.get_limit_vid_list(ref vid_list);
                break;
            }
            if (ret < 0)
                return -1;

            return 0;
        }

        //------------------------------------		
        // Encode S2F48
        public static int EncodeS2F48(ref DSHMSG smsg, TVID_LIST vid_list)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 48, 0, BUFF_SIZE);

            // A count of 0 writes only an empty list. That is the fallback reply S2F47_r_proc
            // sends when decoding or encoding fails.
            int ret = HSMS.D_PutITEM_L(ref smsg, vid_list.count);    // <L n>
            if (ret >= 0)
            {
                TV_INFO vinfo;
                for (int i = 0; i < vid_list.count; i++)
                {
                    vinfo = class_V.get_TV_INFO(vid_list.id_list[i]);
                    // An unknown VID stops encoding and the method returns -1.
                    if (vinfo == null)
                    {
                        ret = -1;
                        break;
                    }
                    // put Limit ID list
                    ret = HSMS.D_PutITEM_L(ref smsg, 2); // <L 2
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref vid_list.id_list[i], 1);  // vid
                    if (ret < 0)
                        break;

                    // A variable with no limit object or no limit IDs gets an empty list after its
                    // VID instead of the four-item block.
                    if (vinfo.limit == null || vinfo.limit.limitid_count == 0)// no limit defined
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 0);      // <L 0>
                        if (ret < 0)
                            break;
                        continue;
                    }
                    ret = HSMS.D_PutITEM_L(ref smsg, 4);      // <L 4>
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutITEM_A(ref smsg, vinfo.units);  // units
                    if (ret < 0)
                        break;

                    // A missing minimum or maximum is written as a zero-length item of the
                    // variable's format rather than left out, so the four-item shape holds.
                    if (vinfo.min == IntPtr.Zero) // Null type
                        ret = HSMS.D_PutItem(ref smsg, vinfo.format, IntPtr.Zero, 0);  // minimum
                    else
                        ret = HSMS.D_PutItem(ref smsg, vinfo.format, vinfo.min, 1);  // minimum
                    if (ret < 0)
                        break;

                    if (vinfo.max == IntPtr.Zero) // Null type
                        ret = HSMS.D_PutItem(ref smsg, vinfo.format, IntPtr.Zero, 0);  // maximum
                    else
                        ret = HSMS.D_PutItem(ref smsg, vinfo.format, vinfo.max, 1);  // maximum
                    if (ret < 0)
                        break;

                    ret = HSMS.D_PutITEM_L(ref smsg, vinfo.limit.limitid_count);      // <L vinfo.limit.limitid_count >
                    if (ret < 0)
                        break;

                    for (int k = 0; k < vinfo.limit.limitid_count; k++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 3);  // {L,3
                        if (ret < 0)
                            break;

                        ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref vinfo.limit.limitid_list[k].limit_id, 1);  // limitid
                        if (ret < 0)
                            break;

                        // Upper and lower values follow the same rule: IntPtr.Zero becomes a
                        // zero-length item, which keeps every limit entry at three items.
                        if (vinfo.limit.limitid_list[k].upperdb == IntPtr.Zero) // Null type
                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, IntPtr.Zero, 0);  // upper limit
                        else
                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, vinfo.limit.limitid_list[k].upperdb, 1);  // upper limit
                        if (ret < 0)
                            break;

                        if (vinfo.limit.limitid_list[k].lowerdb == IntPtr.Zero) // Null type
                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, IntPtr.Zero, 0);  // lower limit
                        else
                            ret = HSMS.D_PutItem(ref smsg, vinfo.format, vinfo.limit.limitid_list[k].lowerdb, 1);  // lower limit
                        if (ret < 0)
                            break;
                    }
                    if (ret < 0)
                        break;
                }
            }

            // The buffer is freed on failure, so S2F47_r_proc can build its fallback reply with a
            // fresh setup_DSHMSG.
            if (ret < 0)
            {   // Encoding Fail => Free Malloc Memory
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        //------------------------------------		
        // Encode S2F47
        public static int EncodeS2F47(ref DSHMSG smsg, TVID_LIST vid_list)
        {
            int ret = 0;
            int vid_format = HSMS_LIB.get_VID_format();

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 47, 1, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, vid_list.count);  //  <L n>
            if (ret >= 0)
            {
                for (int i = 0; i < vid_list.count; i++)
                {
                    // VIDs are written in the configured VID format, which is the format
                    // DecodeS2F47 reads them with.
                    ret = HSMS.D_PutItem(ref smsg, vid_format, ref vid_list.id_list[i], 1);  // vid
                    if (ret < 0)
                        break;
                }
            }

            if (ret < 0)
            {   // Sending Fail => Free Malloc Memory
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        //------------------------------------		
        // Decode S2F48
        public static int DecodeS2F48(ref DSHMSG smsg, ref TLIMIT_RSP_LIST rsp_list)
        {
            int ret = 0;
            rsp_list.clear();

            int vid_format = HSMS_LIB.get_VID_format();

            HSMS.D_InitItemGet(ref smsg);

            TV_INFO vinfo;
            IntPtr temp;
            // One temporary buffer of BUFF_SIZE bytes receives every minimum, maximum, upper and
            // lower value. Each value goes through PtrToFormatData before the next read reuses the
            // buffer.
            temp = DSH_Malloc.AllocMem(BUFF_SIZE, 2550); // for temp array
            ret = HSMS.D_GetITEM_L(ref smsg);  // <L n>
            if (ret >= 0) // Get List count ?
            {
                rsp_list.vid_count = ret;
                rsp_list.limit_list = new TLIMIT_RSP_INFO[ret];

                for (int i = 0; i < rsp_list.vid_count; i++)
                {
                    rsp_list.limit_list[i] = new TLIMIT_RSP_INFO();

                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);  // {L,2
                    if (ret < 0)
                        break;

                    ret = HSMS.D_GetItem(ref smsg, vid_format, ref rsp_list.limit_list[i].vid, 1);  // vid
                    if (ret < 0)
                        break;

                    // The variable's format, taken from class_V, is needed to read its values, so
                    // a VID unknown here fails the whole decode.
                    vinfo = class_V.get_TV_INFO(rsp_list.limit_list[i].vid);
                    if (vinfo == null)
                    {
                        ret = -1;
                        break;
                    }
                    rsp_list.limit_list[i].format = vinfo.format;

                    ret = HSMS.D_GetITEM_L(ref smsg);  // limitid_count
                    if (ret < 0)
                        break;
                    // This first count is the body's item count, 0 or 4. Case 4 overwrites it with
                    // the number of limit IDs, so the 0 case leaves limitid_count at 0.
                    rsp_list.limit_list[i].limitid_count = ret;

                    switch (ret)
                    {
                        case 0:         // no units and limit list
                            break;
                        case 4:         // {L,4
                            // Get Min and Max
                            ret = HSMS.D_GetITEM_A(ref smsg, ref rsp_list.limit_list[i].units);
                            if (ret < 0)
                                break;

                            ret = HSMS.D_GetItem(ref smsg, vinfo.format, temp, 1);  // Minimum
                            if (ret < 0)
                                break;
                            rsp_list.limit_list[i].limit_min = class_data_lib.PtrToFormatData(temp, vinfo.format, ret, 2551);

                            ret = HSMS.D_GetItem(ref smsg, vinfo.format, temp, 1);  // Maximum
                            if (ret < 0)
                                break;
                            rsp_list.limit_list[i].limit_max = class_data_lib.PtrToFormatData(temp, vinfo.format, ret, 2552);

                            // Limit ID List
                            ret = HSMS.D_GetITEM_L(ref smsg);  // <L n>
                            if (ret < 0)
                                break;
                            rsp_list.limit_list[i].limitid_count = ret;
                            rsp_list.limit_list[i].limitid_list = new TLIMIT_ID_INFO[ret];

                            for (int k = 0; k < rsp_list.limit_list[i].limitid_count; k++)
                            {
                                rsp_list.limit_list[i].limitid_list[k] = new TLIMIT_ID_INFO();

                                ret = HSMS.D_GetITEM_LX(ref smsg, 3);  // {L,3
                                if (ret < 0)
                                    break;

                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_list.limit_list[i].limitid_list[k].limit_id, 1);  // limit_id
                                if (ret < 0)
                                    break;

                                ret = HSMS.D_GetItem(ref smsg, vinfo.format, temp, 1);  // Upper numeric limit value
                                if (ret < 0)
                                    break;
                                rsp_list.limit_list[i].limitid_list[k].upperdb = class_data_lib.PtrToFormatData(temp, vinfo.format, ret, 2553);

                                ret = HSMS.D_GetItem(ref smsg, vinfo.format, temp, 1);  // Lower numeric limit value
                                if (ret < 0)
                                    break;
                                rsp_list.limit_list[i].limitid_list[k].lowerdb = class_data_lib.PtrToFormatData(temp, vinfo.format, ret, 2554);
                            }
                            if (ret < 0)
                                break;

                            break;
                        default:
                            ret = -1;
                            break;
                    }
                    if (ret < 0)
                        break;
                }
            }
            // The temporary buffer is freed before ret is checked, so both the success path and
            // the failure path release it. On failure rsp_list is cleared.
            DSH_Malloc.FreeMemory(temp);
            if (ret < 0)
            {
                rsp_list.clear();

                return -1;
            }

            return 0;
        }
    }

    //********************************************************
    //
    //              S2F47_Proc
    //
    //********************************************************
    public class S2F47_Proc
    {
        //		Variable Data Limit Attribute Definition	//
        //		            Variable Limit Request		    //                
        public static int S2F47_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp_smsg = new DSHMSG();
            int ret = 0;
            TVID_LIST vid_list = new TVID_LIST();

            ret = class_S2F47.DecodeS2F47(ref smsg, ref vid_list);
            if (ret < 0) // Decode S2F47 Message fail ?
            {
                // After a decode failure the count is set to 0, so the reply is an empty list.
                vid_list.count = 0;
            }

            // Write MSG To RMSG
            ret = class_S2F47.EncodeS2F48(ref rsp_smsg, vid_list);
            // If encoding fails, for example on a VID that class_V does not know, the reply is
            // rebuilt with count 0 so that an S2F48 is still sent. Only the result of SendResponse
            // is returned.
            if (ret < 0) // Encode S2F48 Message fail ?
            {
                vid_list.count = 0;
                ret = class_S2F47.EncodeS2F48(ref rsp_smsg, vid_list);
            }

            // Send Response Message (S2F48)
            ret = EngAPI.SendResponse(ref rsp_smsg, (uint)trid);

            return ret;
        }
    }
}
