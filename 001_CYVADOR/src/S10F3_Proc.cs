/*
 * Handles an incoming S10F3 by decoding it and always answering with S10F4 on transaction trid.
 * ack stays FALSE_ when decoding succeeds and becomes TRUE_ otherwise; the return value is the
 * result of SendResponse.
 */
namespace CYVADOR
{
    public class S10F3_Proc
    {
        public static int S10F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack = HSMS.FALSE_;
            DSHMSG sendMsg = new DSHMSG();

            //resolve host S10F3
            int result = 0;
            TTERM_INFO info = new TTERM_INFO();
            result = class_S10F3.DecodeS10F3(ref smsg, ref info);
            if (result < 0)
            {
                ack = HSMS.TRUE_;         //NACK
            }

             //send S10F4
            class_S10F3.EncodeS10F4(ref sendMsg, ack);
            result = EngAPI.SendResponse(ref sendMsg, (uint)trid);

            return result;
        }
    }
}
