/*
 * Deletes every job id listed in an S16F17 request from EngAPI.M_PRJ and answers with S16F18. The
 * results of the individual deletes are not checked, so acka is true for any request that decodes,
 * even when some ids were never stored. The decoded list and the response are released after
 * sending, and the method returns the send result.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class S16F17_Proc
    {
        // ----------------------------------------------------------------------------
        // "S16F17" multi process job delete 
        // ----------------------------------------------------------------------------
        public static int S16F17_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);

            TPRJ_DEQ_INFO prj_list = new TPRJ_DEQ_INFO();
            TMPRJ_ERR_INFO prj_rsp = new TMPRJ_ERR_INFO();
            int i = 0;
            int err = 0;

            // ---- S16F17 Delete a list of processjob-- ----------------------
            //

            err = class_S16F17.DecodeS16F17(ref smsg, ref prj_list);
            if (err < 0)
            {
                // A decode failure sets acka to false, while success sets it to true.
                prj_rsp.acka = false;
            }
            else
            {
                prj_rsp.acka = true;
                
                // prj_count bounds the loop, so a list with zero ids deletes nothing and still
                // reports success.
                for (i = 0; i < prj_list.prj_count; i++)
                {
                    EngAPI.M_PRJ.delete(prj_list.prj_list[i]); // 2007/5/22 MODIFIED
                }
            }
            class_S16F17.EncodeS16F18(ref smsg1, prj_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            prj_list.clear();
            prj_rsp.Dispose();

            return err;
        }


    }
}
