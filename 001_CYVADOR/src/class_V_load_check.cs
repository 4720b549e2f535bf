/*
 * Resolves the names that the loaded definition tables refer to into numeric IDs, and checks that
 * each one exists. Linked-variable names of EC, SV and DV entries become VIDs, and alarm CE-on and
 * CE-off names become CEIDs. CE report names become RPIDs, and report variable names become VIDs,
 * each written back into its entry's ID list. Each unresolved name is logged through EngAPI.OutLog
 * and makes the result negative. The tables must be loaded first, since a name may point into
 * another table.
 */
using PRILAVEL_LIB;
using PRILAVEL_DATA;
using DSHMSG_LIB;
using CYVADOR_LIB;

namespace CYVADOR
{
    internal class class_V_load_check
    {
        /// <summary>
        /// Checks EC, SV and DV entries in that order, and returns the first nonzero result without
        /// checking the later tables.
        /// </summary>
        public static int link_var_check()
        {
            int ret = 0;

            ret = check_EC_info();
            if( ret != 0 )
                return ret;

            ret = check_SV_info();
            if( ret != 0 )
                return ret;

            ret = check_DV_info();

            return ret;
        }

        //----- EC_linkv check
        static int check_EC_info()
        {
            int ret= 0;
            int i ;
            // Scans every slot up to max_count, skipping empty slots and variables with no links.
            // The scan stops at the first entry with an unresolved link.
            for( i = 0 ; i < EngAPI.M_EC.max_count ; i++ )
            {
                 if( EngAPI.M_EC.v_info_tab [ i ] != null )
                 {
                     if( EngAPI.M_EC.v_info_tab [ i ].link_v_count != 0 )
                     {
                          ret = check_v_info (EngAPI.M_EC.v_info_tab [ i ] , class_vconf.CMD_EC) ;
                          if( ret < 0 )
                               break;
                     }
                 }
            }
            return ret;
        }

        //----- SV_linkv check
        static int check_SV_info()
        {
            int ret= 0;
            int   i ;
            for( i = 0 ; i < EngAPI.M_SV.max_count ; i ++)
            {
                 if( EngAPI.M_SV.v_info_tab [ i ] != null )
                 {
                     if( EngAPI.M_SV.v_info_tab [ i ].link_v_count != 0 )
                     {
                          ret = check_v_info (EngAPI.M_SV.v_info_tab [ i ] , class_vconf.CMD_SV ) ;
                          if( ret < 0 )
                               break;
                     }
                 }
            }
            return ret ;
        }

        //----- DV_linkv check
        static int check_DV_info()
        {
            int ret = 0;
            int i;
            for( i = 0 ; i < EngAPI.M_DV.max_count ; i ++)
            {
                 if( EngAPI.M_DV.v_info_tab [ i ] != null )
                 {
                     if( EngAPI.M_DV.v_info_tab [ i ].link_v_count != 0 )
                     {
                          ret = check_v_info (EngAPI.M_DV.v_info_tab [ i ] , class_vconf.CMD_DV ) ;
                          if( ret < 0 )
                               break;
                     }
                 }
            }
            return ret ;
        }

        /// <summary>
        /// Resolves each linked name of one variable and writes the VID into link_vid_list at the
        /// same index. It keeps going after a miss, so every missing name is logged. It returns 0
        /// if all names resolved and a negative value if any failed.
        /// </summary>
        static int check_v_info ( TV_INFO info , int cmd)
        {
            int i ;
            int ret;
            int err_flag = 0;
            uint VID;

            if( info.link_v_count == 0 )
                  return 0;

            for( i = 0 ; i < info.link_v_count ; i++ )
            {
                  string vname = info.link_vname_list [ i ];
                  // An empty name ends the list early, leaving the later link_vid_list slots as
                  // they were.
                  if( vname == "")
                        break;
                  // Reset before each lookup, so a name that is not found stores 0 rather than the
                  // previous link's VID.
                  VID = 0;
                  ret = get_vid_by_vname( vname , ref VID , cmd);
                  // ORing keeps the sign bit once any lookup fails: 0 | -1 = -1, and -1 | 0 = -1.
                  err_flag |= ret;
                  if( ret < 0 )
                  {
                      EngAPI.OutLog(  "???  vname= " + info.name + " - link v name " 
                                      + vname + " not found");
                  }
                  info.link_vid_list [ i ] = VID;
            }

            return err_flag ;
        }

        /// <summary>
        /// Looks the name up in the EC table, then SV, then DV, and the first table that has it
        /// wins. So a name defined in both EC and SV resolves to the EC ID. Returns 0 on an EC or
        /// SV hit, and otherwise the DV lookup's result.
        /// </summary>
        static int get_vid_by_vname( string vname  , ref uint id , int cmd)

        {
            int ret = 0;
            ret = EngAPI.M_EC.get_id_by_name ( vname , ref id );
            if( ret >= 0)
                return 0;

            ret = EngAPI.M_SV.get_id_by_name ( vname , ref id );
            if( ret >= 0)
                return 0;

            ret = EngAPI.M_DV.get_id_by_name ( vname , ref id );

            return ret ;

        }

        /// <summary>
        /// Resolves each alarm's CE-on and CE-off names to CEIDs and stores them in ceid_on and
        /// ceid_off; an empty name is skipped. Missing names are logged and make the result
        /// negative, but the scan goes on.
        /// </summary>
        public static int al_ce_check()
        {
            uint CEID = 0;
            int ret = 0;
            int err_flag = 0;
            int i;
            for( i = 0 ; i < EngAPI.M_AL.max_count ; i ++ )
            {
                TAL_INFO tmp_al_info = EngAPI.M_AL.al_info_tab [ i ];
                if( tmp_al_info != null )
                {
                    if( tmp_al_info.ceon_name != "" )
                    {
                        ret = EngAPI.M_CE.get_id_by_name ( tmp_al_info.ceon_name , ref CEID );
                        err_flag |= ret;
                        if( ret < 0 )
                        {
                            EngAPI.OutLog("???  al name : " + tmp_al_info.name + " - "
                                   + tmp_al_info.ceon_name + " not found");
                        } else
                        {
                            // Only a found CEID is stored, so a miss leaves ceid_on unchanged
                            // rather than writing the last CEID.
                            EngAPI.M_AL.al_info_tab [ i ].ceid_on  = CEID ;
                        }
                    }

                    if( tmp_al_info.ceoff_name != "" )
                    {
                        ret = EngAPI.M_CE.get_id_by_name ( tmp_al_info.ceoff_name , ref CEID );
                        err_flag |= ret;
                        if( ret < 0 )
                        {
                            EngAPI.OutLog("???  al_ce_check() : " + tmp_al_info.ceoff_name + " not found");
                        } else
                        {
                            EngAPI.M_AL.al_info_tab [ i ].ceid_off  = CEID ;
                        }
                    }
                }
            }
            return err_flag ;
        }

        /// <summary>
        /// For each event, resolves its rp_count report names and stores each report's rpid in
        /// rpid_list at the same index. A name that resolves but has no TRP_INFO for its RPID is
        /// also logged and counted as a failure.
        /// </summary>
        public static int ce_rp_check()
        {
            uint RPID = 0;
            int err_flag = 0;
            int ret = 0;
            TRP_INFO rp_info;
            TCE_INFO ce_info;
            int link_rp_count;
            int i , ii;
            for( i = 0 ; i < EngAPI.M_CE.max_count ; i++ )
             {
                 ce_info = EngAPI.M_CE.ce_info_tab [ i ] ;
                 if( ce_info != null )
                 {
                    link_rp_count = ce_info.rp_count ;
                    if( link_rp_count != 0 )
                    {
                        for( ii = 0 ; ii < link_rp_count ; ii ++ )
                        {
                            ret = EngAPI.M_RP.get_id_by_name (ce_info.rpname_list [ ii ] , ref RPID );
                            err_flag |= ret ;
                            if( ret < 0 )
                            {
                               EngAPI.OutLog("CE name= " + ce_info.name + " : link RP name "
                                                  + ce_info.rpname_list [ ii ] + " not found");
                            } else
                            {
                               rp_info = EngAPI.M_RP.get_TRP_INFO ( RPID ) ;
                               if( rp_info == null )
                               {
                                   ret = -1;
                                   err_flag |= ret ;
                                   EngAPI.OutLog("CE name= " + ce_info.name + " : link RP name "
                                                  + ce_info.rpname_list [ ii ] + " not found");
                               } else
                               {
                                   // The stored ID is taken from the report record itself, after
                                   // the lookup has shown the record exists.
                                   ce_info.rpid_list [ ii ] = rp_info.rpid ;
                               }
                            }
                        }
                    }
                 }
             }

             return err_flag ;
        }

        /// <summary>
        /// Resolves every report's variable names through get_vid_by_vname, so a report may name
        /// EC, SV or DV variables, and stores each VID in vid_list. Misses are logged and make the
        /// result negative.
        /// </summary>
        public static int rp_v_check()
        {
            uint VID = 0;
            int err_flag = 0;
            int ret = 0;
            TRP_INFO rp_info;
            int link_v_count;
            int  i , ii ;

            for( i = 0 ; i < EngAPI.M_RP.max_count ; i++ )
             {
                 rp_info = EngAPI.M_RP.rp_info_tab [  i ] ;
                 if( rp_info != null )
                 {
                     link_v_count = rp_info.v_count ;
                     if( link_v_count != 0 )
                     {
                         for( ii = 0 ; ii < link_v_count ; ii++ )
                         {
                             ret = get_vid_by_vname( rp_info.vname_list [ ii ]  , ref VID , 0);
                             err_flag |= ret ;
                             if( ret < 0 )
                             {
                               EngAPI.OutLog("RP name= " + rp_info.name + " : link v name "
                                                  + rp_info.vname_list [ ii ] + " not found");
                             } else
                             {
                                EngAPI.M_RP.rp_info_tab [ i ].vid_list [ ii ] = VID ;

                             }
                         }
                     }
                 }
             }

             return err_flag ;
        }
        public class_V_load_check()
        {
        }

    }
}
