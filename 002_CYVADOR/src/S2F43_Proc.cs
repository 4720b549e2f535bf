/*
 * Applies S2F43 spool settings and answers S2F44. Each decoded stream/function pair is checked
 * with check_spool_SF, which admits only S5F1 and S6F11, and accepted pairs are added to the
 * engine's spool table one at a time. rsack is 1 when decoding fails or a pair is refused.
 */
namespace CYVADOR 
{
    public class S2F43_Proc
    {
        /// <summary>
        /// Configures spooling from S2F43; the current spool table is cleared before the new
        /// entries are added, and put back when a pair is refused.
        /// </summary>
        public static int S2F43_r_proc ( ref DSHMSG smsg, int trid )
        {
            int j = 0, ret = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TSPOOL_INFO reqlist = new TSPOOL_INFO();
            TSPOOL_ERR_INFO ERlist = new TSPOOL_ERR_INFO();

            ret = class_S2F43.DecodeS2F43 ( ref smsg, ref reqlist ) ;
            // A decode failure skips every table change and sends rsack 1 with no error entries.
            if ( ret != 0 ) ERlist.rsack = 1;

            if ( ret == 0 )
            {
                // The old array and count are kept so the table can be pointed back at them if a
                // pair is refused.
                TSTRE_INFO[] old_list = EngAPI.M_SPOOL.spool_tab.stre_list;
                int old_count = EngAPI.M_SPOOL.spool_tab.s_count;
                EngAPI.M_SPOOL.clear();
                // Stops at the first unsupported stream/function pair and reports that one pair
                // with the UNSUPPORTED code; the table the request found is then put back.
                for ( int x = 0; x < reqlist.s_count; x++ )
                {
                    int stream = reqlist.stre_list[x].stream;
                    // A stream listed with no functions adds nothing to the table.
                    if ( reqlist.stre_list[x].f_count > 0 )
                    {
                        for ( int y = 0; y < reqlist.stre_list[x].f_count; y++ )
                        {
                            int function = reqlist.stre_list[x].func_list[y];
                            ret = check_spool_SF ( stream, function );
                            if ( ret < 0 )
                            {
                                ERlist.stre_list = new TSTRE_ERR_INFO[1];
                                ERlist.stre_list[0] = new TSTRE_ERR_INFO();
                                ERlist.stre_list[0].flag = 1;
                                ERlist.err_count = 1;
                                ERlist.stre_list[0].strack = (int)SPOOL_STRACK_CODE.UNSUPPORTED;
                                ERlist.stre_list[0].stream = stream;
                                ERlist.stre_list[0].f_count = 1;
                                ERlist.stre_list[0].func_list = new int[1];
                                ERlist.stre_list[0].func_list[0] = function;
                                j = 1;
                                break;
                            }
                            // Pairs accepted before a refusal are added to the cleared table, but
                            // that table is replaced when the old list is put back.
                            ret = EngAPI.M_SPOOL.spool_tab.add_spool_SF ( stream, reqlist.stre_list[x].func_list[y] );
                        }
                    }
                    // rsack is written after each stream. j stays 0 until a refusal, so a fully
                    // accepted request ends with rsack 0.
                    ERlist.rsack = j;

                    if ( j != 0 ) break;
                }
                if ( j != 0 )
                {
                    EngAPI.M_SPOOL.spool_tab.stre_list = old_list;
                    EngAPI.M_SPOOL.spool_tab.s_count = old_count;
                }
            }

            class_S2F43.EncodeS2F44(ref rsp, ERlist);

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqlist.clear();
            ERlist.clear();

            return ret;
        }

        /// <summary>
        /// Returns 0 only for stream 5 function 1 and stream 6 function 11. Every other pair gives
        /// -1, including any other function in stream 5 or 6.
        /// </summary>
        public static int check_spool_SF ( int s, int f )
        {
            if ( s != 5 && s != 6 ) return -1;

            else if ( s == 5 && f == 1 ) return 0;

            else if ( s == 6 && f == 11 ) return 0;

            return -1;
        }
    }
}
