using System.IO;

namespace CYVADOR
{
    //********************************************************
    //
    //              S2F43_Proc
    //
    //********************************************************
    public class S2F43_Proc
    {
        //******************************
        public static int SPOOL_FlAG;
        //******************************		
        //	Spooled Stream And Function Definition		//
        //		        Reset Spooling  
        public static int S2F43_r_proc(ref DSHMSG smsg, int trid)
        {
            // Handles an S2F43 spool request: the whole spool table is rebuilt from an accepted
            // request, and the first stream/function pair that is rejected stops the loop and
            // becomes the single entry of the S2F44 error list.
            int s, f;
            int rsack = 0;
            DSHMSG rsp_smsg = new DSHMSG();
            int ret = 0;
            TSPOOL_INFO spool = new TSPOOL_INFO();
            TSPOOL_ERR_INFO spool_err = new TSPOOL_ERR_INFO(0);

            // A failed decode skips the table update; rsack is 1 and the reply carries an empty
            // error list.
            ret = class_S2F43.DecodeS2F43(ref smsg, ref spool);
            if (ret != 0) spool_err.rsack = 1;
            if (ret == 0)
            {
                // The table is cleared before any entry is checked; a rejected pair puts back the
                // table the request found (clear gives the table a new stream array).
                TSTRE_INFO[] old_list = EngAPI.M_SPOOL.spool_tab.stre_list;
                int old_count = EngAPI.M_SPOOL.spool_tab.s_count;
                EngAPI.M_SPOOL.clear();

                for (int i = 0; i < spool.s_count; i++)
                {
                    s = spool.stre_list[i].stream;
                    // This is written on every pass with the same request count, not the number of
                    // streams actually added.
                    EngAPI.M_SPOOL.spool_tab.s_count = spool.s_count;
                    // A stream whose function count is zero adds nothing here and is not checked.
                    if (spool.stre_list[i].f_count > 0)
                    {
                        for (int n = 0; n < spool.stre_list[i].f_count; n++)
                        {
                            f = spool.stre_list[i].func_list[n];

                            // Check Spool Function
                            ret = check_spool_SF(s, f);
                            if (ret < 0) // Spool fail ?
                            {
                                // Only the first rejected pair is reported, because the inner loop
                                // breaks right after it.
                                spool_err.set_strack(s, 1); // unsupport stream
                                spool_err.add_err(s, f);

                                rsack = 1; // Invlaid Spooled Stream or Function
                                // This break leaves only the function loop; the check of rsack
                                // below ends the stream loop as well.
                                break;
                            }

                            // Add Spooled Stream And Function
                            ret = EngAPI.M_SPOOL.spool_tab.add_spool_SF(s, spool.stre_list[i].func_list[n]);
                        }
                    }
                    spool_err.rsack = rsack;
                    if (rsack != 0)
                        break;
                }
                if (rsack != 0)
                {
                    EngAPI.M_SPOOL.spool_tab.stre_list = old_list;
                    EngAPI.M_SPOOL.spool_tab.s_count = old_count;
                }
            }
            // The reply is encoded and sent on every path, including a failed decode.
            class_S2F43.EncodeS2F44(ref rsp_smsg, spool_err);

            // Send Response Message (S2F44)
            ret = EngAPI.SendResponse(ref rsp_smsg, (uint)trid);

            spool.clear();
            spool_err.clear();

            return ret;
        }


        //******************************
        // Check Spool SF
        public static int check_spool_SF(int s, int f)
        {
            // With SPOOL_FlAG at 0 every stream and function is accepted; otherwise only S5F1 and
            // S6F11 pass.
            if (SPOOL_FlAG == 0)
                return 0; // Spool All Stream And Function

            // Check Spool Stream And Function
            if (s != 5 && s != 6)
                return -1; // Fail
            if ((s == 5) && (f == 1))
                return 0; // Correct Spool Stream And Function
            if ((s == 6) && (f == 11))
                return 0; // Correct Spool Stream And Function

            return -1;
        }
        //******************************
    }
}
