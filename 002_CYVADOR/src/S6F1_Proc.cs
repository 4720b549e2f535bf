/*
 * Answers an incoming S6F1. The message is decoded into a TTRACE_DATA, which is then cleared and
 * disposed. The S6F2 reply carries 0 after a good decode or 1 after a failure, and the send result
 * is returned.
 */
using System;

namespace CYVADOR
{
    public class S6F1_Proc
    {
        public static int S6F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int sec_sid = 0;
            DSHMSG rsmsg = new DSHMSG();
            int rtn = 0;
            var info =new TTRACE_DATA();
            var info1 =new TTRACE_DATA();
            rtn = class_S6F1.DecodeS6F1(ref smsg, ref info1);
            if (rtn < 0) sec_sid = 1;
            info1.clear();
            class_S6F1.EncodeS6F2(ref rsmsg, sec_sid);
            rtn = EngAPI.SendResponse(ref rsmsg, (UInt32)trid);
            info1.Dispose();
            return rtn;
        }
    }
}
