/*
 * Coordinates periodic backups of engine data. Each category (EC, SV, DV and others) has a BE_
 * index that selects its enable flag, its file-name prefix in top_name_list and its row of
 * generation file names in name_list. A background thread visits one index per 10 ms turn. When
 * that category's class reports v_change and its backup flag is set, the thread calls the matching
 * backup class, which encodes the data into a DSHMSG, rotates the generation files with
 * shift_backup_file and writes generation 0 through write_backup_file. setup_all_backup_file must
 * run before any backup so that name_list holds paths. backup_lock keeps the thread and backup_all
 * from writing at the same time, and a separate set of restore flags records which categories a
 * restore should cover.
 */
using System.Runtime.InteropServices;
using System.IO ;
using System.Threading ;

namespace CYVADOR
  {
  public class class_backup
    {
    /// <summary>
    /// Twelve per-category restore switches. RTC and POD have none, so the code-based restore-flag
    /// methods ignore those codes.
    /// </summary>
    public struct T_RESTORE_OPTION
      {
      public int EC_flag ;
      public int SV_flag ;
      public int DV_flag ;
      public int RP_flag ;
      public int CE_flag ;
      public int PP_flag ;
      public int FPP_flag ;
      public int RCP_flag ;
      public int PRJ_flag ;
      public int CJ_flag ;
      public int CAR_flag ;
      public int SUBST_flag ;
      } // T_RESTORE_OPTION

    /// <summary>
    /// BE_ indexes select entries in enable_list, top_name_list and name_list. The K_*_BKUP
    /// constants below use the same numbering.
    /// </summary>
    public const int BE_EC    =  0 ;
    public const int BE_SV    =  1 ;
    public const int BE_DV    =  2 ;
    public const int BE_RP    =  3 ;
    public const int BE_CE    =  4 ;
    public const int BE_PP    =  5 ;
    public const int BE_FPP   =  6 ;
    public const int BE_RCP   =  7 ;
    public const int BE_CAR   =  8 ;
    public const int BE_SUBST =  9 ;
    public const int BE_PRJ   = 10 ;
    public const int BE_CJ    = 11 ;
    public const int BE_RTC   = 12 ;
    public const int BE_POD   = 13 ;

    private const int MAX_BE_COUNT = 14 ;

    /// <summary>
    /// All zero at start, so the thread writes nothing until init_backup_flag or set_backup_flag
    /// enables a category.
    /// </summary>
    static private int[] enable_list = new int[ MAX_BE_COUNT ] ;

    /// <summary>
    /// Stream and function numbers that the backup classes pass to setup_DSHMSG: stream 99 for
    /// every category, with odd functions 1 to 23.
    /// </summary>
    public static int S_EC = 99 ;
    public static int F_EC = 1 ;

    public static int S_SV = 99 ;
    public static int F_SV = 3 ;

    public static int S_DV = 99 ;
    public static int F_DV = 5 ;

    public static int S_RP = 99 ;
    public static int F_RP = 7 ;

    public static int S_CE = 99 ;
    public static int F_CE = 9 ;

    public static int S_PP = 99 ;
    public static int F_PP = 11 ;

    public static int S_FPP = 99 ;
    public static int F_FPP = 13 ;

    public static int S_RCP = 99 ;
    public static int F_RCP = 15 ;

    public static int S_PRJ = 99 ;
    public static int F_PRJ = 17 ;

    public static int S_CJ = 99 ;
    public static int F_CJ = 19 ;

    public static int S_CAR = 99 ;
    public static int F_CAR = 21 ;

    public static int S_SUBST = 99 ;
    public static int F_SUBST = 23 ;

    public const int K_SLEEP = 100 ;
    public const int K_INT = 2 ;  // 2*100 = 200 millisecond
    public const int K_OFS = 1 ;

    /// <summary>
    /// This K_*_TIME numbering does not follow BE_; for example, K_PP_TIME is 3 while BE_PP is 5.
    /// </summary>
    public const int K_EC_TIME      = 0 ;
    public const int K_SV_TIME      = 1 ;
    public const int K_DV_TIME      = 2 ;
    public const int K_PP_TIME      = 3 ;
    public const int K_FPP_TIME     = 4 ;
    public const int K_RCP_TIME     = 5 ;
    public const int K_CAR_TIME     = 6 ;
    public const int K_SUBST_TIME   = 7 ;
    public const int K_CJ_TIME      = 8 ;
    public const int K_PRJ_TIME     = 9 ;
    public const int K_RTC_TIME     = 10 ;
    public const int K_POD_TIME     = 11 ;
    public const int K_RP_TIME      = 12 ;
    public const int K_CE_TIME      = 13 ;

    /// <summary>
    /// name_list is sized by MAX_GEN; both constants equal 4.
    /// </summary>
    public const int MAX_BACKUP_GENERATION = 4 ;
    public const int MAX_GEN = 4 ;

    public static string[] top_name_list =
    {
      "EC",
      "SV",
      "DV",
      "RP",
      "CE",
      "PP",
      "FPP",
      "RCP",
      "CAR",
      "SUBST",
      "PRJ",
      "CJ",
      "RTC",
      "POD"
    } ;

    /// <summary>
    /// Filled by setup_backup_file; entries stay null until then.
    /// </summary>
    public static string[,] name_list = new string[ MAX_BE_COUNT, MAX_GEN ] ;

    public const int K_EC_BKUP      =  0 ;
    public const int K_SV_BKUP      =  1 ;
    public const int K_DV_BKUP      =  2 ;
    public const int K_RP_BKUP      =  3 ;
    public const int K_CE_BKUP      =  4 ;
    public const int K_PP_BKUP      =  5 ;
    public const int K_FPP_BKUP     =  6 ;
    public const int K_RCP_BKUP     =  7 ;
    public const int K_CAR_BKUP     =  8 ;
    public const int K_SUBST_BKUP   =  9 ;
    public const int K_PRJ_BKUP     = 10 ;
    public const int K_CJ_BKUP      = 11 ;
    public const int K_RTC_BKUP     = 12 ;
    public const int K_POD_BKUP     = 13 ;
    public const int K_NO_OF_BKUP   = 14 ;

    /// <summary>
    /// Current restore settings, written and read by the restore-flag methods below.
    /// </summary>
    private static T_RESTORE_OPTION list ;

    public static void init_backup_flag( int flag )
      {
      for ( int i = 0 ; i < MAX_BE_COUNT ; i++ )
        {
        enable_list[i] = flag ;
        }
      }

    /// <summary>
    /// Returns -1 and changes nothing for an index outside 0 to 13.
    /// </summary>
    public static int set_backup_flag( int v_index, int flag )
      {
      if ( v_index < 0 || v_index >= MAX_BE_COUNT ) return -1 ;
      enable_list[v_index] = flag ;
      return 0 ;
      }

    public static int get_backup_flag( int v_index )
      {
      if ( v_index < 0 || v_index >= MAX_BE_COUNT ) return -1 ;
      return enable_list[v_index] ;
      }

    public static void init_backup_service()
      {
      // Returns without resetting abort_flag when no backup path is configured.
      if ( EngAPI.config.bkup_path == "" ) return ;
      abort_flag = 0 ;
      }

    private static Thread thread ;
    private static int abort_flag = 0 ;
    private static int active_flag = 0 ;
    private static readonly object backup_lock = new object() ;

    /// <summary>
    /// abort_flag is cleared before the start so that an earlier stop does not end the new thread
    /// at once.
    /// </summary>
    public static void start_backup_thread()
      {
      abort_flag = 0 ;
      thread = new Thread( backup_thread ) ;
      thread.Start() ;
      EngAPI.OutLog( " <thread>  backup_thread() start" ) ;
      }

    /// <summary>
    /// Flushes every pending change with backup_all, then asks the thread to end. It does not wait;
    /// get_active_flag drops to 0 once the loop has exited.
    /// </summary>
    public static void stop_backup_thread()
      {
      backup_all() ;
      abort_flag = 1 ;
      }

    /// <summary>
    /// 1 while backup_thread's loop runs, 0 before it starts and after it ends.
    /// </summary>
    public static int get_active_flag()
      {
      return active_flag ;
      }

    /// <summary>
    /// Each turn handles one index: 0 EC, 1 SV, 2 DV, 3 PP, 4 FPP, 5 RCP, 6 CAR, 7 SUBST, 8 CJ, 9
    /// PRJ, 12 RP, 13 CE. Indexes 10 and 11 have no branch and only sleep. A category is therefore
    /// checked once every 14 turns, roughly every 140 ms plus backup time.
    /// </summary>
    private static void backup_thread()
      {
      EngAPI.OutLog( " <thread>  backup_thread() start" ) ;
      active_flag = 1 ;
      int v_index = 0 ;
      int time_out = 10 ;
      while ( abort_flag == 0 )
        {
        // The lock covers only the check and the write, not the sleep, so backup_all can run
        // between turns.
        lock ( backup_lock )
        {
        if ( v_index == 0 )
          {
          // EC's change flag is cleared before its backup is written; the other branches clear
          // theirs afterwards. A change seen while a category's backup flag is 0 is still cleared,
          // so backup_all will not write it later either.
          if ( class_EC.v_change != 0 )
            {
            class_EC.v_change = 0 ;
            if ( get_backup_flag( BE_EC ) != 0 )
              class_backup_EC.backup_info() ;
            }
          }
        else if ( v_index == 1 )
          {
          if ( class_SV.v_change != 0 )
            {
            if ( get_backup_flag( BE_SV ) != 0 )
              class_backup_SV.backup_info() ;
            class_SV.v_change = 0 ;
            }
          }
        else if ( v_index == 2 )
          {
          if ( class_DV.v_change != 0 )
            {
            if ( get_backup_flag( BE_DV ) != 0 )
              class_backup_DV.backup_info() ;
            class_DV.v_change = 0 ;
            }
          }
        else if ( v_index == 13 )
          {
          if ( class_CE.v_change != 0 )
            {
            if ( get_backup_flag( BE_CE ) != 0 )
              class_backup_CE.backup_info() ;
            class_CE.v_change = 0 ;
            }
          }
        else if ( v_index == 12 )
          {
          if ( class_Report.v_change != 0 )
            {
            if ( get_backup_flag( BE_RP ) != 0 )
              class_backup_RP.backup_info() ;
            class_Report.v_change = 0 ;
            }
          }
        else if ( v_index == 3 )
          {
          if ( class_PP.v_change != 0 )
            {
            if ( get_backup_flag( BE_PP ) != 0 )
              class_backup_PP.backup_info() ;
            class_PP.v_change = 0 ;
            }
          }
        else if ( v_index == 4 )
          {
          if ( class_FPP.v_change != 0 )
            {
            if ( get_backup_flag( BE_FPP ) != 0 )
              class_backup_FPP.backup_info() ;
            class_FPP.v_change = 0 ;
            }
          }
        else if ( v_index == 5 )
          {
          if ( class_RCP.v_change != 0 )
            {
            if ( get_backup_flag( BE_RCP ) != 0 )
              class_backup_RCP.backup_info() ;
            class_RCP.v_change = 0 ;
            }
          }
        else if ( v_index == 6 )
          {
          if ( class_CAR.v_change != 0 )
            {
            if ( get_backup_flag( BE_CAR ) != 0 )
              class_backup_CAR.backup_info() ;
            class_CAR.v_change = 0 ;
            }
          }
        else if ( v_index == 7 )
          {
          if ( class_SUBST.v_change != 0 )
            {
            if ( get_backup_flag( BE_SUBST ) != 0 )
              class_backup_SUBST.backup_info() ;
            class_SUBST.v_change = 0 ;
            }
          }
        else if ( v_index == 8 )
          {
          if ( class_CJ.v_change != 0 )
            {
            if ( get_backup_flag( BE_CJ ) != 0 )
              class_backup_CJ.backup_info() ;
            class_CJ.v_change = 0 ;
            }
          }
        else if ( v_index == 9 )
          {
          if ( class_PRJ.v_change != 0 )
            {
            if ( get_backup_flag( BE_PRJ ) != 0 )
              class_backup_PRJ.backup_info() ;
            class_PRJ.v_change = 0 ;
            }
          }
        } // lock
        // Runs once: a 10 ms sleep followed by an abort check.
        for ( int i = 0 ; i < 1 ; i++ )
          {
          Thread.Sleep( time_out ) ;
          if ( abort_flag != 0 ) break ;
          } // for
        v_index ++ ;
        // Wraps from 13 back to 0.
        if ( v_index > 13 ) v_index = 0 ;
        } // while
      EngAPI.OutLog( " <thread>  backup_thread() end" ) ;
      active_flag = 0 ;
      } // backup_thread()

    /// <summary>
    /// Writes every category with a pending change, in the order EC, SV, DV, CE, RP, PP, FPP, RCP,
    /// CAR, SUBST, CJ, PRJ. Unlike the thread, it does not consult enable_list.
    /// </summary>
    public static void backup_all()
      {
      lock ( backup_lock )
      {
      if ( class_EC.v_change != 0 )
        {
        class_backup_EC.backup_info() ;
        class_EC.v_change = 0 ;
        }

      if ( class_SV.v_change != 0 )
        {
        class_backup_SV.backup_info() ;
        class_SV.v_change = 0 ;
        }

      if ( class_DV.v_change != 0 )
        {
        class_backup_DV.backup_info() ;
        class_DV.v_change = 0 ;
        }

      if ( class_CE.v_change != 0 )
        {
        class_backup_CE.backup_info() ;
        class_CE.v_change = 0 ;
        }

      if ( class_Report.v_change != 0 )
        {
        class_backup_RP.backup_info() ;
        class_Report.v_change = 0 ;
        }

      if ( class_PP.v_change != 0 )
        {
        class_backup_PP.backup_info() ;
        class_PP.v_change = 0 ;
        }

      if ( class_FPP.v_change != 0 )
        {
        class_backup_FPP.backup_info() ;
        class_FPP.v_change = 0 ;
        }

      if ( class_RCP.v_change != 0 )
        {
        class_backup_RCP.backup_info() ;
        class_RCP.v_change = 0 ;
        }

      if ( class_CAR.v_change != 0 )
        {
        class_backup_CAR.backup_info() ;
        class_CAR.v_change = 0 ;
        }

      if ( class_SUBST.v_change != 0 )
        {
        class_backup_SUBST.backup_info() ;
        class_SUBST.v_change = 0 ;
        }

      if ( class_CJ.v_change != 0 )
        {
        class_backup_CJ.backup_info() ;
        class_CJ.v_change = 0 ;
        }

      if ( class_PRJ.v_change != 0 )
        {
        class_backup_PRJ.backup_info() ;
        class_PRJ.v_change = 0 ;
        }
      } // lock
      }

    /// <summary>
    /// Joins the backup directory and fname with a backslash.
    /// </summary>
    public static string make_backup_file_name( string fname )
      {
      string top_dir = EngAPI.get_backup_dir() ;
      return( top_dir + "\\" + fname ) ;
      }

    public static void setup_all_backup_file()
      {
      for ( int i = 0 ; i < MAX_BE_COUNT ; i++ )
        {
        setup_backup_file( i, top_name_list[i] ) ;
        } 
      }

    /// <summary>
    /// Builds MAX_GEN names per category, where gen 0 is the newest. For example, index 0 and gen 2
    /// give the backup directory followed by EC_bkup2.bkp.
    /// </summary>
    public static void setup_backup_file( int index, string top_name )
      {
      for ( int gen = 0 ; gen < MAX_GEN ; gen++ )
        {
        name_list[index,gen] = make_backup_file_name( top_name ) + "_bkup" + gen.ToString() + ".bkp" ;
        }
      }

    /// <summary>
    /// Returns an empty string for an index or generation out of range, and null if
    /// setup_backup_file has not run for that index.
    /// </summary>
    public static string get_backup_file_name( int index, int gen )
      {
      if ( gen < 0 || gen >= MAX_GEN ) return "" ;
      if ( index < 0 || index >= MAX_BE_COUNT ) return "" ;
      return name_list[index,gen] ;
      }

    /// <summary>
    /// Moves every generation up one so that gen 0 is free for a new write. With MAX_GEN 4: bkup3
    /// is deleted, bkup2 becomes bkup3, bkup1 becomes bkup2 and bkup0 becomes bkup1. Missing files
    /// are skipped. Returns -1 only for a bad index.
    /// </summary>
    public static int shift_backup_file( int index )
      {
      if ( index < 0 || index >= MAX_BE_COUNT ) return -1 ;
      // REMOVE ANY EXISTING "bkup3.bkp" file
      for ( var i = MAX_GEN-1 ; i > 0 ; i-- ) 
        {
        var new_file = name_list[index, i ] ;
        if ( File.Exists( new_file ) ) File.Delete( new_file ) ;
        // RENAME "bkup2.bkp" file to "bkup3.bkp" file
        var old_file = name_list[index, i-1] ;
        if ( File.Exists( old_file ) ) File.Move( old_file, new_file ) ;
        }
      return 0 ;
      }

    /// <summary>
    /// Returns the newest existing generation, searching upward from gen 0, or an empty string when
    /// none exists. index must be 0 to 13.
    /// </summary>
    public static string get_effective_backup_file( int index ) 
      {
      for ( var i = 0 ; i < MAX_GEN ; i++ )
        {
        if ( File.Exists( name_list[index, i] ) ) 
          {
          return name_list[index, i] ;
          }
        }
      return "" ;
      }

    /// <summary>
    /// Writes a 4-byte little-endian length, then that many bytes copied from the unmanaged
    /// smsg.buffer, replacing any existing file. Always returns 0; file errors surface as
    /// exceptions.
    /// </summary>
    public static int write_backup_file( string fname, ref DSHMSG smsg )
      {
      FileStream handle = new FileStream( fname, FileMode.Create ) ;
      BinaryWriter writer = new BinaryWriter( handle ) ;

      byte[] tmp = new byte[4] ;
      // Each division moves the wanted byte to the bottom, and the byte cast keeps the low 8 bits.
      // For example, length 0x012345 is stored as 45 23 01 00.
      tmp[3] = (byte)(smsg.length / 0x1000000) ;
      tmp[2] = (byte)(smsg.length / 0x10000) ;
      tmp[1] = (byte)(smsg.length / 0x100) ;
      tmp[0] = (byte)(smsg.length & 0xff) ;
      writer.Write( tmp, 0, 4 ) ;

      byte[] data = new byte[smsg.length] ;
      Marshal.Copy( smsg.buffer, data, 0, smsg.length ) ;
      writer.Write( data, 0, smsg.length ) ;

      writer.Close() ;
      handle.Close() ;
      return 0 ;
      }

    public static void set_restore_flag( T_RESTORE_OPTION src )
      {
      list.EC_flag = src.EC_flag ;
      list.SV_flag = src.SV_flag ;
      list.DV_flag = src.DV_flag ;
      list.RP_flag = src.RP_flag ;
      list.CE_flag = src.CE_flag ;
      list.PP_flag = src.PP_flag ;
      list.FPP_flag = src.FPP_flag ;
      list.RCP_flag = src.RCP_flag ;
      list.PRJ_flag = src.PRJ_flag ;
      list.CJ_flag = src.CJ_flag ;
      list.CAR_flag = src.CAR_flag ;
      list.SUBST_flag = src.SUBST_flag ;
      }

    public static void get_restore_flag( ref T_RESTORE_OPTION dst )
      {
      dst.EC_flag   = list.EC_flag ;
      dst.SV_flag   = list.SV_flag ;
      dst.DV_flag   = list.DV_flag ;
      dst.RP_flag   = list.RP_flag ;
      dst.CE_flag   = list.CE_flag ;
      dst.PP_flag   = list.PP_flag ;
      dst.FPP_flag  = list.FPP_flag ;
      dst.RCP_flag  = list.RCP_flag ;
      dst.PRJ_flag  = list.PRJ_flag ;
      dst.CJ_flag   = list.CJ_flag ;
      dst.CAR_flag  = list.CAR_flag ;
      dst.SUBST_flag = list.SUBST_flag ;
      }

    public static void init_restore_flag( int flag )
      {
      list.EC_flag   = flag ;
      list.SV_flag   = flag ;
      list.DV_flag   = flag ;
      list.RP_flag   = flag ;
      list.CE_flag   = flag ;
      list.PP_flag   = flag ;
      list.FPP_flag  = flag ;
      list.RCP_flag  = flag ;
      list.PRJ_flag  = flag ;
      list.CJ_flag   = flag ;
      list.CAR_flag  = flag ;
      list.SUBST_flag = flag ;
      }


    /// <summary>
    /// Codes with no field in T_RESTORE_OPTION, such as BE_RTC and BE_POD, change nothing.
    /// </summary>
    public static void set_restore_flag( int bk_code, int flag )
      {
      if      ( bk_code == BE_EC )    list.EC_flag    = flag ;
      else if ( bk_code == BE_SV )    list.SV_flag    = flag ;
      else if ( bk_code == BE_DV )    list.DV_flag    = flag ;
      else if ( bk_code == BE_RP )    list.RP_flag    = flag ;
      else if ( bk_code == BE_CE )    list.CE_flag    = flag ;
      else if ( bk_code == BE_PP )    list.PP_flag    = flag ;
      else if ( bk_code == BE_FPP )   list.FPP_flag   = flag ;
      else if ( bk_code == BE_RCP )   list.RCP_flag   = flag ;
      else if ( bk_code == BE_PRJ )   list.PRJ_flag   = flag ;
      else if ( bk_code == BE_CJ )    list.CJ_flag    = flag ;
      else if ( bk_code == BE_CAR )   list.CAR_flag   = flag ;
      else if ( bk_code == BE_SUBST ) list.SUBST_flag = flag ;
      }

    public static int get_restore_flag( int bk_code )
      {
      if      ( bk_code == BE_EC )    return ( list.EC_flag ) ;
      else if ( bk_code == BE_SV )    return ( list.SV_flag ) ;
      else if ( bk_code == BE_DV )    return ( list.DV_flag ) ;
      else if ( bk_code == BE_RP )    return ( list.RP_flag ) ;
      else if ( bk_code == BE_CE )    return ( list.CE_flag ) ;
      else if ( bk_code == BE_PP )    return ( list.PP_flag ) ;
      else if ( bk_code == BE_FPP )   return ( list.FPP_flag ) ;
      else if ( bk_code == BE_RCP )   return ( list.RCP_flag ) ;
      else if ( bk_code == BE_PRJ )   return ( list.PRJ_flag ) ;
      else if ( bk_code == BE_CJ )    return ( list.CJ_flag ) ;
      else if ( bk_code == BE_CAR )   return ( list.CAR_flag ) ;
      else if ( bk_code == BE_SUBST ) return ( list.SUBST_flag ) ;
      // Unknown codes, BE_RTC and BE_POD all read as 0.
      return ( 0 ) ;
      }

    } // class

  } // namespace
