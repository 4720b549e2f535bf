/*
 * Answers every S16F21 request with the S16F22 built by class_S16F21.EncodeS16F22, without
 * decoding the request, and returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S16F21_Proc
    {
        public static int S16F21_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);
            class_S16F21.EncodeS16F22(ref smsg1);
            int err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }

    }
}
