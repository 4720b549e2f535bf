/*
 * Writes a backup of the CE records as a list holding a timestamp and a list of encoded records,
 * built in a BUFF_SIZE buffer under stream S_CE and function F_CE. Unlike the carrier backup,
 * class_CE's mutex is held only while each record is encoded, not across the whole walk. If any
 * encode fails, no file is written; the buffer is freed in every case.
 */
using System;

namespace CYVADOR
  {
  public class class_backup_CE
    {
    public static int BUFF_SIZE = 65536 ;  // DEFAULT AS 65K

    public static void backup_info()  // 158
      {
      int ret = 0 ;
      DSHMSG smsg ;
      smsg = new DSHMSG();

      HSMS_LIB.setup_DSHMSG( ref smsg, class_backup.S_CE, class_backup.F_CE, 0, BUFF_SIZE ) ;

      DateTime curr_time = DateTime.Now ;
      string timestamp = curr_time.ToString( "yyyyMMddHHmmssff" ) ;

      // L, 2
      HSMS.D_PutITEM_L( ref smsg, 2 ) ;

      // A, TIME STAMP
      HSMS.D_PutITEM_A( ref smsg, timestamp ) ;

      // L,NUMBER OF DATAS
      int num = EngAPI.M_CE.get_id_count();
      HSMS.D_PutITEM_L( ref smsg, num ) ;

      // Reads ceid_list[0] to ceid_list[num-1], the first get_id_count entries.
      for ( int i = 0 ; i < num ; i++ )      // 5.5200
        {
        uint ceid = EngAPI.M_CE.ceid_list[i];
        TCE_INFO info = EngAPI.M_CE.get_TCE_INFO( ceid ) ;
        ret = do_backup_ce( ref smsg, info ) ;
        if ( ret < 0 ) break ;
        }

      if ( ret >= 0 )
        {
        class_backup.shift_backup_file( class_backup.BE_CE ) ;
        var fname = class_backup.get_backup_file_name( class_backup.BE_CE, 0 ) ;
        class_backup.write_backup_file( fname, ref smsg ) ;

        disp_DSHMSG.disp_msg_detail( ref smsg, "backup" ) ;
        }
      HSMS_LIB.free_DSHMSG( ref smsg ) ;
      }

    public static int do_backup_ce( ref DSHMSG smsg, TCE_INFO info )
      {
      int ret = 0 ;
      class_CE.get_mutex() ;
      ret = class_CE_lib.EncodeTCE_INFO( ref smsg, info ) ;
      class_CE.rls_mutex() ;
      // Any negative encoder result becomes -1, which stops the loop in backup_info.
      if ( ret < 0 ) return -1 ;
      return 0 ;
      }
    }
  }
