/*
 * Answers an incoming S10F1. It decodes the message into a TTERM_INFO, replies with S10F2 carrying
 * 0, or 1 if decoding failed, and returns the result of sending that reply.
 */
using System;

namespace CYVADOR
{
    public class S10F1_Proc
    {
        public static int S10F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int sec_sid = 0;
            DSHMSG rsmsg = new DSHMSG();
            int rtn = 0;
            var info = new TTERM_INFO();
            rtn = class_S10F1.DecodeS10F1(ref smsg, ref info);
            if (rtn < 0) sec_sid = 1;
            class_S10F1.EncodeS10F2(ref rsmsg, sec_sid);
            rtn = EngAPI.SendResponse(ref rsmsg, (UInt32)trid);
            return rtn;
        }
    }
}
