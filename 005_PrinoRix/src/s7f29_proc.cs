/*
 * Handles a received S7F29: it decodes the message, then replies with an S7F30 on the same trid.
 * The reply code is 1 when decoding returns a negative value and 0 otherwise.
 */
namespace PrinoRix
{
    using System;

    using DshDgvLib;
    using CYVADOR;

    public static class s7f29_proc
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str+"\n");
        }
	    public static void s7f29(uint trid, ref DSHMSG smsg)
	    {
		    OutLog(" S7F29 : Process Program Verification Send - Rcvd ");
            int ecode = 0;
            DSHMSG emsg = new DSHMSG();
            UInt32[] p_flag = { 0 };
            TPP_INFO info = new TPP_INFO();

            int rs = class_S7F29.DecodeS7F29(ref smsg, ref p_flag[0]);
            if (0 > rs)
            {
                 ecode = 1;
            }

            // A zero or positive decode result leaves ecode at 0.
            class_S7F29.EncodeS7F30(ref emsg, ecode);

            EngAPI.SendResponse(ref emsg, trid);
			return;
	    }
    }
}
