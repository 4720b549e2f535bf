/*
 * Answers an incoming S6F11. It decodes the message into a TCE_CONTENT and clears that content,
 * replies with S6F12 carrying 1 if decoding failed or 0 otherwise, and returns the result of
 * sending the reply.
 */
using System;

namespace CYVADOR
{
    public class S6F11_Proc
    {
        public static int S6F11_r_proc(ref DSHMSG smsg, int trid)
        {
            int sec_sid = 0;
            DSHMSG rsmsg = new DSHMSG();
            int rtn = 0;
            TCE_CONTENT info = new TCE_CONTENT();
            var info1 = new TCE_CONTENT();
            rtn = class_S6F11.DecodeS6F11(ref smsg, ref info1);
            if (rtn < 0) sec_sid = 1;
            info1.clear();
            rtn = class_S6F11.EncodeS6F12(ref rsmsg, sec_sid);
            rtn = EngAPI.SendResponse(ref rsmsg, (UInt32)trid);
            return rtn;
        }
    }
}
