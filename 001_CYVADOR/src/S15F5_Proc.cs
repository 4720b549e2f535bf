/*
 * Answers an S15F5 request by decoding the spec and new name, looking the spec up through
 * EngAPI.M_RCP, and sending an S15F6 reply on the same transaction id; the send result is
 * returned.
 */
using PRILAVEL_MEM_ENG;

namespace CYVADOR
{
    public class S15F5_Proc
    {
        public static int S15F5_r_proc(ref DSHMSG smsg, int trid)
        {

            DSHMSG snd_smsg = new DSHMSG();
            int ret = (int)RETURN_VALUE.NG;
            TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
            TRCP_ERR_INFO rsp_info = new TRCP_ERR_INFO();

            ret = class_S15F5.DecodeS15F5(ref smsg, ref info);

            TRCP_INFO trcp_info = EngAPI.M_RCP.get_TRCP_INFO(info.rmnsspec);
            // An error entry is built only when the lookup returns null. That reply then carries
            // rmack NG and one entry with code 1 and the text "not found"; otherwise rsp_info is
            // sent as it was constructed.
            if (trcp_info == null)
            {
                rsp_info.rmack = (int)Mack.NG;
                rsp_info.err_list = new TERR_INFO[1];
                rsp_info.err_list[0] = new TERR_INFO();
                rsp_info.err_list[0].errcode = 1;
                rsp_info.err_list[0].errtext = "not found";
            }

            class_S15F5.EncodeS15F6(ref snd_smsg, rsp_info);
            ret = EngAPI.SendResponse(ref snd_smsg, (uint)trid);

            return ret;
        }
    }
}
