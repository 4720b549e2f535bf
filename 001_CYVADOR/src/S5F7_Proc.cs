/*
 * Answers an S5F7 request by walking every alarm ID known to EngAPI.M_AL. The code, ID and text of
 * each alarm whose enabled flag equals 1 are copied into a list, which is sent as S5F8 under the
 * request's transaction ID.
 */
using System;

namespace CYVADOR
{
    //USE transaction library
    public class S5F7_Proc
    {
        public static int S5F7_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG send_msg = new DSHMSG();
            TAL_S5F6_LIST info = new TAL_S5F6_LIST();

            TAL_INFO item;
            uint[] id_list = new uint[EngAPI.M_AL.max_count];
            // total is the number of IDs that get_id_list filled into the buffer, which holds up
            // to max_count entries.
            int total = EngAPI.M_AL.get_id_list(id_list, EngAPI.M_AL.max_count);
            for (int i = 0; i < total; ++i)
            {
                item = EngAPI.M_AL.get_TAL_INFO(id_list[i]);
                // IDs with no alarm entry are skipped without affecting the reply.
                if (item != null)
                {
                    if (item.enabled == 1)
                    {    //only enabled alarms are listed
                        if (info.count == 0)                   //emptry is one pot array
                            info.list = new TAL_S5F6_INFO[1];
                        // The list grows by one slot per enabled alarm, so three enabled alarms
                        // give lengths 1, 2 and 3, with count tracking the next free index.
                        Array.Resize(ref info.list, info.count + 1);
                        info.list[info.count] = new TAL_S5F6_INFO();
                        info.list[info.count].alcd = item.alcd;
                        info.list[info.count].alid = item.alid;
                        info.list[info.count].altx = item.altx;
                        info.count = info.count + 1;
                    }
                }
            }   //for (int i = 0; i < total; ++i) {
            class_S5F7.EncodeS5F8(ref send_msg, info);
            int ret = EngAPI.SendResponse(ref send_msg, (uint)trid);
            return ret;
        }//end function
    }//end S5F7_Proc
}
