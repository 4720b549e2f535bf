/*
 * Encodes equipment variables into an HSMS message (DSHMSG) and decodes EC and SV ID lists from
 * one. encode_var looks up a variable's TV_INFO. A plain variable is written as one item through
 * do_put_item. A list variable gets a list header, and then each of its linked variable IDs is
 * encoded by recursion. The two Decode methods read a list of IDs, and an empty list is expanded
 * to every ID the EC or SV table holds. The two test helpers turn a TV_INFO value into a display
 * string chosen by its format.
 */
using System;
using PRILAVEL_DATA;
using DSHMSG_LIB;
using CYVADOR_LIB;

namespace CYVADOR
{
    /// <summary>
    /// Every member is static and works only on its arguments and on the tables reached through
    /// EngAPI and class_V.
    /// </summary>
    public class class_V_LIB
    {
        /// <summary>
        /// Returns -1 on any failure at any depth, because every failing path returns -1 and a
        /// failing child's -1 is passed up through ret. On success it returns the last put's
        /// nonnegative result, so callers should test only for &lt; 0. Example: a list variable
        /// linking a U4 variable and an empty list variable writes L[2], then the U4 item, then
        /// L[0].
        /// </summary>
        public static int  encode_var ( ref DSHMSG smsg , uint vid)
        {
            int ret = 0;
            int _format;
            int i;
            int item_count;

             // An unknown vid yields null and ends encoding here, before anything is written for
             // this variable.
             TV_INFO v_info =  class_V.get_TV_INFO ( vid );
             if( v_info == null )
                 return -1 ;       //  vid error

             _format = v_info.format;
             // Any format other than a list is a leaf and is written as a single item.
             if( _format != HSMS.SML_LIST )
             {
                 ret =  do_put_item ( ref smsg , v_info );
                 if( ret < 0 )
                     return -1;           //  format error
 
             } else
             {
                 item_count =  v_info.link_v_count ;
                 // The header count is link_v_count, and the loop below adds exactly one item per
                 // link, so the two always agree.
                 ret = HSMS.D_PutITEM_L ( ref smsg , item_count );
                 if( ret < 0 )
                     return -1;           //  format error
                 // An empty list is complete once its header is written.
                 if( item_count == 0 )
                     return 0;

                for( i = 0 ; i < v_info.link_v_count ; i++ )
                {
                    // A linked variable that is itself a list nests its own list inside this one.
                    ret = encode_var ( ref smsg , v_info.link_vid_list [ i ]);
                    // Stopping at the first failure leaves the message partly written, and the
                    // negative ret is returned to the caller.
                    if( ret < 0 )
                         break;          // format error
                }
             }

             return ret ;

        }

        /// <summary>
        /// Converts the raw value at info.value into a buffer laid out for info.format with
        /// info.asize elements, puts it as one item and frees the buffer. When conversion gives no
        /// buffer, the item is still written, but with an element count of 0.
        /// </summary>
        public static int do_put_item ( ref DSHMSG smsg , TV_INFO info )
        {
              int  ret;
              IntPtr p_val = class_data_lib.PtrToFormatData ( info.value , info.format , info.asize ,  5571 );
              if( p_val == IntPtr.Zero )
                   ret =  HSMS.D_PutItem (ref smsg , info.format , p_val , 0 );
              else
                   ret =  HSMS.D_PutItem (ref smsg , info.format , p_val , info.asize );

              // The converted buffer is freed here on both paths, after the put, so it does not
              // outlive this call.
              PRILAVEL_Malloc.FreeMemory ( p_val );
              return ret ;
        }

        /// <summary>
        /// Fills EC_list from a message body that holds a list of ECIDs, and returns 0 on success
        /// or -1 if the header or any ID cannot be read. EC_list is passed by ref, so a null
        /// argument is replaced by a new list that the caller gets back; an existing list has its
        /// count reset and its id_list replaced.
        /// </summary>
        public static int    Decode_ECID_LIST ( ref DSHMSG smsg , ref TVID_LIST EC_list)
        {
               int item_count;
               int i ;
               int ret;
              if( EC_list == null )
                   EC_list = new TVID_LIST();
              else
                   EC_list.count = 0;


              HSMS.D_InitItemGet ( ref smsg );
              // A negative item_count is kept in ret, so a bad header skips the block below and
              // ends in the -1 return.
              item_count = HSMS.D_GetITEM_L ( ref smsg );
              ret = item_count;
               if( item_count >= 0 )
               {
                    EC_list.count = item_count ;
                    // An empty list requests all ECs, so count and id_list are filled from the EC
                    // table. Example: with 3 ECs defined, an L[0] request yields count 3 and their
                    // 3 IDs.
                    if( item_count == 0 )
                    {
                        EC_list.count = EngAPI.M_EC.id_count;
                        EC_list.id_list = new uint [ EC_list.count ];
                        EngAPI.M_EC.get_id_list ( EC_list.id_list , EC_list.count);
                    } else
                    {
                        EC_list.id_list = new uint [ item_count ];
                        for ( i = 0 ; i < EC_list.count ; i++ )
                        {
                             // Each ID is read as one element in the ECID format from HSMS_LIB. On
                             // a failed read the loop stops, but count keeps the header's
                             // item_count, so later slots stay 0.
                             ret = HSMS.D_GetItem ( ref smsg ,HSMS_LIB.get_ECID_format () , ref  EC_list.id_list [i] , 1);
                             if( ret < 0 )
                                  break ;
                        }
                    }
                }

               if( ret < 0 )
                    return -1 ;

               return 0;
         }

        /// <summary>
        /// Follows the same steps as Decode_ECID_LIST, using the SV table for an empty request and
        /// the SVID format for each element.
        /// </summary>
        public static int Decode_SVID_LIST ( ref DSHMSG smsg , ref TVID_LIST sv_list)
        {
               int item_count;
               int i ;
               int ret;
              if( sv_list == null )
                   sv_list = new TVID_LIST();
              else
                   sv_list.count = 0;


              HSMS.D_InitItemGet ( ref smsg );
              item_count = HSMS.D_GetITEM_L ( ref smsg );
              ret = item_count;
               if( item_count >= 0 )
               {
                  sv_list.count = item_count ;
 
                  // L[0] asks for all SVs, taken from EngAPI.M_SV.
                  if( item_count == 0 )
                  {
                      sv_list.count = EngAPI.M_SV.id_count;
                      sv_list.id_list = new uint [ sv_list.count];
                      EngAPI.M_SV.get_id_list ( sv_list.id_list , sv_list.count);
                  } else
                  {
                      sv_list.id_list = new uint [ item_count];
                      for ( i = 0 ; i < sv_list.count ; i++ )
                      {
                           ret = HSMS.D_GetItem ( ref smsg , HSMS_LIB.get_SVID_format () , ref   sv_list.id_list [ i] , 1);
                           if( ret < 0 )
                                break ;
                      }
                  }
               }

               if( ret < 0 )
                    return -1 ;

               return 0;
         }

        //***** for test
        public static int get_value_by_format( TV_INFO vinfo , ref string str_val )
        {
            // Test display of one value: only element 0 of these 20-slot buffers is filled and
            // printed. The result reads like "       format = U4    val = 42".
            byte [] ba8 = new byte [20];
            sbyte [] sa8 = new sbyte [20];
            ushort [] us16 = new ushort [20];
            short [] s16 = new short [20];
            uint [] u32 = new uint [20];
            int [] i32 = new int [20];
            ulong [] u64 = new ulong [20];
            long [] i64 = new long [20];
            float [] f32 = new float [20];
            double [] b8 = new double [20];
            bool [] booll = new bool [20];
            string  type_str = "";
            int ret = 0 ;

            // A non-list variable with no value pointer is shown as " (no data)" and counts as
            // success; lists are exempt from this test.
            if( ( vinfo.format != HSMS.SML_LIST )
                 &&  ( vinfo.value == IntPtr.Zero ))
            {
                  str_val = " (no data)";
                  return 0;
            }

            switch( vinfo.format)
            {
                case HSMS.SML_LIST :
                     type_str = "L";
                     // For a list, the shown value is the number of linked variables, not their
                     // values.
                     i32 [ 0 ] = vinfo.link_v_count ;
                     str_val = i32 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_BINARY :
                     type_str = "B";
                     ret = vinfo.get_value ( ref ba8 [ 0]);
                     str_val = ba8 [ 0 ].ToString ();
                    break ;
                case HSMS.SML_BOOLEAN :
                   type_str = "BOOLEAN";
                     ret = vinfo.get_value ( ref booll [ 0 ]);
                     str_val = booll [ 0 ].ToString ();
                     break ;
                case HSMS.SML_ASCII :
                     type_str = "A";
                     // ASCII text is read straight into str_val, which the final line then
                     // prefixes.
                     ret = vinfo.get_value ( ref str_val );
                    break ;

                case HSMS.SML_VAL_U1 :
                     type_str = "U1";
                     ret = vinfo.get_value ( ref ba8 [ 0]);
                     str_val = ba8 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_VAL_I1 :
                     type_str = "I1";
                     ret = vinfo.get_value ( ref sa8 [ 0 ]);
                     str_val = sa8 [ 0 ].ToString ();
                    break ;

                case HSMS.SML_VAL_U2 :
                     type_str = "U2";
                     ret = vinfo.get_value ( ref us16 [ 0]);
                     str_val = us16 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_VAL_I2 :
                     type_str = "I2";
                     ret = vinfo.get_value ( ref s16 [ 0]);
                     str_val = s16 [ 0 ].ToString ();
                     break ;

                case HSMS.SML_VAL_U4 :
                     type_str = "U4";
                     ret = vinfo.get_value ( ref u32 [ 0 ]);
                     str_val = u32 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_VAL_I4 :
                     type_str = "I4";
                     ret = vinfo.get_value ( ref i32 [ 0]);
                     str_val = i32 [ 0 ].ToString ();
                     break ;

                case HSMS.SML_VAL_U8 :
                     type_str = "U8";
                     ret = vinfo.get_value ( ref u64 [ 0]);
                     str_val = u64 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_VAL_I8 :
                     type_str = "I8";
                     ret = vinfo.get_value ( ref i64 [ 0]);
                     str_val = i64 [ 0 ].ToString ();
                     break ;

                case HSMS.SML_VAL_F4 :
                     type_str = "F4";
                     ret = vinfo.get_value ( ref f32 [ 0 ]);
                     str_val = f32 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_VAL_F8 :
                     type_str = "F8";
                     ret = vinfo.get_value ( ref b8 [ 0 ]);
                     str_val = b8 [ 0 ].ToString ();
                     break ;
                 // An unknown format leaves ret at 0, so the method still returns 0, and the final
                 // line wraps this text with an empty type name.
                 default :
                    str_val = " !! format error ";
                    break;
            }

            // A negative get_value result replaces any partial text with the error text and
            // returns -1.
            if( ret < 0) 
            {
                str_val = " !! ID or format error ";
                return -1;
            }
            str_val = "       format = " + type_str + "    val = " + str_val;
            return 0;
        }

        //*****
        //***** for test
        public static int get_value_str_by_format_array( TV_INFO vinfo , ref string str_val )
        {
             // count, taken from asize, sizes every buffer below and is the number of elements
             // printed, joined by commas. Example: a U2 value of 1, 2, 3 with asize 3 shows as
             // "1,2,3".
             int count = vinfo.asize;
   
            int i;
            HSMS_LIB.get_data_fmt_size ( vinfo.format );
            byte [] ba8 = new byte [count];
            sbyte [] sa8 = new sbyte [count];
            ushort [] us16 = new ushort [count];
            short [] s16 = new short [count];
            uint [] u32 = new uint [count];
            int [] i32 = new int [count];
            ulong [] u64 = new ulong [count];
            long [] i64 = new long [count];
            float [] f32 = new float [count];
            double [] b8 = new double [count];
            bool [] booll = new bool [count];
            string  type_str = "";
            int ret = 0 ;

            // Cleared first because the array cases build the text by appending to it.
            str_val = "";
 
            if( ( vinfo.format != HSMS.SML_LIST )
                 &&  ( vinfo.value == IntPtr.Zero ))
            {
                  str_val = " (no data)";
                  return 0;
            }

            switch( vinfo.format)
            {
                case HSMS.SML_LIST :
                     type_str = "L";
                     i32 [ 0 ] = vinfo.link_v_count ;
                     str_val = i32 [ 0 ].ToString ();
                     break ;
                case HSMS.SML_BINARY :
                     type_str = "B";
                     ret = vinfo.get_value ( ref ba8 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        // A comma goes before every element but the first.
                        if( i > 0 )
                            str_val += ",";
                         str_val += ba8 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_BOOLEAN :
                   type_str = "BOOLEAN";
                     ret = vinfo.get_value ( ref booll [ 0 ]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += booll [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_ASCII :
                     type_str = "A";
                     ret = vinfo.get_value ( ref str_val );
                    break ;

                case HSMS.SML_VAL_U1 :
                     type_str = "U1";
                     ret = vinfo.get_value ( ref ba8 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += ba8 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_VAL_I1 :
                     type_str = "I1";
                     ret = vinfo.get_value ( ref sa8 [ 0 ]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += sa8 [ i ].ToString ( );
                    }
                    break ;

                case HSMS.SML_VAL_U2 :
                     type_str = "U2";
                     ret = vinfo.get_value ( ref us16 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += us16 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_VAL_I2 :
                     type_str = "I2";
                     ret = vinfo.get_value ( ref s16 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += s16 [ i ].ToString ( );
                    }
                    break ;

                case HSMS.SML_VAL_U4 :
                     type_str = "U4";
                     // The U4 case passes the whole buffer and its length to get_value, rather
                     // than a reference to its first slot.
                     ret = vinfo.get_value ( u32 , count);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                             str_val += ",";
                        str_val += u32 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_VAL_I4 :
                     type_str = "I4";
                     ret = vinfo.get_value ( ref i32 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += i32 [ i ].ToString ( );
                    }
                     break ;

                case HSMS.SML_VAL_U8 :
                     type_str = "U8";
                     ret = vinfo.get_value ( ref u64 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += u64 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_VAL_I8 :
                     type_str = "I8";
                     ret = vinfo.get_value ( ref i64 [ 0]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += i64 [ i ].ToString ( );
                    }
                    break ;

                case HSMS.SML_VAL_F4 :
                     type_str = "F4";
                     ret = vinfo.get_value ( ref f32 [ 0 ]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += f32 [ i ].ToString ( );
                    }
                     break ;
                case HSMS.SML_VAL_F8 :
                     type_str = "F8";
                     ret = vinfo.get_value ( ref b8 [ 0 ]);
                     if( ret < 0 )
                        break;
                    for( i = 0 ; i < count ; i++ )
                    {
                        if( i > 0 )
                            str_val += ",";
                         str_val += b8 [ i ].ToString ( );
                    }
                     break ;
                 default :
                    str_val = " !! format error ";
                    break;
            }

            if( ret < 0) 
            {
                str_val = " !! ID or format error ";
                return -1;
            }

            str_val = "       format = " + type_str + "    val = " + str_val;

            return 0;
        }
       
    }
}
