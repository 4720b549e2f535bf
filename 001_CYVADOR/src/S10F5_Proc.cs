/*
 * Decodes an incoming S10F5 and always answers with S10F6 on transaction trid. ack is FALSE_ for a
 * well-formed message and TRUE_ when decoding fails; the return value is the result of
 * SendResponse.
 */
namespace CYVADOR
{
    public class S10F5_Proc
    {
        public static int S10F5_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack = HSMS.FALSE_;
            DSHMSG sendMsg = new DSHMSG();

            //resolve host S10F5
            TTERM_MULTI_INFO info = new TTERM_MULTI_INFO();
            int result = class_S10F5.DecodeS10F5(ref smsg, ref info);
            if (result < 0)
            {
                ack = HSMS.TRUE_;         //NACK
            }

             //send S10F6
            class_S10F5.EncodeS10F6(ref sendMsg, ack);
            result = EngAPI.SendResponse(ref sendMsg, (uint)trid);

            return result;
        }
    }
}
