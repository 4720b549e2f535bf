/*
 * Serves an S15F17 request by reading the named recipe from EngAPI.M_RCP and returning its body in
 * an S15F18 reply. Error state is first built in a TRCP_ERR_INFO and then copied into the reply's
 * rmack, err_count and err_list. The requested section code becomes the reply's q_count, which
 * decides how much the encoder writes.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S15F17_Proc
    {
        public static int S15F17_r_proc(ref DSHMSG smsg, int trid)
        {
            
            int err = 0;
            DSHMSG smsg1 = default(DSHMSG);
            string rcpid = "";

            int sect = 0;
            int errcode = 0;
            TRCP_S15F18_INFO info = new TRCP_S15F18_INFO();
            TRCP_INFO rcp_info = new TRCP_INFO();
            TRCP_ERR_INFO rcp_eack = new TRCP_ERR_INFO();
            int error = 0;

            //---- S15F17 Request recipe data----------------------------------
            err = class_S15F17.DecodeS15F17(ref smsg,ref rcpid, ref sect);
            if (err < 0)
            {
                // The error codes are 1 for a request that cannot be decoded and 10 for a recipe
                // that cannot be read. Both carry the rcpid as text.
                error = 1;
                errcode = 1;
            }
            else
            {
                err = EngAPI.M_RCP.get(rcpid, ref rcp_info);
                if (err < 0)
                {
                    error = 1;
                    errcode = 10;
                }
                else
                {
                    error = 0;
                    info.rcpbody = rcp_info.rcpbody;
                }
                rcp_info.Dispose();
            }

            rcp_eack.rmack = error;
            if (error != 0)
            {
                rcp_eack.add_err(errcode, rcpid);
            }
            info.rmack = rcp_eack.rmack;
            info.err_count = rcp_eack.err_count;
            info.err_list = rcp_eack.err_list;

            // Codes outside 1..3 fall back to 1. For example, a request with code 0 or 5 is
            // answered as code 1, so EncodeS15F18 writes only the first level and no body.
            if (sect < 1 || sect > 3) sect = 1;
            info.q_count = sect;

            class_S15F17.EncodeS15F18(ref smsg1, info);
            EngAPI.SendResponse(ref smsg1, (uint)trid);

            rcp_info.Dispose();
            info.Dispose();
            return err;
        }   
      
        
    }
}
