/*
 * Checks that the recipe named in an S15F9 request exists in EngAPI.M_RCP and replies with S15F10.
 * If the request cannot be decoded or the recipe is missing, one TERR_INFO with the rcpid as text
 * is added to a freshly created TRCP_ERR_INFO inside the reply. Otherwise the reply keeps an empty
 * one.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class S15F9_Proc
    {
        // ----------------------------------------------------------------------------
        // "S15F9" recipe directory request 
        // ----------------------------------------------------------------------------
        public static int S15F9_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack = 0;
            int err = 0;
            DSHMSG smsg1 = default(DSHMSG);

            string rcpid = "";

            TRCP_INFO rcp = new TRCP_INFO();
            TRCP_S15F10_INFO rcp_rsp = new TRCP_S15F10_INFO();
            rcp_rsp.rcp_rsp = new TRCP_ERR_INFO();

            TERR_INFO err_info = new TERR_INFO();
            // errcode stays 0 for a decode failure and becomes 10 for a missing recipe. For
            // example, an unknown rcpid "R1" is reported as code 10 with text "R1".
            int errcode = 0;

            err = class_S15F9.DecodeS15F9(ref smsg, ref rcpid);
            if (err < 0)
            {
                // rm_id_illigal error
                ack = 1;
            }
            else
            {
                // check exist
                rcp = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
                if (rcp == null)
                {
                    ack = 1;
                    errcode = 10;
                }
            }


            if (ack != 0)
            {
                rcp_rsp.rcp_rsp = new TRCP_ERR_INFO();
 
                err_info.errcode = errcode;
                err_info.errtext = rcpid;
                rcp_rsp.add_err_info(err_info);
            }

            class_S15F9.EncodeS15F10(ref smsg1, rcp_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            return err;
        }

    }
}
