/*
 * Loads the variable definition file line by line into the engine's tables, then links the tables
 * by name. Each line starts with a two-letter type code, with a ':' at index 2, then a NAME tag, a
 * length field and a name of that length. For EC, SV, DV, CE, AL and RP an ID field follows, and
 * the line goes to the handler that setup_method_array placed in METHOD_PTR_tab; PP and TR lines
 * go to their own loaders. Loading stops at the first bad line with a message in err_msg, and
 * otherwise the name checks of class_V_load_check run. vconf_busy_flag is 1 while a load runs.
 */
using System;
using System.Collections.Generic;
using System.IO;

using PRILAVEL_LIB;
using PRILAVEL_DATA;
using DSHMSG_LIB;
using CYVADOR_LIB;

namespace CYVADOR
{
    class class_vconf
    {
        //----- Command List
        //****************
        //*  TYPE  * cmd *
        //****************
        //*  EC    *  0  *
        //****************
        //*  SV    *  1  *
        //****************
        //*  DV    *  2  *
        //****************
        //*  CE    *  3  *
        //****************
        //*  AL    *  4  *
        //****************
        //*  RP    *  5  *
        //****************
        //*  MSGF  *  6  *
        //****************
        //*  PP    *  7  *
        //****************
        //*  FPP   *  8  *
        //****************
        //*  RCP   *  9  *
        //****************
        //*  SP    * 10  *
        //****************
        //*  TR    * 11  *
        //****************

        public const int        MAX_NAME_LENGTH = 64;
        /// <summary>
        /// Each type code indexes cmd_tab for its two-letter text and METHOD_PTR_tab for its
        /// handler. CMD_END equals the index of cmd_tab's empty sentinel.
        /// </summary>
        public const int        CMD_EC = 0;
        public const int        CMD_SV = 1;
        public const int        CMD_DV = 2;
        public const int        CMD_CE = 3;
        public const int        CMD_AL = 4;
        public const int        CMD_RP = 5;
		public const int        CMD_MSGFUNC = 6;
        public const int        CMD_PP = 7;
        public const int        CMD_FPP = 8;
        public const int        CMD_RCP = 9;
        public const int        CMD_SPOOL = 10;
        public const int        CMD_TRACE = 11;
        public const int        CMD_END = 12;

		//-----Subeqquent command list
		//*******************************
		//***  TYPE   * index *
 		//*******************************
        public const int        SCMD_NAME = 0;
        /// <summary>
        /// Each sub-command code indexes sub_cmd_tab, whose entries are padded to four characters.
        /// </summary>
        public const int        SCMD_ID = 1;
        public const int        SCMD_FORM = 2;
        public const int        SCMD_SIZE = 3;
        public const int        SCMD_MIN = 4;
        public const int        SCMD_MAX = 5;
        public const int        SCMD_COUN = 6;
        public const int        SCMD_VALU = 7;
        public const int        SCMD_CAPT = 8;
        public const int        SCMD_NOMI = 9;
        public const int        SCMD_PUT = 10;
        public const int        SCMD_GET = 11;
        public const int        SCMD_SET = 12;
        public const int        SCMD_FUNC = 13;
        public const int        SCMD_CHEC = 14;
        public const int        SCMD_CEON = 15;
        public const int        SCMD_CEOF = 16;
        public const int        SCMD_ALCD = 17;
        public const int        SCMD_ALTX = 18;
        public const int        SCMD_EVNT = 19;
        public const int        SCMD_ENAB = 20;
        public const int        SCMD_VNAM = 21;
        public const int        SCMD_RPNA = 22;
        public const int        SCMD_VCOU = 23;
        public const int        SCMD_RCOU = 24;
        public const int        SCMD_EVCT = 25;
        public const int        SCMD_UNIT = 26;
        public const int        SCMD_LMID = 27;
        public const int        SCMD_LOWE = 28;
        public const int        SCMD_UPPE = 29;
        public const int        SCMD_DSPE = 30;
        public const int        SCMD_TOTS = 31;
        public const int        SCMD_REPG = 32;
        public const int        SCMD_SVNA = 33;
        public const int        SCMD_STRE = 34;
        public const int        SCMD_PCOU = 35;
        //----- MODEL
        public const int        SCMD_MDLN = 36;     //(MDLN)
        public const int        SCMD_SOFT = 37;     //(SOFT)
        //----- ALARM
        public const int        SCMD_CCOD = 38;     //(ALCD)
        //----- PROCESS PROGRAM
        public const int        SCMD_PPAR = 39;     //(PPARAM)
        public const int        SCMD_PPBO = 40;     //(PPBODY)
        public const int        SCMD_PNAM = 41;     //(PPID)
        public const int        SCMD_PVAL = 42;     //(SIZE )
        public const int        SCMD_MSIZ = 43;     //(MaxSIZE)
        //----- FPP formated PP
        public const int        SCMD_VID = 44;     //(VID)

        /// <summary>
        /// MAX_BYTE_LENGTH (131072) bounds how many bytes of a line are copied and scanned; the
        /// line buffer has one byte more.
        /// </summary>
        public const int        MAX_LBUF = 65536;
        public const int        MAX_BYTE_LENGTH = (MAX_LBUF * 2);      //131072

        /// <summary>
        /// The two-letter type codes in CMD_* order, ended by an empty string that identify_cmd
        /// stops at. A line's first two characters must match one of them exactly.
        /// </summary>
        public static string[]  cmd_tab = new string[] {
            "EC",
            "SV",
            "DV",
            "CE",
            "AL",
            "RP",
            "MF",
            "PP",
            "FP",
            "RC",
            "SP",
            "TR",
            "" }; 
        
        /// <summary>
        /// The four-character sub-command tags in SCMD_* order. Short names carry trailing spaces,
        /// so "ID" alone finds nothing and only "ID  " maps to SCMD_ID.
        /// </summary>
        public static string[]  sub_cmd_tab = new string [] {
            "NAME",
            "ID  ",
            "FORM",
            "SIZE",
            "MIN ",
            "MAX ",
            "COUN",
            "VALU",
            "CAPT",
            "NOMI",
            "PUT ",
            "GET ",
            "SET ",
            "FUNC",
            "CHEC",
            "CEON",
            "CEOF",
            "ALCD",
            "ALTX",
            "EVNT",
            "ENAB",
            "VNAM" ,
            "RPNA",
            "VCOU",
            "RCOU",
            "EVCT",
            "UNIT",
            "LMID",
            "LOWE",
            "UPPE",
            "DSPE",
            "TOTS",
            "REPG",
            "SVNA",
            "STRE",
            "PCOU",
            //----- MODEL
            "MDLN",     //(MDLN)
            "SOFT",     //(SOFT)
            //----- ALARM
            "CCOD",     //(ALCD)
            //----- PROCESS PROGRAM
            "PPAR",     //(PPARAM)
            "PPBO",     //(PPBODY)
            "PNAM",     //(PPID)
            "PVAL",     //(SIZE )
            "MSIZ",     //(MaxSIZE)
             //----- FPP formated PP
           "VID ",     //(VID)
           "" }; 

        /// <summary>
        /// Per-type counters, zeroed at the start of each load.
        /// </summary>
        public static int[]  cmd_count = new int [13];
        public static int[]  hash_size = new int [13];

        /// <summary>
        /// Wraps a handler delegate so that METHOD_PTR_tab can hold one per type code.
        /// </summary>
        public struct METHOD_PTR
        {
            public method_var method;
        }

        /// <summary>
        /// Handler for one definition line. It gets the type code, the parsed name and ID, the raw
        /// line, its byte length and byte copy, and the scan position reached so far, which it may
        /// advance. A negative return fails the load, with err_cmt as the reason.
        /// </summary>
        public delegate int method_var (
            int cmd ,
            string vname ,
            uint id ,
            string cmd_buff ,
            int  str_size,
            byte [] b_buff,
            ref int pos , ref string err_cmt
            );


        /// <summary>
        /// Indexed by CMD_* value; its 12 slots cover codes 0 to 11 and are filled by
        /// setup_method_array.
        /// </summary>
        private static METHOD_PTR [] METHOD_PTR_tab = new METHOD_PTR [12];

        /// <summary>
        /// Reader for the file being loaded, opened in load_variable.
        /// </summary>
        public static StreamReader  strmR;

//----- v_info

        public static TV_INFO v_info = new TV_INFO ();

//--------

        public static int vconf_busy_flag = 0;
        /// <summary>
        /// Assigning through the array element works because METHOD_PTR is a struct stored inline
        /// in the array.
        /// </summary>
        private static void set_method_ptr ( int index , method_var method)
        {
            METHOD_PTR_tab [index].method = method;
        }


        /// <summary>
        /// Placeholder handler: it ignores its arguments, leaves pos and err_cmt untouched and
        /// returns 1, which callers take as success.
        /// </summary>
        public static int load_pp(
                int             cmd,
                string          vname,
                uint            id,
                string          cmd_buff,
                int             str_size,
                byte[]          b_buff,
                ref int         pos,
                ref string      err_cmt )
        {
           int  ret;

           ret = 1;
           return  ret ;

        }

         /// <summary>
         /// load_fpp, load_rcp, load_spool and load_trace have the same placeholder shape as
         /// load_pp.
         /// </summary>
         public static int load_fpp(
                int             cmd,
                string          vname,
                uint            id,
                string          cmd_buff,
                int             str_size,
                byte[]          b_buff,
                ref int         pos,
                ref string      err_cmt )
        {
           int  ret;

           ret = 1;
           return  ret ;

        }

         public static int load_rcp(
                int             cmd,
                string          vname,
                uint            id,
                string          cmd_buff,
                int             str_size,
                byte[]          b_buff,
                ref int         pos,
                ref string      err_cmt )
        {
           int  ret;

           ret = 1;
           return  ret ;

        }

         public static int load_spool(
                int             cmd,
                string          vname,
                uint            id,
                string          cmd_buff,
                int             str_size,
                byte[]          b_buff,
                ref int         pos,
                ref string      err_cmt )
        {
           int  ret;

           ret = 1;
           return  ret ;

        }

         public static int load_trace(
                int             cmd,
                string          vname,
                uint            id,
                string          cmd_buff,
                int             str_size,
                byte[]          b_buff,
                ref int         pos,
                ref string      err_cmt )
        {
           int  ret;

           ret = 1;
           return  ret ;

        }

//---------
        public static void setup_method_array()
        {

           // EC, SV and DV share one loader and receive their type in cmd.
           set_method_ptr( CMD_EC , class_load_V.load_v);
           set_method_ptr( CMD_SV , class_load_V.load_v);
           set_method_ptr( CMD_DV , class_load_V.load_v);
           set_method_ptr( CMD_CE , class_load_CE.load_ce);
           set_method_ptr( CMD_AL , class_load_AL.load_al);
           set_method_ptr( CMD_RP , class_load_RP.load_rp);

           set_method_ptr( CMD_PP , load_pp);
           set_method_ptr( CMD_FPP, load_fpp);
           set_method_ptr( CMD_RCP, load_rcp);
           set_method_ptr( CMD_SPOOL, load_spool);
           set_method_ptr( CMD_TRACE, load_trace);
        }

        public static void set_vconf_busy_flag( int f)
        {
           vconf_busy_flag = f ;
        }

        /// <summary>
        /// Lets other code see whether a load is in progress (1) or not (0).
        /// </summary>
        public static int get_vconf_busy_flag( )
        {
           return vconf_busy_flag;
        }

        /// <summary>
        /// Returns 0 when every line loaded and all link checks passed, and -1 otherwise. err_msg
        /// is set only for a missing file or a bad line; link check failures are only logged.
        /// </summary>
        public static int load_variable (
                string fname ,
                ref string err_msg)
        {

        int  i ,  result , cmd , ret;
        int  count,   str_size;
        string sub_str;
        uint   id ;

        result = 0;
        ret = 0;
        string err_cmt = "";
        EngAPI.OutLog(" Variable definition file loading start");
//----- busy flag ON
         set_vconf_busy_flag( 1 );
//
        int id_size = 0;
        setup_method_array();

        // Clears indices 0 to 12 of both counter arrays, since SCMD_FUNC is 13.
        for (i = 0 ; i < SCMD_FUNC ; i++)
             cmd_count [i] = hash_size [i] = 0 ;

        // A missing file leaves strmR null, so the check below reports it and clears the busy
        // flag set above.
        strmR = File.Exists( fname ) ? new  StreamReader(fname ) : null ;
        if (strmR == null )
         {
              // The message names the file that could not be found.
              err_msg = "装置変数定義ﾌｧｲﾙ " + fname +
                                " が見つかりませんでした。";
              set_vconf_busy_flag( 0 );
              return -1 ;

         }
         //

         byte [] bufa = new byte [ MAX_BYTE_LENGTH + 1 ];
         //
         string line = "";
         count = 0 ;
         int pos;
         string temp_str= "";
         string name="";
         while( true )
         {
           pos = 0;
           line = strmR.ReadLine() ;   //Read portion of a data
           if( line == null )        //break if EOF
              break ;
           // count is the 1-based file line number, blank and comment lines included, and is used
           // in the log and in error messages.
           count ++;
           EngAPI.OutLog("# " + count.ToString("D4") + "  " + line ) ;

           line = line.Trim() ;
           // Lines of two characters or fewer are skipped, so the "//" test below always has two
           // characters to read.
           if( line.Length <= 2 )
              continue;

           sub_str = line.Substring( 0 , 2 ) ;   //Check the comment line
           if( sub_str == "//" )                 //case comment line
              continue ;

//---
           str_size = class_str.copy_str_to_byte ( line , bufa , MAX_BYTE_LENGTH );
           // A line with fewer than five bytes fails as a format error.
           if( str_size < 5)
           {
               result = load_data_error ( ref err_msg , count , line , "format erro" );
               break;
           }
           // 0x3a is ':', which must follow the two-letter type code, as in "SV:".
           if( bufa [2] != 0x3a )
           {
               result = load_data_error ( ref err_msg , count , line , "format erro" );
               break;
           }
//-----
           sub_str = class_str.get_str_from_ch ( bufa , ref pos , 2 , MAX_BYTE_LENGTH );
           // Example: "SV" matches cmd_tab[1], so cmd is CMD_SV; an unknown code gives -1.
           cmd = identify_cmd (sub_str);
           if( cmd < 0 )
           {
               result = load_data_error ( ref err_msg , count , line , "command error" );
               break;
           }

           // Moves pos two more bytes before the NAME tag is looked for.
           pos += 2;
//
           sub_str = class_str.get_spec_str_from_ch ( bufa , ref pos , 4 , MAX_BYTE_LENGTH , "NAME");
           if( sub_str == "" )
           {
               result = load_data_error ( ref err_msg , count , line , "format error" );
               break;
           }

           temp_str = sub_str;
           // The field read here gives id_size, which is used next as the number of bytes of the
           // name.
           ret = class_str.get_hexdata_from_str ( bufa , ref pos , 8 , MAX_BYTE_LENGTH , ref  id_size );
           if( ret < 0 )
           {
               result = load_data_error ( ref err_msg , count , line , "command name length error" );
               break;
           }
           temp_str = class_str.get_str_from_ch ( bufa , ref pos , id_size , MAX_BYTE_LENGTH );
           if( temp_str == "" )
           {
               result = load_data_error ( ref err_msg , count , line , "command name error" );
               break;
           }
           temp_str = temp_str.Trim();
           if( cmd == CMD_PP )
               temp_str = temp_str.Trim();
           // Types 0 to 5 (EC to RP) carry an ID field and go through METHOD_PTR_tab; other types
           // go to the else branch.
           if( ck_id_binary_type( cmd ))
           {
              sub_str = class_str.get_spec_str_from_ch ( bufa , ref pos , 4 , MAX_BYTE_LENGTH , "ID  ");
              if( sub_str == "" )
              {
                  result = load_data_error ( ref err_msg , count , line , "format error" );
              }
              ret = class_str.get_hexdata_from_str ( bufa , ref pos , 8 , MAX_BYTE_LENGTH , ref  id_size );
              if( ret < 0 )
              {
                  result = load_data_error ( ref err_msg , count , line , "command name error" );
              }
              // id_size is reused here: it now holds the ID field's value, which is passed to the
              // handler as id.
              id = (uint)id_size;
              // Every branch of this chain makes the same table call, so which loader runs is set
              // by setup_method_array alone.
              if( cmd == CMD_EC )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              if( cmd == CMD_SV )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              if( cmd == CMD_DV )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              if( cmd == CMD_AL )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              if( cmd == CMD_RP )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              if( cmd == CMD_CE )
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              } else
              {
                  ret = METHOD_PTR_tab [ cmd ].method ( cmd , temp_str , id , line , str_size , 
                           bufa , ref pos , ref err_cmt);
              }
           } else
           {
                 temp_str = "";
                // PP and TR lines are passed to class_load_PP and class_load_TRACE, which take no
                // ID.
                if( cmd == CMD_PP )
                {
                      ret = class_load_PP.load_pp(
                          cmd ,
                          name ,
                          line ,
                          str_size ,
                          bufa ,
                          ref pos ,
                          ref err_cmt);

                } else
                if( cmd == CMD_FPP )
                {

                }else
                if( cmd == CMD_TRACE )
                {
                      ret = class_load_TRACE.load_trace(
                          cmd ,
                          name ,
                          line ,
                          str_size ,
                          bufa ,
                          ref pos ,
                          ref err_cmt);
                }

           }
           // A handler failure stops the load, with the handler's err_cmt as the reason.
           if( ret < 0 )
           {
               result = load_data_error ( ref err_msg , count , line , err_cmt );
               break;
           }
        }
        //--------
        if( ret >= 0)
        {
            // Runs when the last ret is not negative. Each check runs only if the one before
            // passed: variable links first, then alarm events, event reports and report variables.
            ret = class_V_load_check.link_var_check();
            if( ret < 0 )
            {
                EngAPI.OutLog(" !! link_var check error");
                result = -1;
            } else
            {
                ret = class_V_load_check.al_ce_check();
                if( ret < 0 )
                {
                    EngAPI.OutLog(" !! CE link check error");
                    result = -1;
                } else
                {
                    ret = class_V_load_check.ce_rp_check();
                    if( ret < 0 )
                    {
                        EngAPI.OutLog(" !! CE / Report check error");
                        result = -1;
                    } else
                    {
                        ret = class_V_load_check.rp_v_check();
                        if( ret < 0 )
                        {
                            EngAPI.OutLog(" !! Report link check error");
                            result = -1;
                        }
                    }
                }
            }
        }

//----- busy flag OFF
        set_vconf_busy_flag( 0 );
        EngAPI.OutLog(" Variable definition file loading end");

        // result holds -1 from load_data_error or a failed check, and 0 otherwise.
        return result;
            
        }

        /// <summary>
        /// Exact, case-sensitive match against cmd_tab, stopping at its empty sentinel: "RP" gives
        /// 5, while "rp" or "" gives -1.
        /// </summary>
        public static int identify_cmd ( string str)
        {
           int i;

           for (i = 0 ; cmd_tab[i] != "" ; i++)
           {
                if( str == cmd_tab[i])
                     return i;
           }

           return -1;

        }

        
        /// <summary>
        /// True for EC, SV, DV, CE, AL and RP (0 to 5), the types whose lines carry an ID field.
        /// </summary>
        private static bool ck_id_binary_type( int cmd)
        {
            if( cmd >= CMD_EC && cmd <= CMD_RP )
                return true;

            return false;
        }

        /// <summary>
        /// The same search over sub_cmd_tab: "VNAM" gives 21.
        /// </summary>
        public static int identify_sub_cmd ( string str)
        {
            int i;

            for( i = 0 ; sub_cmd_tab [i] != "" ; i++ )
            {
                if( str == sub_cmd_tab [ i ] )
                {
                     return i;
                }
            }
            return -1;

        }

        public static int load_data_error( ref string err , int line_count , string data , string comment)
        {

            err =  "line = " + line_count.ToString() + " " + data
                        + " \r\n !! " + comment ;
            return -1;
        }

        /// <summary>
        /// There is no range check: cmd 12 returns the empty sentinel, and anything below 0 or
        /// above 12 throws IndexOutOfRangeException.
        /// </summary>
        public static string get_cmd_name( int cmd)
        {
            return cmd_tab [cmd];
        }

        /// <summary>
        /// Likewise for sub_cmd_tab, whose empty sentinel is at index 45.
        /// </summary>
        public static string get_sub_cmd_name( int cmd)
        {
            return sub_cmd_tab [cmd];

        }
        public class_vconf()
        {
        }


    }
}
