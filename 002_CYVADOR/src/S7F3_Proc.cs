/*
 * Stores a process program sent in S7F3. class_S7F3 decodes its id and body, EngAPI.M_PP.set saves
 * the body under that id, and S7F4 answers 0, or 1 when decoding or saving fails.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F3_Proc
    {
        public static int S7F3_r_proc(ref DSHMSG smsg, int trid)
        {            
            int ack7 = 0;
            DSHMSG ret_smsg = new DSHMSG();
            TPP_INFO info = new TPP_INFO();

            int sub_f = class_S7F3.DecodeS7F3(ref smsg, ref info);
            if(sub_f < 0)
                ack7 = 1;
            else
            {
                sub_f = EngAPI.M_PP.set(info.ppid, info);
                if(sub_f <0)
                    ack7 = 1;
            }

            class_S7F3.EncodeS7F4(ref ret_smsg, ack7);
            sub_f = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return sub_f;
        }

    }
}
