/*
 * Answers a request for status variable values. It decodes the requested id list and encodes the
 * values. If either step fails, it sends an empty list under a stream 1, function 4 header, so the
 * host still gets a reply.
 */
namespace CYVADOR
{
    public class S1F3_Proc
    {
        // V_LIST 요구
        public static int S1F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int rtn = 0;
            DSHMSG rsp_msg = new DSHMSG();
            TVID_LIST list = new TVID_LIST();           // 요구 svid 목록

            rtn = class_S1F3.DecodeS1F3(ref smsg, ref list);
            if (rtn == 0)
            {
                rtn = class_S1F3.EncodeS1F4(ref rsp_msg, list);     // S1F4(동적변수 보고) 송신
            }
            if (rtn < 0)
            {
                HSMS_LIB.setup_DSHMSG(ref rsp_msg, 1, 4, 0, 16);
                rtn = HSMS.D_PutITEM_L(ref rsp_msg, 0);
            }
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return rtn;
        }
    }
}
