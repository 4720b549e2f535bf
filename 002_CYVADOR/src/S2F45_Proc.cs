/*
 * Applies S2F45 variable limit definitions and answers S2F46. An empty request clears the limits
 * of every equipment constant, status variable and data variable. Otherwise each listed variable
 * must exist and have a format that takes limits, and its limits are replaced by the requested
 * ones. Processing stops at the first failure, and the reply then carries vlaack 1 with one error
 * entry naming the variable and an lvack code.
 */
namespace CYVADOR
{
    public class S2F45_Proc
    {
        public static int S2F45_r_proc ( ref DSHMSG smsg, int trid )
        {
            // ch holds the lvack code for the error entry. It is 1 for an unknown variable and
            // also when decoding fails, 2 for a format that cannot take limits, and 4 when the
            // limit table refuses a limit.
            int j = 0, ret = 0, ch = 1;

            DSHMSG rsp;
            TLIMIT_LIST reqlist = new TLIMIT_LIST();
            TLIMIT_ERR_LIST errlist = new TLIMIT_ERR_LIST();
            TLIMIT_INFO tli = new TLIMIT_INFO();
            // uint.MaxValue stays in place when no variable was reached, so it is the vid reported
            // when decoding fails.
            uint chvid = uint.MaxValue;

            rsp = new DSHMSG();

            ret = class_S2F45.DecodeS2F45 ( ref smsg, ref reqlist );

            // The loop runs once, and break jumps to the error reporting below it.
            while ( true )
            {
                if ( ret < 0 ) { j = 1; break; }

                if ( reqlist.vid_count == 0 ) { clear_all_vid_limit(); j = 0; }

                else
                {
                    for ( int x = 0; x < reqlist.vid_count; x++ )
                    {
                        chvid = reqlist.limit_list[x].vid;

                        TV_INFO info = class_V.get_TV_INFO ( chvid );

                        if ( info == null ) { j = 1; ch = 1; break; }

                        ret = check_limit_v_format ( info.format );
                        if ( ret < 0 ) { j = 1; ch = 2; break; }

                        // Limits are cleared before the new ones are added. A later failure
                        // therefore leaves this variable with only the limits added so far, and
                        // variables handled earlier stay changed.
                        info.limit.clear();

                        for ( int y = 0; y < reqlist.limit_list[x].limitid_count; y++ )
                        {
                            TLIMIT_ID_INFO lid = reqlist.limit_list[x].limitid_list[y];

                            ret = info.limit.add_limitid ( lid.limit_id, lid.upperdb, lid.lowerdb );
                            if ( ret < 0 ) { j = 1; ch = 4; break; }
                        }
                        if ( j != 0 ) break;
                    }
                }

                errlist.vlaack = j;
                break;
            }
            if ( j != 0 )
            {
                errlist.vlaack = j;
                errlist.err_count = 1;
                errlist.limit_list = new TLIMIT_ERR_INFO[1];
                errlist.limit_list[0] = new TLIMIT_ERR_INFO();
                errlist.limit_list[0].vid = chvid;
                errlist.limit_list[0].lvack = ch;
            }

            ret = class_S2F45.EncodeS2F46 ( ref rsp, errlist );

            // A reply is sent only if encoding succeeded; otherwise the encode error is returned.
            if ( ret >= 0 ) ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            tli.Dispose();
            errlist.clear();

            return ret;
        }

        /// <summary>
        /// For each of the EC, SV and DV tables, fetches up to max_count ids and clears the limits
        /// of every id that resolves to a record. Slots with no record are skipped.
        /// </summary>
        public static void clear_all_vid_limit()
        {
            uint[] idlist;
            int i;
            TV_INFO info;

            idlist = new uint[EngAPI.M_EC.max_count];
            EngAPI.M_EC.get_id_list ( idlist, EngAPI.M_EC.max_count );
            i = 0;

            while ( i < EngAPI.M_EC.max_count )
            {
                info = EngAPI.M_EC.get_TV_INFO ( idlist[i] );
                if ( info != null ) info.limit.clear();
                i++;
            }

            idlist = new uint[EngAPI.M_SV.max_count];
            EngAPI.M_SV.get_id_list ( idlist, EngAPI.M_SV.max_count );
            i = 0;
            while ( i < EngAPI.M_SV.max_count )
            {
                info = EngAPI.M_SV.get_TV_INFO ( idlist[i] );
                if ( info != null ) info.limit.clear();
                i++;
            }

            idlist = new uint[EngAPI.M_DV.max_count];
            EngAPI.M_DV.get_id_list ( idlist, EngAPI.M_DV.max_count );
            i = 0;
            while ( i < EngAPI.M_DV.max_count )
            {
                info = EngAPI.M_DV.get_TV_INFO ( idlist[i] );
                if ( info != null ) info.limit.clear();
                i++;
            }
        }

        /// <summary>
        /// Returns -1, refusing limits, for list, ASCII, JIS8 and boolean formats; every other
        /// format returns 0.
        /// </summary>
        private static int check_limit_v_format ( int format )
        {
            if ( format == (int)DATA_TYPE.LIST ||
                 format == (int)DATA_TYPE.ASCII ||
                 format == (int)DATA_TYPE.JIS8 ||
                 format == (int)DATA_TYPE.BOOLEAN )
                return -1;

            return 0;
        }
    }
}
