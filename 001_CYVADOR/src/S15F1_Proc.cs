/*
 * Answers any S15F1 with an S15F2 whose rmgrnt is 0, without decoding the request, and returns the
 * send result.
 */
using System;

namespace CYVADOR
{
    public class S15F1_Proc
    {

        public static int S15F1_r_proc(ref DSHMSG smsg, int trid)
        {

            int rmgrnt = 0;
            DSHMSG sendmsg = new DSHMSG();
            

            //S15F2 전송
            class_S15F1.EncodeS15F2(ref sendmsg, rmgrnt);

            //Response 전송
            int ret = EngAPI.SendResponse(ref sendmsg, (UInt32)trid);


            return ret;
        }
    }
}
