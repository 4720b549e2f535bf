/*
 * Applies S2F33 report definitions to the engine's report table and answers S2F34. An empty
 * request resets the whole table. A report sent with no variables is deleted. Otherwise the report
 * is created if unknown, and its variable list is replaced with the requested ids after each id is
 * checked to exist.
 */
namespace CYVADOR
{
    public class S2F33_Proc
    {
        public static int S2F33_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0, ack = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TRP_LIST reqlist = new TRP_LIST();

            ret = class_S2F33.DecodeS2F33 ( ref smsg, ref reqlist );

            if ( ret == 0 )
            {
                // Zero reports in the request means delete all: the table is reinitialised at its
                // current maximum count.
                if ( reqlist.count == 0 ) EngAPI.M_RP.init ( EngAPI.M_RP.max_count );
                else
                {
                    for ( int x = 0; x < reqlist.count; x++ )
                    {
                        uint rpid = reqlist.rp_list[x].rpid;

                        if ( reqlist.rp_list[x].count == 0 )
                        {
                            EngAPI.M_RP.delete ( rpid );
                        }
                        else
                        {
                            TRP_INFO info = EngAPI.M_RP.get_TRP_INFO ( rpid );

                            if ( info == null )
                            {
                                EngAPI.M_RP.allocate_id ( rpid );
                                info = EngAPI.M_RP.get_TRP_INFO ( rpid );
                            }
                            else
                            {
                                info.v_count = 0;
                                info.vid_list = new uint[0];
                                info.vname_list = new string[0];
                            }

                            info.v_count = reqlist.rp_list[x].count;
                            info.vid_list = new uint[info.v_count];

                            // The first unknown variable id sets ack 1 and stops the whole
                            // request. Reports set earlier in the loop stay changed, and the
                            // failing report is never passed to set.
                            for ( int y = 0; y < reqlist.rp_list[x].count; y++ )
                            {
                                TV_INFO vinfo = class_V.get_TV_INFO ( reqlist.rp_list[x].vid_list[y] );
                                if ( vinfo == null )
                                {
                                    ack = 1;
                                    break;
                                }
                                info.vid_list[y] = reqlist.rp_list[x].vid_list[y];
                            }
                            if ( ack != 0 ) break;

                            EngAPI.M_RP.set ( rpid, info );
                            // Raised after each report is stored, to signal that report
                            // definitions have changed.
                            class_Report.v_change = 1;
                        }
                    }
                }
            }
            else ack = 1;

            class_S2F33.EncodeS2F34 ( ref rsp, ack );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqlist.clear();

            return ret;
        }
    }
}
