/*
 * Answers S7F19 by listing up to EngAPI.M_PP.max_count ids from get_id_list and sending them in an
 * S7F20 reply.
 */
namespace CYVADOR
{
    public class S7F19_Proc
    {
        public static int S7F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rmsg = new DSHMSG();
            TPPID_LIST list = new TPPID_LIST();
            int max = EngAPI.M_PP.max_count;

            list.ppid_list = new string[max];
            list.count = EngAPI.M_PP.get_id_list(list.ppid_list, max);
            // A negative count becomes 0, so the reply is an empty list.
            if (list.count < 0) list.count = 0;

            if (class_S7F19.EncodeS7F20(ref rmsg, list) < 0) return -1;
            int rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            return rv;
        }
    }
}
