/*
 * Stores the job decoded from an S16F11 request in EngAPI.M_PRJ under its prjid, inserting or
 * overwriting, and answers with S16F12. acka starts true and turns false when decoding or storing
 * fails; either failure adds one error of code 1 with the prjid as text. prjid stays empty if
 * decoding failed.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class S16F11_Proc
    {
        public static int S16F11_r_proc(ref DSHMSG smsg, int trid)
        {
            bool ack = true;
            DSHMSG smsg1 = default(DSHMSG);
            string prjid = "";
            int errcode = 1;
            int err = 0;

            TPRJ_INFO prj = new TPRJ_INFO();
            TPRJ_ERR_INFO prj_rsp = new TPRJ_ERR_INFO();

            // ---- S16F11 Upload a processjob to equipment -------------------
            //
            err = class_S16F11.DecodeS16F11(ref smsg, ref prj);
            if (err < -1)
            {
                // fail
                ack = false;
                prj_rsp.add_err(errcode, prjid);
            }
            else
            {
                prjid = prj_rsp.prjid = prj.prjid;

                // insert or over write (if file exist)
                err = EngAPI.M_PRJ.set(prj.prjid, prj);
                if (err < 0)
                {
                    ack = false;
                    errcode = 1;
                    prj_rsp.add_err(errcode, prjid);
                }


            }
            prj_rsp.acka = ack;
            // prjid is assigned again here so that the decode-failure path also sends it, as an
            // empty string.
            prj_rsp.prjid = prjid;

            class_S16F11.EncodeS16F12(ref smsg1, prj_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            prj.clear();
            return err;


        }

    }
}
