/*
 * Defines limit attributes for variables. Each VID in the decoded request is checked, its limits
 * are rebuilt from the requested limit IDs and bounds, and the result is stored back through
 * class_V. An empty VID list instead clears limits on every ID listed by EngAPI.M_EC, M_SV and
 * M_DV. Processing stops at the first failing VID, so earlier VIDs keep their new limits, and the
 * S2F46 reply then carries one error entry naming the VID and the reason.
 */
using System;
using CYVADOR;

namespace PrinoRix
{
    class s2f45_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S2F45: Define Variable Limit Attribute
        //------------------------------------------------------------------
        public static void s2f45(uint trid, ref DSHMSG smsg)
        {
            OutLog("s2f45 : Define Variable Limit Attribute");
            int lacd = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TV_INFO vid_info = new TV_INFO();
            TLIMIT_LIST limit_list = new TLIMIT_LIST();
            TLIMIT_ERR_LIST limit_err_list = new TLIMIT_ERR_LIST();
            TLIMIT_INFO limit_info = new TLIMIT_INFO();
            // err_vid starts at uint.MaxValue, and that is the VID reported when decoding fails
            // before any VID is read.
            uint err_vid = uint.MaxValue;
            // lvack starts at 1, the code reported for a decode failure, a missing VID or a
            // nonzero formAckSet value. A format that takes no limits gives 2, and a rejected
            // limit ID gives 4.
            int lvack = 1;
           
            sts = class_S2F45.DecodeS2F45(ref smsg, ref limit_list);	//*** Decode S2F45 ***
            if (sts < 0)
            {
                OutLog("  !! S2F45 decode error");
                lacd = 1;
            }
            else
            {
                disp_limit_info.disp_TLIMIT_LIST(limit_list);

                // A request with zero VIDs clears all limits, and after that only the formAckSet
                // value can refuse it.
                if (limit_list.vid_count == 0) //** Clear All VID Limit
                {
                    clear_all_vid_limit();
                }
                else
                {
                    for (int i = 0; i < limit_list.vid_count; i++)
                    {
                        err_vid = limit_list.limit_list[i].vid;

                        // VID가 정의되어 있는지 ?????
                        sts = class_V.get(err_vid, ref vid_info);
                        if (sts < 0)
                        {
                            lacd = 1; //** no VID
                            lvack = 1;
                            break;
                        }


                        //*** VID format does not support limits, return error
                        sts = check_limit_v_format(vid_info.format);
                        if (sts < 0)
                        {
                            lacd = 1;
                            lvack = 2;
                            break;
                        }
                        // Existing limits for this VID are dropped so the request replaces them;
                        // a new limit object takes this VID's format for the bounds.
                        vid_info.limit = new TLIMIT_INFO(err_vid);

                        // Each limit ID is added with its upperdb and lowerdb values. The first
                        // rejection stops this loop with lvack 4 and skips class_V.set for this
                        // VID.
                        for (int j = 0; j < limit_list.limit_list[i].limitid_count; j++)
                        {
                            TLIMIT_ID_INFO iinfo = limit_list.limit_list[i].limitid_list[j];

                            sts = vid_info.limit.add_limitid(iinfo.limit_id, iinfo.upperdb, iinfo.lowerdb);
                            if (sts < 0)
                            {
                                iinfo.Dispose();
                                lacd = 1;
                                lvack = 4;
                                break;
                            }
                        }
                        // The inner break leaves only the limit ID loop, so this check is what
                        // also ends the VID loop.
                        if (lacd != 0) break;
                        lacd = class_V.set(err_vid, vid_info);
                    }
                }
                vid_info.Dispose();
                //**** TEST Intensional Error *****
                if (lacd == 0) lacd = formAckSet.get_ack_data(formAckSet.ACK_S2F45);

                limit_err_list.vlaack = lacd;
            }
            // Any failure, including a nonzero formAckSet value, yields exactly one error entry,
            // holding the last VID handled and the current lvack.
            if (lacd != 0)
            {
                limit_err_list.err_count = 1;
                limit_err_list.limit_list = new TLIMIT_ERR_INFO[1];
                limit_err_list.limit_list[0] = new TLIMIT_ERR_INFO();

                limit_err_list.limit_list[0].vid = err_vid;
                limit_err_list.limit_list[0].lvack = lvack;
                
            }

            disp_limit_info.disp_TLIMIT_ERR_LIST(limit_err_list);
            //*** ENCODE S2F46 ***
            class_S2F45.EncodeS2F46(ref rmsg, limit_err_list);

            sts = EngAPI.SendResponse(ref rmsg, trid);
            limit_list.Dispose();
            limit_err_list.clear();
        }

        //------------------------------------------------------------------
        public static void clear_all_vid_limit()
        {
            // Each of the three ID tables is read into an array sized by its max_count, and
            // del_limit_info is called on every slot of that array up to max_count.
            uint[] id_list = new uint[EngAPI.M_EC.max_count];
            EngAPI.M_EC.get_id_list(id_list, EngAPI.M_EC.max_count);
            for (int i = 0; i < EngAPI.M_EC.max_count; i++)
            {
                class_V.del_limit_info(id_list[i]);
            }

            id_list = new uint[EngAPI.M_SV.max_count];
            EngAPI.M_SV.get_id_list(id_list, EngAPI.M_SV.max_count);
            for (int i = 0; i < EngAPI.M_SV.max_count; i++)
            {
                class_V.del_limit_info(id_list[i]);
            }

            id_list = new uint[EngAPI.M_DV.max_count];
            EngAPI.M_DV.get_id_list(id_list, EngAPI.M_DV.max_count);
            for (int i = 0; i < EngAPI.M_DV.max_count; i++)
            {
                class_V.del_limit_info(id_list[i]);
            }

        }
        //------------------------------------------------------------------
        //----- Check V format.
        //------------------------------------------------------------------
        static int check_limit_v_format(int format)
        {
            // The ICODE_L, ICODE_A, ICODE_J and ICODE_BOOLEAN formats return -1, meaning they take
            // no limits; every other format returns 0.
            if ((format == HSMS.ICODE_L) || (format == HSMS.ICODE_A)
                    || (format == HSMS.ICODE_J) || (format == HSMS.ICODE_BOOLEAN))
            {
                return -1;
            }

            return 0;
        }
    }
}
