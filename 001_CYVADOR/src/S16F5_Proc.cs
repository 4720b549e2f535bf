/*
 * Checks a job command message and replies to it. The request is decoded, and EngAPI.M_PRJ is
 * asked whether the job id is registered. The reply carries the acknowledge flag and, on any
 * failure, one error entry. The command is only validated here, not carried out.
 */
namespace CYVADOR
{
    public class S16F5_Proc
    {
        // DF_PRJ_CMD
        public static int S16F5_r_proc(ref DSHMSG smsg, int trid)
        {
            bool valid = false;
            DSHMSG rsp_msg = new DSHMSG();
            TPRJ_CMD_INFO info = new TPRJ_CMD_INFO();
            TPRJ_ERR_INFO rsp_info = new TPRJ_ERR_INFO();
            TPRJ_INFO prj_info;
            string prj_id = "";
            // err_code starts at 1 and is only ever set to 1 again, so every error entry added
            // here carries code 1.
            int err_code = 1;
            int rtn = 0;

            rtn = class_S16F5.DecodeS16F5(ref smsg, ref info);
            if (rtn < 0)
            {
                valid = false;
                rsp_info.add_err(err_code, prj_id);
            }
            else
            {
                // 같은 ID의 PRJID가 등록되어 있는지 찾는다.
                valid = true;
                prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(info.prjid);
                // A null info record means no job with this id is registered, which fails the
                // request in the same way a decode error does.
                if (prj_info == null)
                {
                    valid = false;
                    err_code = 1;
                    rsp_info.add_err(err_code, prj_id);
                }
            }

            // valid is true only when decoding succeeded and a job with that id is registered.
            rsp_info.acka = valid;
            rsp_info.prjid = prj_id;

            class_S16F5.EncodeS16F6(ref rsp_msg, rsp_info);
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            info.clear();

            return rtn;
        }
    }
}
