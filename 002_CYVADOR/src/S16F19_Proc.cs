/*
 * Reports the state of every job held in EngAPI.M_PRJ in an S16F20 reply. Ids are first collected
 * into an array sized by max_count. Then each id's stored entry is fetched, and its state is
 * copied into a TPRJ_STATE.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S16F19_Proc
    {
        // ----------------------------------------------------------------------------
        // "S16F19" process job state request 
        // ----------------------------------------------------------------------------
        public static int S16F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);
            TPRJ_STATE_LIST state = new TPRJ_STATE_LIST();
            TPRJ_INFO prejob;
            int max_prj_no = EngAPI.M_PRJ.max_count;
            string[] prj_id_list = new string[max_prj_no];
            // get_id_list returns how many ids it filled, and only that many entries are built and
            // encoded. For example, with max_count 50 and three stored jobs, the state array has
            // 50 slots but count is 3, and EncodeS16F20 reads only the first three.
            int prj_no = EngAPI.M_PRJ.get_id_list(prj_id_list, max_prj_no);
            int err = 0;

            #region > state.count = prj_no;
            state.count = prj_no;

            // memory alloc
            state.prj_state_list = new TPRJ_STATE[max_prj_no];
            #endregion

            // get prjid and state frame construct...
            for (int i = 0; i < prj_no; i++)
            {
                state.prj_state_list[i] = new TPRJ_STATE();

                state.prj_state_list[i].prjid = prj_id_list[i];
                prejob = EngAPI.M_PRJ.get_TPRJ_INFO(prj_id_list[i]);
                state.prj_state_list[i].state = prejob.state;
            }

            class_S16F19.EncodeS16F20(ref smsg1, state);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            state.clear();
            return err;
        }

    }
}
