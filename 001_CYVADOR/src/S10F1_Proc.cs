/*
 * Handles an incoming S10F1 by decoding it and always answering with S10F2 on transaction trid.
 * ack stays FALSE_ for a well-formed message and becomes TRUE_ when decoding fails; the return
 * value is the result of SendResponse.
 */
namespace CYVADOR
{
    public class S10F1_Proc
    {
        public static int S10F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack = HSMS.FALSE_;          
            DSHMSG sendMsg = new DSHMSG();

            //resolve host S10F1
            int result = 0;
            TTERM_INFO info = new TTERM_INFO();
            result = class_S10F1.DecodeS10F1(ref smsg, ref info);
            if (result < 0)
            {
                ack = HSMS.TRUE_;         //NACK
            }

             //send S10F2
            class_S10F1.EncodeS10F2(ref sendMsg, ack);
            result = EngAPI.SendResponse(ref sendMsg, (uint)trid);

            return result;
        }
    }
}
