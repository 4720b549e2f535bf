/*
 * Answers an S15F9 request by decoding the spec text, looking it up through EngAPI.M_RCP, and
 * sending an S15F10 reply on the same transaction id. A failed decode or a null lookup sets error
 * to REJECT. That adds one error entry whose text is the requested spec. The send result is
 * returned.
 */
using PRILAVEL_MEM_ENG;

namespace CYVADOR
{
    public class S15F9_Proc
    {
        public static int S15F9_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = (int)TRCP_S15F10_ERR.NONE;
            DSHMSG snd_smsg = new DSHMSG();
            int ret = (int)RETURN_VALUE.NG;
            string objspec = "";
            TRCP_INFO trcp_info = new TRCP_INFO();
            TRCP_S15F10_INFO info = new TRCP_S15F10_INFO();
            info.rcp_rsp = new TRCP_ERR_INFO();
            TERR_INFO err_info = new TERR_INFO();

            // This becomes the entry's errcode. It stays 0 when decoding fails and is set to
            // OBJID_ERROR when the lookup finds nothing, so the two reject cases can be told
            // apart.
            int datalength = 0;

            ret = class_S15F9.DecodeS15F9(ref smsg, ref objspec);
            if (ret < 0)
            {
                error = (int)TRCP_S15F10_ERR.REJECT;
            }
            else
            {
                trcp_info = EngAPI.M_RCP.get_TRCP_INFO(objspec);
                if (trcp_info == null)
                {
                    error = (int)TRCP_S15F10_ERR.REJECT;
                    datalength = (int)TRCP_S15F10_ERR.OBJID_ERROR;
                }
            }
            
            // Only the rejected path adds an entry. On success the reply's error information stays
            // as constructed.
            if (error != (int)TRCP_S15F10_ERR.NONE)
            {
                info.rcp_rsp = new TRCP_ERR_INFO();
                err_info.errcode = datalength;
                err_info.errtext = objspec;
                info.add_err_info(err_info);

            }


            class_S15F9.EncodeS15F10(ref snd_smsg, info);
            ret = EngAPI.SendResponse(ref snd_smsg, (uint)trid);

            return ret;
        }
    }
}
