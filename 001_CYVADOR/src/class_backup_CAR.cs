/*
 * Writes a backup of every carrier record. While holding class_CAR's mutex, it builds a stream
 * S_CAR, function F_CAR message shaped as a two-item list: a timestamp string and a list of
 * encoded carriers. After releasing the mutex, it rotates the generation files and writes the
 * message as generation 0. Nothing is written when an encode fails, and the message buffer is
 * freed in every case.
 */
using System;

namespace CYVADOR
  {
  class class_backup_CAR
    {
    public static int BUFF_SIZE = 65536 ;  // DEFAULT AS 65K

    public static void backup_info()  // 158
      {
      int val ;
      int ret = 0 ;
      class_CAR.get_mutex() ;
      DSHMSG smsg = new DSHMSG();
      HSMS_LIB.setup_DSHMSG( ref smsg, class_backup.S_CAR, class_backup.F_CAR, 0, BUFF_SIZE ) ;
      DateTime curr_time = DateTime.Now ;
      // 16 digits ending in hundredths of a second.
      string timestamp = curr_time.ToString( "yyyyMMddHHmmssff" ) ;
      // L, 2
      HSMS.D_PutITEM_L( ref smsg, 2 ) ;
      // A, TIME STAMP
      HSMS.D_PutITEM_A( ref smsg, timestamp ) ;

      // L,NUMBER OF CARRIERS
      val = EngAPI.M_CAR.get_id_count() ;
      HSMS.D_PutITEM_L( ref smsg, val ) ;

      int remain = val ;
      // Scans every slot and skips those with no carrier id. The loop ends at the last slot, on a
      // failed encode, or once remain drops below zero.
      for ( int i = 0 ; i < EngAPI.M_CAR.max_count ; i++ )
        {
        if ( remain < 0 ) break ;
        if ( EngAPI.M_CAR.carid_list[i] == null ) continue ;

        var carid  = EngAPI.M_CAR.carid_list[i] ;
        var rd  = EngAPI.M_CAR.get_TCAR_INFO( carid ) ;
        ret = do_backup_car( ref smsg, rd ) ;
        if ( ret < 0 ) break ;
        remain-- ;
        } // for

      class_CAR.rls_mutex() ;
      if ( ret >= 0 )
        {
        class_backup.shift_backup_file( class_backup.BE_CAR ) ;
        var fname = class_backup.get_backup_file_name( class_backup.BE_CAR, 0 ) ;
        class_backup.write_backup_file( fname, ref smsg ) ;

        disp_DSHMSG.disp_msg_detail( ref smsg, "backup" ) ;
        }

      HSMS_LIB.free_DSHMSG( ref smsg ) ;
      }

    public static int do_backup_car( ref DSHMSG smsg, TCAR_INFO info )
      {
      return class_CAR_lib.EncodeTCAR_INFO( ref smsg, info ) ;
      }
    }
  }
