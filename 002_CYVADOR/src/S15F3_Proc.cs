/*
 * Replies to an S15F3 request with S15F4. Only a decode failure produces an error: rmack 1 and one
 * error with code 1 and text "not found". A request that decodes is answered with the response
 * object as constructed. Both objects are released after sending, and the method returns the
 * decode result.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class S15F3_Proc
    {
        // ----------------------------------------------------------------------------
        // "S15F3" recipe namespace action request
        // ----------------------------------------------------------------------------
        public static int S15F3_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);

            TRCP_ACT_INFO rcp = new TRCP_ACT_INFO();
            TRCP_ERR_INFO rcp_rsp = new TRCP_ERR_INFO();
            int err = 0;

            err = class_S15F3.DecodeS15F3(ref smsg, ref rcp);
            if (err < 0)
            {
                // there is 1 error rmrecipeid_illegal 
                rcp_rsp.rmack = 1;
                rcp_rsp.err_list = new TERR_INFO[ 1 ];
                rcp_rsp.err_list[0] = new TERR_INFO();
                rcp_rsp.err_list[0].errcode = 1;
                rcp_rsp.err_list[0].errtext = "not found";
            }

            class_S15F3.EncodeS15F4(ref smsg1, rcp_rsp);
            EngAPI.SendResponse(ref smsg1, (uint)trid);

            rcp.clear();
            rcp_rsp.Dispose();
            return err;
        }

    }
}
