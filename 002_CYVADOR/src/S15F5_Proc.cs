/*
 * Answers an S15F5 request with S15F6 after checking whether EngAPI.M_RCP holds a recipe under the
 * decoded rmnsspec. A missing recipe yields rmack 1 and one error of code 1 with text "not found".
 * A recipe that is found leaves the response as constructed. The method returns the send result.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class S15F5_Proc
    {
        // ----------------------------------------------------------------------------
        // "S15F5" recipe namespace rename request 
        // ----------------------------------------------------------------------------
        public static int S15F5_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);

            TRCP_RENAME_INFO rcp = new TRCP_RENAME_INFO();
            TRCP_ERR_INFO rcp_rsp = new TRCP_ERR_INFO();
            int err = 0;

            err = class_S15F5.DecodeS15F5(ref smsg, ref rcp);

            // 변경 요구 할 레시피 확인.

            TRCP_INFO rcpinfo = EngAPI.M_RCP.get_TRCP_INFO(rcp.rmnsspec);
            if(rcpinfo == null)
            {
                rcp_rsp.rmack = 1;
                rcp_rsp.err_list = new TERR_INFO[1];
                rcp_rsp.err_list[0] = new TERR_INFO();
                rcp_rsp.err_list[0].errcode = 1;
                rcp_rsp.err_list[0].errtext = "not found";
            }
           
            class_S15F5.EncodeS15F6(ref smsg1, rcp_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }

    }
}
