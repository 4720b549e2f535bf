/*
 * Answers an S1F11 request with an S1F12 built from the decoded id list. Encoding runs only when
 * decoding returned exactly 0. A negative result from either step replaces the reply with the
 * empty-list message below, and the method returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S1F11_Proc 
    {
        public static int S1F11_r_proc(ref DSHMSG smsg, int trid)
        {
            int err = 0;
            DSHMSG smsg1 = default(DSHMSG);

            TVID_LIST vid_2 = new TVID_LIST();

            err = class_S1F11.DecodeS1F11(ref smsg, ref vid_2);
            if (err == 0)
            {
                err = class_S1F11.EncodeS1F12(ref smsg1, vid_2);
            }

            if (err < 0)
            {
                // When decode or encode fails, an empty-list reply is built with stream 1,
                // function 12 instead.
                HSMS_LIB.setup_DSHMSG(ref smsg1, 1, 12, 0, 16);
                err = HSMS.D_PutITEM_L(ref smsg1, 0);
            }

            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }


    }
}
