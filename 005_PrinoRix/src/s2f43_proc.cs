/*
 * Applies a spool setup request. The decoded streams and functions replace the spool table in
 * EngAPI.M_SPOOL one stream and function at a time, and S2F44 reports the acknowledge with at most
 * one rejected stream and function. A pair is stored only after check_spool_SF accepts it, and the
 * first rejection stops both loops. A refused request puts back the stream list and count saved
 * before the clear.
 */
using CYVADOR;

namespace PrinoRix
{
    class s2f43_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S2F43: Reset Stream and Function(Spooling)      	Received
        //------------------------------------------------------------------
        public static void s2f43(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S2F43 Reset Stream and Function(Spooling)");
            
            int sts, sfcd;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            int s, f;
            TSPOOL_INFO spool_info = new TSPOOL_INFO();
            TSPOOL_ERR_INFO spool_err_info = new TSPOOL_ERR_INFO(0);

            sts = class_S2F43.DecodeS2F43(ref smsg, ref spool_info);
            // A failed decode leaves the spool table untouched and replies with the error info as
            // it was constructed.
            if (sts == 0)
            {
                disp_spool.disp_DshSpool(spool_info);
                // The existing spool settings are dropped before the new set is applied, so the
                // request replaces rather than merges; a refused request puts them back.
                TSTRE_INFO[] old_list = EngAPI.M_SPOOL.spool_tab.stre_list;
                int old_count = EngAPI.M_SPOOL.spool_tab.s_count;
                EngAPI.M_SPOOL.clear();
                EngAPI.M_SPOOL.spool_tab.s_count = spool_info.s_count;
                for (int i = 0; i < spool_info.s_count; i++)
                {
                    s = spool_info.stre_list[i].stream;
                    if (spool_info.stre_list[i].f_count > 0)
                    {
                        for (int j = 0; j < spool_info.stre_list[i].f_count; j++)
                        {
                            f = (spool_info.stre_list[i].func_list[j]);

                            sfcd = check_spool_SF(s, f);
                            if (sfcd < 0)//** not supported **
                            {
                                // The first rejected stream and function are the only error
                                // entry, with strack 1.
                                spool_err_info.set_strack(s, 1);
                                spool_err_info.add_err(s, f);
                                ack = 1;
                                break;
                            }
                            else
                            {
                                // The acknowledge is read again for each accepted pair. A nonzero
                                // formAckSet value therefore still lets the current stream's pairs
                                // be added, but stops at the end of that stream and triggers the
                                // restore.
                                ack = formAckSet.get_ack_data(formAckSet.ACK_S2F43); //** intentionary error
                                sts = EngAPI.M_SPOOL.spool_tab.add_spool_SF(s, spool_info.stre_list[i].func_list[j]);
                            }
                        }
                    }
                    // rsack is written after each stream, so it holds the acknowledge of the last
                    // stream processed.
                    spool_err_info.rsack = ack;
                    if (ack != 0)
                    {
                        break; //** for i
                    }
                }
                // The restore assigns back the list reference and count that were saved before
                // clear was called.
                if (ack != 0)
                {
                    EngAPI.M_SPOOL.spool_tab.stre_list = old_list;
                    EngAPI.M_SPOOL.spool_tab.s_count = old_count;
                }
            }

            class_S2F43.EncodeS2F44(ref rmsg, spool_err_info);
            EngAPI.SendResponse(ref rmsg, trid);
        }

        public static int check_spool_SF(int s, int f)
        {
            return -1;
        }
    }
}
