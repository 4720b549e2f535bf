/*
 * Answers an S16F27 request with S16F28. A decode failure sets acka to 1, with error code 1 and
 * the decoded ctljobid as text. A request that decodes gets the response as constructed. The
 * decoded command is cleared afterwards, and the method returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S16F27_Proc
    {
        // ----------------------------------------------------------------------------
        // "S16F27" control job command request 
        // ----------------------------------------------------------------------------
        public static int S16F27_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);
            TCJ_CMD_INFO info = new TCJ_CMD_INFO();
            TCJ_CMD_ERR_INFO err_info = new TCJ_CMD_ERR_INFO();
            int err = 0;

            err = class_S16F27.DecodeS16F27(ref smsg, ref info);
            if (err < 0)
            {
                err_info.acka = 1;
                err_info.rsp_info.errcode = 1;
                err_info.rsp_info.errtext = info.ctljobid;
            }

            class_S16F27.EncodeS16F28(ref smsg1, err_info);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            info.clear();
            return err;
        }

    }
}
