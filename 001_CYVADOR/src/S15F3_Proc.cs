/*
 * Answers an S15F3 request by decoding its two-item list of spec text and a U1 command, then sends
 * an S15F4 reply on the same transaction id whether or not decoding succeeded.
 */
using PRILAVEL_MEM_ENG;

namespace CYVADOR
{
    public class S15F3_Proc
    {
        public static int S15F3_r_proc(ref DSHMSG smsg, int trid)
        {

            DSHMSG snd_smsg = new DSHMSG();
            int ret = (int)RETURN_VALUE.NG;
            TRCP_ACT_INFO info = new TRCP_ACT_INFO();
            TRCP_ERR_INFO rsp_info = new TRCP_ERR_INFO();

            ret = class_S15F3.DecodeS15F3(ref smsg, ref info);

            // If decoding fails, the reply carries rmack NG and one error entry with code 1 and
            // the text "not found". Otherwise rsp_info is sent as it was constructed.
            if (ret < 0)
            {
                rsp_info.rmack = (int)Mack.NG;
                rsp_info.err_list = new TERR_INFO[1];
                rsp_info.err_list[0] = new TERR_INFO();
                rsp_info.err_list[0].errcode = 1;
                rsp_info.err_list[0].errtext = "not found";
            }

            class_S15F3.EncodeS15F4(ref snd_smsg, rsp_info);
            EngAPI.SendResponse(ref snd_smsg, (uint)trid);

            // These are released only after the reply is sent. The caller gets the decoder's
            // result, not the send result.
            info.clear();
            rsp_info.Dispose();

            return ret;
        }
    }
}
