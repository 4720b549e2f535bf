/*
 * Answers a request for the states of all registered jobs. It takes the ids from
 * EngAPI.M_PRJ.get_id_list and pairs each id with the state from its info record. The pairs are
 * encoded with class_S16F19.EncodeS16F20 and sent under the caller's transaction id.
 */
namespace CYVADOR
{
    public class S16F19_Proc
    {
        public static int S16F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp_msg = new DSHMSG();
            TPRJ_STATE_LIST state_list = new TPRJ_STATE_LIST();
            TPRJ_INFO info;

            int max_count = EngAPI.M_PRJ.max_count;
            // max_count is passed to get_id_list as the limit, and the loop below fills only the
            // first count slots of the state array.
            string[] id_list = new string[max_count];
            int count = EngAPI.M_PRJ.get_id_list(id_list, max_count);

            state_list.count = count;
            state_list.prj_state_list = new TPRJ_STATE[max_count];

            for (int i = 0; i < count; i++)
            {
                state_list.prj_state_list[i] = new TPRJ_STATE();
                state_list.prj_state_list[i].prjid = id_list[i];
                info = EngAPI.M_PRJ.get_TPRJ_INFO(id_list[i]);
                state_list.prj_state_list[i].state = info.state;
            }

            class_S16F19.EncodeS16F20(ref rsp_msg, state_list);
            int rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);

            state_list.clear();

            return rtn;
        }
    }
}
