/*
 * Handles an incoming S2F37. It decodes a ceed flag and an id list, then applies the flag to the
 * listed ids, or to every id M_CE reports when the list is empty. It replies with an S2F38 whose
 * erack is 0 on success and 1 when decoding fails or an id is unknown.
 */
namespace CYVADOR
{
    public class S2F37_Proc
    {
        public static int S2F37_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG msg = default(DSHMSG);
            int rsp = 0;
            int erack = 0;
            TEDER_INFO teder_info = new TEDER_INFO();
            rsp = class_S2F37.DecodeS2F37(ref smsg, ref teder_info);
            if (rsp == 0)
            {
                if (teder_info.count == 0)
                {
                    uint[] idlist = new uint[EngAPI.M_CE.max_count];
                    int count = EngAPI.M_CE.get_id_list(idlist, EngAPI.M_CE.max_count);
                    for (int i = 0; i < count; i++)
                    {
                        EngAPI.M_CE.set_ceed(idlist[i], teder_info.ceed);
                    }
                }
                else
                {
                    // Every id is checked before any flag is changed, so one unknown id rejects
                    // the whole request and no id is updated.
                    for (int j = 0; j < teder_info.count; j++)
                    {
                        if (EngAPI.M_CE.get_TCE_INFO(teder_info.id_list[j]) == null)
                        {
                            erack = 1;
                            break;
                        }
                    }
                    if (erack == 0)
                    {
                        for (int k = 0; k < teder_info.count; k++)
                        {
                            EngAPI.M_CE.set_ceed(teder_info.id_list[k], teder_info.ceed);
                        }
                    }
                }
            }
            else
            {
                erack = 1;
            }
            // The reply is sent even when decoding failed, and teder_info is cleared only after
            // the response goes out.
            class_S2F37.EncodeS2F38(ref msg, erack);
            rsp = EngAPI.SendResponse(ref msg, (uint) trid);
            teder_info.clear();
            return rsp;
        }
    }
}
