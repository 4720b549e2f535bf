/*
 * Stores each job decoded from an S16F15 request in EngAPI.M_PRJ and answers with S16F16, listing
 * which ids were stored and which failed. Jobs are handled one by one. A failed store adds an
 * error entry and clears acka but does not stop the loop, so later jobs are still stored.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    public class S16F15_Proc
    {
        // ----------------------------------------------------------------------------
        // "S16F15" multi process job upload 
        // ----------------------------------------------------------------------------
        public static int S16F15_r_proc(ref DSHMSG smsg, int trid)
        {
            bool ack = true;
            DSHMSG smsg1 = default(DSHMSG);

            string prjid = "";
            int errcode = 1;
            int err = 0;

            TPRJ_LIST prj = new TPRJ_LIST();
            TPRJ_INFO prj1;
            TMPRJ_ERR_INFO prj_rsp = new TMPRJ_ERR_INFO();




            err = class_S16F15.DecodeS16F15(ref smsg, ref prj);
            if (err < 0)
            {
                // fail
                ack = false;

                // A decode failure yields exactly one error, with code 1 and empty text, and no id
                // list.
                prj_rsp.err_count = 1;
                prj_rsp.err_list.err_list = new TERR_INFO[1];
                prj_rsp.err_list.err_list[0] = new TERR_INFO();
                prj_rsp.err_list.err_list[0].errcode = errcode;
                prj_rsp.err_list.err_list[0].errtext = "";
                
            }
            else
            {
                if(prj.prj_count > 0)
                {
                    // The array is sized for every job, but only the first prj_count slots are
                    // filled, one per successful store. For example, three jobs where the second
                    // fails give ["a", "c", null], prj_count 2, err_count 1 with text "b", and
                    // acka false.
                    prj_rsp.prj_list = new string[prj.prj_count];
                    for (int i = 0; i < prj.prj_count; i++)
                    {
                        // delete previous fil 
                        prjid = prj.prj_list[i].prjid;
                        prj1 = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
                        // Any entry already held under this prjid is cleared before the new job
                        // replaces it.
                        if (prj1 != null) prj1.clear();

                        err = EngAPI.M_PRJ.set(prjid, prj.prj_list[i]);
                        if (err < 0)
                        {
                            // The error array grows by one per failure. It is created with one
                            // slot for the first failure and resized to err_count + 1 after that,
                            // so its length equals err_count once the increment below runs.
                            if (prj_rsp.err_count == 0)
                            {
                                prj_rsp.err_list.err_list = new TERR_INFO[1];
                            }
                            else
                            {
                                Array.Resize(ref prj_rsp.err_list.err_list, prj_rsp.err_count + 1);
                            }
                            // Writes at index err_count, then advances err_count.
                            prj_rsp.err_list.err_list[prj_rsp.err_count] = new TERR_INFO();
                            prj_rsp.err_list.err_list[prj_rsp.err_count].errcode = errcode;
                            prj_rsp.err_list.err_list[prj_rsp.err_count].errtext = prjid;
                            prj_rsp.err_count++;
                            ack = false;
                        }
                        else
                        {
                            prj_rsp.prj_list[prj_rsp.prj_count++] = prjid;
                        }
                    }
                }

            }
            prj_rsp.acka = ack;

            class_S16F15.EncodeS16F16(ref smsg1, prj_rsp);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            prj.clear();
            return err;
        }

    }
}
