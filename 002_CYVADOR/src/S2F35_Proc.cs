/*
 * Applies S2F35 event-to-report links and answers S2F36 with ack 0 or 1. Work is done in two
 * passes: every CEID and every RPID named is looked up first, and an event is changed only if all
 * of them exist, so a refused request leaves the table unchanged. Each listed event then has its
 * report list replaced, with each report's name stored next to its id.
 */
namespace CYVADOR
{
    public class S2F35_Proc
    {
        public static int S2F35_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0, ack = 0;
            DSHMSG rsp;
            TCE_INFO info;

            rsp = new DSHMSG();

            TCE_LIST reqlist = new TCE_LIST();

            ret = class_S2F35.DecodeS2F35 ( ref smsg, ref reqlist );

            if ( ret == 0 )
            {
                // An empty request changes nothing and is answered with ack 0.
                if ( reqlist.count > 0 )
                {
                    // check all CEIDs and RPIDs first
                    for ( int x = 0; x < reqlist.count; x++ )
                    {
                        info = EngAPI.M_CE.get_TCE_INFO ( reqlist.ce_list[x].ceid );
                        if ( info == null )
                        {
                            ack = 1;
                            break;
                        }

                        // A missing RPID breaks only the inner loop, but the ack of 1 it sets
                        // still stops the second pass.
                        if ( reqlist.ce_list[x].rp_count > 0 )
                        {
                            for ( int y = 0; y < reqlist.ce_list[x].rp_count; y++ )
                            {
                                TRP_INFO rp = EngAPI.M_RP.get_TRP_INFO ( reqlist.ce_list[x].rp_list[y] );
                                if ( rp == null )
                                {
                                    ack = 1;
                                    break;
                                }
                            }
                        }
                    }

                    if ( ack == 0 )
                    {
                        for ( int x = 0; x < reqlist.count; x++ )
                        {
                            uint ceid = reqlist.ce_list[x].ceid;

                            info = EngAPI.M_CE.get_TCE_INFO ( ceid );
                            // Clearing first means an event sent with no reports ends with
                            // rp_count 0 and no report ids, which removes its links.
                            info.rp_count = 0;
                            info.rpid_list = null;

                            if ( reqlist.ce_list[x].rp_count > 0 )
                            {
                                info.rp_count = reqlist.ce_list[x].rp_count;
                                info.rpid_list = new uint[info.rp_count];
                                info.rpname_list = new string[info.rp_count];

                                for ( int y = 0; y < info.rp_count; y++ )
                                {
                                    info.rpid_list[y] = reqlist.ce_list[x].rp_list[y];
                                    // Every RPID was found in the first pass, so this lookup is
                                    // expected to return a record.
                                    info.rpname_list[y] = EngAPI.M_RP.get_TRP_INFO ( info.rpid_list[y] ).name;
                                }
                            }

                            EngAPI.M_CE.set ( ceid, info );
                        }
                        // Set once after the whole request is applied, to signal that event links
                        // changed.
                        class_CE.v_change = 1;
                    }
                }
            }
            else ack = 1;

            class_S2F35.EncodeS2F36 ( ref rsp, ack );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqlist.clear();

            return ret;
        }
    }
}
