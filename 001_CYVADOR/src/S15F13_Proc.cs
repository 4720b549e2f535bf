/*
 * Handles a received S15F13: decodes a TRCP_INFO and updt_flag, stores the TRCP_INFO in
 * EngAPI.M_RCP under its rcpid, and replies with S15F14. A decode failure and a failed store both
 * set rmack 1 and add one error with code 1.
 */
using System;

namespace CYVADOR
{
    public class S15F13_Proc
    {


        public static int S15F13_r_proc(ref DSHMSG smsg, int trid)
        {

            int rmack = 0;
            int err_code = 1;
            DSHMSG sendmsg = new DSHMSG();
            
            int ret = 0;
            TRCP_INFO rcpinfo = new TRCP_INFO();

            TRCP_ERR_INFO  info = new TRCP_ERR_INFO();

            bool updtflag = false;
            string rcpid = "";

            //RCP_INFO 해석
            ret = class_S15F13.DecodeS15F13(ref smsg, ref rcpinfo, ref updtflag);
            
            if(ret < 0)
            {
                //해석 오류
                rmack = 1;
            }
            else
            {
                // rcpid is filled only on this path, so after a decode failure the error entry
                // carries an empty string as its text.
                rcpid = rcpinfo.rcpid;

                //set RCPINFO
                ret = EngAPI.M_RCP.set(rcpid, rcpinfo);

                if(ret < 0)
                {
                    //set 실패시.
                    rmack = 1;
                }
                

            }

            if(rmack != 0)
            {
                info.rmack = rmack;
                //오류코드
                info.add_err(err_code, rcpid);
            }

            //Response S15F14
            class_S15F13.EncodeS15F14(ref sendmsg, info);

            ret = EngAPI.SendResponse(ref sendmsg, (UInt32)trid);


            // The decoded data is cleared only after the reply has been sent.
            rcpinfo.clear();
            return ret;
        }
    }
}
