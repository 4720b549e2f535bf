/*
 * Answers an S5F5 with an S5F6 listing code, id and text for each alarm id that
 * class_S5F5.DecodeS5F5 returns, or for every alarm when the request names none.
 */
namespace CYVADOR
{
    using PRILAVEL_COM_LIB_HSMS;
    
    public class S5F5_Proc
    {
        public static int S5F5_r_proc(ref DSHMSG smsg, int trid)
        {
            int end_status = 0;
            DSHMSG rsp_msg = new DSHMSG();
            int ret = 0;
            TAL_S5F5_INFO info = new TAL_S5F5_INFO();
            TAL_S5F6_LIST list = new TAL_S5F6_LIST();
            ret = class_S5F5.DecodeS5F5(ref smsg, ref info);
            if (ret < 0)
            {
                end_status = 1;
            }
            else
            {
                list.count = info.count;
                list.list = new TAL_S5F6_INFO[info.count];
                for (int i = 0; i < info.count; i++)
                {
                    list.list[i] = new TAL_S5F6_INFO();
                    TAL_INFO temp;
                    // Copies alarm code, id and text from the alarm table; an id with no entry
                    // stops the loop.
                    temp = EngAPI.M_AL.get_TAL_INFO(info.alid_list[i]);
                    if (temp == null)
                    {
                        end_status = 1;
                        break;
                    }
                    else
                    {
                        list.list[i].alcd = temp.alcd;
                        list.list[i].alid = temp.alid;
                        list.list[i].altx = temp.altx;
                    }
                }
            }
            // Any failure, in decoding or from an unknown id, sends an empty list rather than the
            // entries found so far; e.g. ids 1, 2, 99 with 99 unknown gives an S5F6 with zero
            // entries.
            if (end_status != 0)
            {
                list.count = 0;
            }
            class_S5F5.EncodeS5F6(ref rsp_msg, list);
            ret = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return ret;
        }
    }
}
