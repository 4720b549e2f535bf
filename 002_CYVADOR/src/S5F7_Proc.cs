/*
 * Answers an S5F7 with an S5F8 listing every enabled alarm in the table, in the order get_id_list
 * returns them.
 */
namespace CYVADOR
{
    using PRILAVEL_COM_LIB_HSMS;

    public class S5F7_Proc
    {
        public static int S5F7_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp_msg = new DSHMSG();
            TAL_S5F6_LIST list = new TAL_S5F6_LIST();
            TAL_INFO info;
            uint[] ids = new uint[EngAPI.M_AL.max_count];
            // count is how many ids get_id_list filled in, at most max_count; ids with no table
            // entry are skipped.
            int count = EngAPI.M_AL.get_id_list(ids, EngAPI.M_AL.max_count);
            for (int i = 0; i < count; i++)
            {
                info = EngAPI.M_AL.get_TAL_INFO((uint)ids[i]);
                if (info == null)
                {
                    continue;
                }
                if (info.enabled == 1)
                {
                    // The array grows by one per enabled alarm, so its length equals list.count;
                    // with none enabled, list.list stays as created and an empty list is sent.
                    if (list.count == 0)
                        list.list = new TAL_S5F6_INFO[1];
                    System.Array.Resize(ref list.list, list.count + 1);
                    list.list[list.count] = new TAL_S5F6_INFO();
                    list.list[list.count].alcd = info.alcd;
                    list.list[list.count].alid = info.alid;
                    list.list[list.count].altx = info.altx;
                    list.count++;
                }
            }
            class_S5F7.EncodeS5F8(ref rsp_msg, list);
            int ret = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return ret;
        }
    }
}
