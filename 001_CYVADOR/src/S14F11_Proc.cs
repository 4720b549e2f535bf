/*
 * Handles a received S14F11: decodes it into a TCJ_INFO, deletes the EngAPI.M_CJ entry for its
 * cjid when one exists, and always replies with S14F12. objack becomes 1 when decoding fails and 3
 * when get_TCJ_INFO finds no entry for the cjid. The result of sending the reply is returned.
 */
using System;

namespace CYVADOR
{
    public class S14F11_Proc
    {



        public static int S14F11_r_proc(ref DSHMSG smsg, int trid)
        {

            DSHMSG sendmsg = new DSHMSG();

            TCJ_INFO cj_info = new TCJ_INFO();
            TCJ_INFO rm_Info;


            TOBJ_S14_ERR_INFO erS14info = new TOBJ_S14_ERR_INFO();

            int ret = 0;

            //CJ_INFO 해석
            ret = class_S14F11.DecodeS14F11(ref smsg, ref cj_info);
            
            if(ret < 0)
            {
                //ObjectSpec 오류
                erS14info.objack = 1;
            }
            else
            {
                //CJ 검색. 
                rm_Info = EngAPI.M_CJ.get_TCJ_INFO(cj_info.cjid);

                if(rm_Info == null)
                {
                    //cjid를 찾을 수 없음. 
                    erS14info.objack = 3;
                }
                else
                {
                    //삭제
                    EngAPI.M_CJ.delete(cj_info.cjid);

                }


            }

            //Response S14F12
            class_S14F11.EncodeS14F12(ref sendmsg, erS14info);

            ret = EngAPI.SendResponse(ref sendmsg, (UInt32)trid);


            // The decoded data is released only after the reply has been encoded and sent.
            if (cj_info != null)
            {
                cj_info.clear();
            }

            return ret;

        }

        
    }
}
