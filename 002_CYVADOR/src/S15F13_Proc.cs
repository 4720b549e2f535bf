/*
 * Decodes an S15F13 recipe, stores it in EngAPI.M_RCP under its rcpid and replies with S15F14. A
 * failure in either the decode or the store sets ack to 1. That ack becomes rmack, together with
 * one error of code 1 whose text is the rcpid. The text is empty after a decode failure, because
 * rcpid is only taken from a successful decode.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S15F13_Proc
    {

        // ----------------------------------------------------------------------------
        // "15F13" recipe upload request 
        // ----------------------------------------------------------------------------
        public static int S15F13_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack = 0;
            int errcode = 1;
            DSHMSG smsg1 = default(DSHMSG);
            int err = 0;
            TRCP_INFO rcp = new TRCP_INFO();
            TRCP_ERR_INFO rcp_rsp = new TRCP_ERR_INFO();
            bool multihead = false;
            string rcpid = "";

            err = class_S15F13.DecodeS15F13(ref smsg, ref rcp, ref multihead);
            if (err < 0)
            {
                ack = 1;
            }
            else
            {
                rcpid = rcp.rcpid;
                err = EngAPI.M_RCP.set(rcpid, rcp);
                if (err < 0) ack = 1;
            }

            if (ack != 0)
            {
                rcp_rsp.rmack = ack;
                rcp_rsp.add_err(errcode, rcpid);
            }

            class_S15F13.EncodeS15F14(ref smsg1, rcp_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            // rcp is cleared after sending, on success and on failure alike.
            rcp.clear();
            return err;



        }
    }

}
