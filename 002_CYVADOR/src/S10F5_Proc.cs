/*
 * Answers an S10F5 request by decoding it into a TTERM_MULTI_INFO and then replying with S10F6 on
 * the same transaction id. The reply's ack is 1 when decoding failed and 0 otherwise, and the
 * method returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S10F5_Proc
    {
        // ----------------------------------------------------------------------------
        // "S10F5" multi-block terminal message 
        // ----------------------------------------------------------------------------
        public static int S10F5_r_proc(ref DSHMSG smsg, int trid)
        {
            int err = 0;
            DSHMSG smsg1 = default(DSHMSG);

            TTERM_MULTI_INFO msg = new TTERM_MULTI_INFO();
            
            int ack = 0;

            err = class_S10F5.DecodeS10F5(ref smsg, ref msg);
            if (err < 0)
            {
                ack = 1;
            }
            class_S10F5.EncodeS10F6(ref smsg1, ack);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }       
    }
}
