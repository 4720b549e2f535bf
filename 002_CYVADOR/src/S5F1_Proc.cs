/*
 * Answers an incoming S5F1. It decodes the message into a TAL_INFO and an instance ID, replies
 * with S5F2 carrying 0, or 1 if decoding failed, and returns the result of sending the reply.
 */
using System;

namespace CYVADOR
{
    public class S5F1_Proc
    {
        public static int S5F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int sec_sid = 0;
            DSHMSG rsmsg = new DSHMSG();
            int rtn = 0;
            TAL_INFO info = new TAL_INFO();
            var info1 = new TAL_INFO();
            int instance_id = 0;
            rtn = class_S5F1.DecodeS5F1(ref smsg, ref info1,ref instance_id);
            if (rtn < 0) sec_sid = 1;
            // The decoded content only decides the reply code, so it is cleared here and disposed
            // once the reply is sent.
            info1.clear();
            class_S5F1.EncodeS5F2(ref rsmsg, sec_sid);
            rtn = EngAPI.SendResponse(ref rsmsg, (UInt32)trid);
            info1.Dispose();
            return rtn;
        }
    }
}
