/*
 * Handles a received S15F17: decodes an rcpid and a sectcode byte, looks the rcpid up in
 * EngAPI.M_RCP, and replies with S15F18, which carries the rcpbody, rmack and error list. A decode
 * failure gives rmack 1 with error code 1, and a failed lookup gives rmack 1 with error code 10.
 * The decode or lookup result is returned, not the send result.
 */
using System;

namespace CYVADOR
{
    public class S15F17_Proc
    {
        


        public static int S15F17_r_proc(ref DSHMSG smsg, int trid)
        {

            int rmack = 0;
            int err_code = 0;
            DSHMSG sendmsg = new DSHMSG();
            TRCP_S15F18_INFO s15f18 = new TRCP_S15F18_INFO();
            TRCP_INFO info = new TRCP_INFO();
            TRCP_ERR_INFO errinfo = new TRCP_ERR_INFO();
            
            string rcpid = "";
            int sect = 0;

            int ret = 0;
            
            ret = class_S15F17.DecodeS15F17(ref smsg, ref rcpid, ref sect);
            
            if(ret < 0)
            {
                rmack = 1;
                err_code = 1;
            }
            else
            {

                ret = EngAPI.M_RCP.get(rcpid, ref info);
                
                if(ret < 0)
                {
                    rmack = 1;
                    err_code = 10;
                }
                else
                {
                    rmack = 0;
                    
                    s15f18.rcpbody = info.rcpbody;
                   
                }

                info.Dispose();
            }

            errinfo.rmack = rmack;

            if(rmack != 0)
            {
                errinfo.add_err(err_code, rcpid);
            }

            s15f18.rmack = errinfo.rmack;
            s15f18.err_count = errinfo.err_count;
            s15f18.err_list = errinfo.err_list;


            // A sect of 0 is sent as a q_count of 1. For example, a sect of 2 makes EncodeS15F18
            // write g_secnm followed by the rcpbody.
            if(sect == 0)
            {
                sect = 1;
            }

            s15f18.q_count = sect;

            class_S15F17.EncodeS15F18(ref sendmsg, s15f18);
            
            EngAPI.SendResponse(ref sendmsg,(UInt32)trid);


            info.Dispose();
            s15f18.Dispose();

            return ret;
        }
    }
}
