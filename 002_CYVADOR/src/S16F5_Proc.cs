using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S16F5_Proc
    {
        // ----------------------------------------------------------------------------
        // "S16F5" process job command request 
        // ----------------------------------------------------------------------------
        public static int S16F5_r_proc(ref DSHMSG smsg, int trid)
        {
            // ack starts true and is set false when the command is rejected.
            bool ack = true;
            DSHMSG smsg1 = default(DSHMSG);
            TPRJ_CMD_INFO info = new TPRJ_CMD_INFO();
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();
            TPRJ_INFO prejob;



            string prjid = "";
            int errcode = 1;
            int err = 0;

            err = class_S16F5.DecodeS16F5(ref smsg, ref info);
            if (err < 0)
            {
                ack = false;
                err_info.add_err(errcode, prjid);
            }
            else
            {
                prejob = EngAPI.M_PRJ.get_TPRJ_INFO(info.prjid);
                // A job that is not found is reported as an error with code 1.
                if (prejob == null)
                {
                    ack = false;
                    errcode = 1;
                    err_info.add_err(errcode, prjid);
                }
            }
            err_info.acka = ack;
            // prjid stays empty, so the reply never names the decoded job.
            err_info.prjid = prjid;

            class_S16F5.EncodeS16F6(ref smsg1, err_info);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            info.clear();
            return err;
        }

    }
}
