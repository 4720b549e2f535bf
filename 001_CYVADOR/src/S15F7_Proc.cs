
/*
 * Answers an S15F7 request by reading its spec text and replying with an S15F8 whose recipe space
 * is fixed at 256, sent on the request's transaction id. The send result is returned.
 */
namespace CYVADOR
{
    public class S15F7_Proc
    {
        public static int S15F7_r_proc(ref DSHMSG smsg, int trid)
        {

            DSHMSG snd_smsg = new DSHMSG();
            int ret = RETURN_VALUE.NG;
            string objspec = "";
            TRCP_S15F8_INFO rsp_info = new TRCP_S15F8_INFO();

            ret = class_S15F7.DecodeS15F7(ref smsg, ref objspec);
            rsp_info.rmspace = 256u;
            class_S15F7.EncodeS15F8(ref snd_smsg, rsp_info);
            ret = EngAPI.SendResponse(ref snd_smsg, (uint)trid);

            return ret;
        }
    }
}
