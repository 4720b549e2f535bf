/*
 * Answers an S15F7 request with an S15F8 reply whose rmspace is always 256, whatever rcpid the
 * request named. The decode result is overwritten by the send result, which is what the method
 * returns.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S15F7_Proc
    {
        // ----------------------------------------------------------------------------
        // "S15F7" recipe space request  
        // ----------------------------------------------------------------------------
        public static int S15F7_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);
            int err = 0;

            string rcpid = "";

            TRCP_S15F8_INFO rcp_rsp = new TRCP_S15F8_INFO();

            err = class_S15F7.DecodeS15F7(ref smsg, ref rcpid);

            // reply a recipe space
            rcp_rsp.rmspace = 256u;
            class_S15F7.EncodeS15F8(ref smsg1, rcp_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }

    }
}
