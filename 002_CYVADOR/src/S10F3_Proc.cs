/*
 * Handles a received S10F3 by decoding it into a terminal-info record, replying with S10F4 that
 * carries SUCCESS (or 1 when decoding failed), and returning the send result.
 */
namespace CYVADOR
{
    public class S10F3_Proc
    {
        public static int S10F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int rc = (int)eERROR.SUCCESS;
            DSHMSG msgs = new DSHMSG();
            int ack10 = (int)eERROR.SUCCESS;

            TTERM_INFO info = new TTERM_INFO();

            ack10 = class_S10F3.DecodeS10F3(ref smsg, ref info);
            if (ack10 < 0)
            {
                rc = 1;
            }

            class_S10F3.EncodeS10F4(ref msgs, rc);

            //------------------
            // send S?F? w/trid
            //-------------------
            ack10 = EngAPI.SendResponse(ref msgs, (uint)trid);

            return ack10;
        }
    }
}
