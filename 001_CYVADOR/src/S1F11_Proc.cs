namespace CYVADOR
{
    public class S1F11_Proc
    {

        // S1F11_r_proc 응답메세지 송신
        public static int S1F11_r_proc(ref DSHMSG smsg, int trid)
        {
            // Answers a name list request with the names and units of the variables asked for.
            int rtn = 0;
            DSHMSG rsp_msg = new DSHMSG();
            TVID_LIST list = new TVID_LIST();   // 요구 svid 목록

            rtn = class_S1F11.DecodeS1F11(ref smsg, ref list);
            if (rtn == 0)
            {
                rtn = class_S1F11.EncodeS1F12(ref rsp_msg, list);
            }
            if (rtn < 0)
            {
                // If the decode or encode fails, an empty list reply is sent in its place; the
                // stream and function written into the header are 1 and 12.
                HSMS_LIB.setup_DSHMSG(ref rsp_msg, 1, 12, 0, 16);
                rtn = HSMS.D_PutITEM_L(ref rsp_msg, 0);
            }
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return rtn;

        }
    }
}
