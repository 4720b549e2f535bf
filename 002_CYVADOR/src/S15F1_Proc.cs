/*
 * Answers every S15F1 request with an S15F2 carrying rmgrnt 0, without decoding the request, and
 * returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S15F1_Proc
    {
        // ----------------------------------------------------------------------------
        // "S15F1" recipe management permission
        // ----------------------------------------------------------------------------
        public static int S15F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int rmgrnt = 0;
            DSHMSG smsg1 = default(DSHMSG);

            class_S15F1.EncodeS15F2(ref smsg1, rmgrnt);
            int err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }

    }
}
