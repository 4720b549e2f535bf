/*
 * Answers an S5F5 alarm list request. The requested alarm IDs are decoded and each is looked up in
 * EngAPI.M_AL. The code, ID and text of each found alarm are copied into an S5F6 list, which is
 * encoded and sent back under the same transaction ID.
 */
namespace CYVADOR
{
    public class S5F5_Proc
    {
        public static int S5F5_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = 0;                      //assume no error
            DSHMSG send_msg = new DSHMSG();
            int ret = 0;

            TAL_S5F5_INFO info = new TAL_S5F5_INFO();
            TAL_S5F6_LIST tlist = new TAL_S5F6_LIST();
            ret = class_S5F5.DecodeS5F5(ref smsg, ref info);
            if (ret < 0)
                error = 1;
            else
            {   //A2.4.3   - size limit S
                tlist.count = info.count;
                tlist.list = new TAL_S5F6_INFO[info.count];

                for (int i = 0; i < info.count; ++i)
                {
                    tlist.list[i] = new TAL_S5F6_INFO();
                    TAL_INFO list = EngAPI.M_AL.get_TAL_INFO(info.alid_list[i]);
                    // An ID with no alarm entry stops the loop and marks the whole reply as
                    // failed.
                    if (list == null)
                    {
                        error = 1;
                        break;
                    }
                    tlist.list[i].alcd = list.alcd;
                    tlist.list[i].alid = list.alid;
                    tlist.list[i].altx = list.altx;
                }//end for (int i = 0; i < info.count; ++i) {
            }//end if (ret < 0)

            // Any failure sends an empty list. For example, with IDs 10, 20 and 30 where 20 is
            // unknown, entry 0 is filled, the loop stops at index 1, and count becomes 0.
            if (error != 0)
                tlist.count = 0;
            //--- create reponse message and check action ---
            class_S5F5.EncodeS5F6(ref send_msg, tlist);
            ret = EngAPI.SendResponse(ref send_msg, (uint)trid);
            return ret;
        }//end function
    }//end S5F5_Proc
}
