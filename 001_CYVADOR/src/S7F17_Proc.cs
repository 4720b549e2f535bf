/*
 * Handles S7F17 by deleting ids from EngAPI.M_PP according to the decoded PPID list. It then
 * replies S7F18 with ack 0, or 1 when decoding failed.
 */
namespace CYVADOR
{
    public class S7F17_Proc
    {
        public static int S7F17_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rmsg = new DSHMSG();
            int rv = 0;
            TPPID_LIST list = new TPPID_LIST();
            int ack = 0;

            rv = class_S7F17.DecodeS7F17(ref smsg, ref list);       //recv S7F17
            if (rv == 0)
            {
                // An empty list means every id is deleted through delete_all_id, not that nothing
                // is deleted.
                if (list.count == 0)
                {
                    EngAPI.M_PP.delete_all_id();
                }
                else
                {
                    for (int i = 0; i < list.count; i++)
                        EngAPI.M_PP.delete(list.ppid_list[i]);
                    
                }
            }
            else
            {
                ack = 1;                                            //failed to decode
            }

            class_S7F17.EncodeS7F18(ref rmsg, ack);                 //S7F18
            rv = EngAPI.SendResponse(ref rmsg, (uint)trid);
            return rv;
        }
    }
}
