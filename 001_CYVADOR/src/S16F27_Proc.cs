/*
 * Handles a control job command. The request is decoded with class_S16F27.DecodeS16F27. If
 * decoding fails, the reply is marked with acka 1 and error code 1. The reply is always encoded
 * and sent, and a decoded command is not acted on here.
 */
namespace CYVADOR
{
    public class S16F27_Proc
    {
        // jobcmd_exe 요구
        public static int S16F27_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp_msg = new DSHMSG();
            TCJ_CMD_INFO info = new TCJ_CMD_INFO();
            TCJ_CMD_ERR_INFO err_info = new TCJ_CMD_ERR_INFO();

            int rtn = 0;
            rtn = class_S16F27.DecodeS16F27(ref smsg, ref info);
            if (rtn < 0)
            {
                err_info.acka = 1;
                err_info.rsp_info.errcode = 1;
                err_info.rsp_info.errtext = info.ctljobid;
            }

            class_S16F27.EncodeS16F28(ref rsp_msg, err_info);
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            info.clear();
            return rtn;
        }
    }
}
