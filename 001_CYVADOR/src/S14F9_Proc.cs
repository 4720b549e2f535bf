/*
 * Handles a received S14F9: decodes it into a TCJ_INFO, stores it in EngAPI.M_CJ under its cjid,
 * and replies with S14F10. A decode failure and a failed store are answered the same way: objack 1
 * plus a one-entry error list whose code is 1 and whose text is the cjid. The result of sending
 * the reply is returned.
 */
using System;

namespace CYVADOR
{
    public class S14F9_Proc
    {


        public static int S14F9_r_proc(ref DSHMSG smsg, int trid)
        {

            DSHMSG sendmsg = new DSHMSG();

            TCJ_INFO cj_info = new TCJ_INFO();
           
            TOBJ_S14_ERR_INFO erS14info = new TOBJ_S14_ERR_INFO();

            int ret = 0;

            //CJ_INFO 해석
            ret = class_S14F9.DecodeS14F9(ref smsg, ref cj_info);
            
            if(ret < 0)
            {
                //ObjectSpec 오류
                erS14info.objack = 1;
                erS14info.err_list.err_count = 1;
                erS14info.err_list.err_list = new TERR_INFO[1];
                erS14info.err_list.err_list[0] = new TERR_INFO();
                erS14info.err_list.err_list[0].errcode = 1;
                erS14info.err_list.err_list[0].errtext = cj_info.cjid;
            }
            else
            {
                // A negative result from set takes the same path as a decode failure, so the reply
                // does not tell the two cases apart.
                ret = EngAPI.M_CJ.set(cj_info.cjid, cj_info);

                if(ret < 0)
                {
                    erS14info.objack = 1;
                    erS14info.err_list.err_count = 1;
                    erS14info.err_list.err_list = new TERR_INFO[1];
                    erS14info.err_list.err_list[0] = new TERR_INFO();
                    erS14info.err_list.err_list[0].errcode = 1;
                    erS14info.err_list.err_list[0].errtext = cj_info.cjid;
                }
            }

            //Response S14F10
            class_S14F9.EncodeS14F10(ref sendmsg, erS14info);

            ret = EngAPI.SendResponse(ref sendmsg, (UInt32)trid);

            cj_info.clear();


            return ret;

        }
    }
}
