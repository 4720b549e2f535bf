/*
 * Decodes and encodes S2F23 trace setup messages and their S2F24 acks, and handles an incoming
 * S2F23 by storing and enabling the trace. DecodeS2F23 fills a TTRACE_INFO from the five-item body
 * and turns DSPER into hundredths of a second. S2F23_r_proc passes that record to the trace
 * manager and answers ack 1 if decoding, storing or enabling fails. EncodeS2F23 writes the same
 * fields in the configured formats, and DecodeS2F24 reads the one-item binary ack back.
 */
using System;

namespace CYVADOR
{
    public class class_S2F23
    {
        /// <summary>
        /// Used both for the S2F24 reply buffer and for the scratch buffer that DecodeS2F23
        /// allocates.
        /// </summary>
        private static int BUFF_SIZE = 8;            // S2F24 Message Buff Size
        private static int BUFF_SIZE_2 = 4096;

        /// <summary>
        /// Returns 0 with info filled, or -1 at the first missing or malformed item. info is
        /// created or cleared first, so a failed call can leave it partly filled.
        /// </summary>
        public static int DecodeS2F23 ( ref DSHMSG smsg, ref TTRACE_INFO info )
        {
            int ret = 0;
            string str16;

            int i32 = 0;

            if ( info == null ) info = new TTRACE_INFO();
            else info.clear();

            IntPtr buffptr = PRILAVEL_Malloc.AllocMem ( BUFF_SIZE, (int)PRILAVEL_Malloc.EXMALLOC_RESULT.S2F23_DECODE );

            HSMS.D_InitItemGet ( ref smsg );

            // The loop runs once, and break acts as a jump to the code after it that frees the
            // scratch buffer.
            while ( true )
            {
                // TRACE DATA
                ret = HSMS.D_GetITEM_LX ( ref smsg, 5 );
                if ( ret < 0 ) break;

                // TRACE ID
                int format = info.format = smsg.next;
                // The trace id may arrive as ASCII or as a numeric item. A numeric id is read into
                // an int and kept as its decimal string, so info.trid is text in both cases.
                if ( format == (int)DATA_TYPE.ASCII )
                {
                    ret = HSMS.D_GetITEM_A ( ref smsg, ref info.trid );
                    if ( ret < 0 ) break;
                }
                else
                {
                    ret = HSMS.D_GetItem ( ref smsg, format, ref i32, 1 );
                    if ( ret < 0 ) break;
                    info.trid = i32.ToString();
                }

                // DSPER
                ret = HSMS.D_GetITEM_A ( ref smsg, ref info.dsper );
                // A six-character DSPER in hhmmss form gets "00" appended for the hundredths. For
                // example, "000010" becomes "00001000".
                if ( ret < 0 ) break;
                else if ( info.dsper.Length == 6 ) info.dsper = info.dsper + "00";
                class_str.LeftPad ( info.dsper, 8, "0" );
                // The check passes only when the first eight characters are all digits. A shorter
                // string fails the decode with -1.
                if ( !is_dsper_str ( info.dsper ) ) { ret = -1; break; }
                info.dsper_time = dsper_str_to_bin ( info.dsper );


                //TOTALSMP

                format = smsg.next;
                // TOTSMP may be ASCII digits, parsed with int.TryParse (a non-number fails with
                // -1), or a numeric item read straight into totsmp.
                if ( format == (int)DATA_TYPE.ASCII )
                {
                    str16 = "";
                    ret = HSMS.D_GetITEM_A ( ref smsg, ref str16 );
                    if ( ret < 0 ) break;
                    if ( !int.TryParse ( str16, out info.totsmp ) ) { ret = -1; break; }
                }
                else
                {
                    ret = HSMS.D_GetItem ( ref smsg, format, ref info.totsmp, 1 );
                }

                // REPGSZ
                format = smsg.next;
                // REPGSZ accepts the same two forms as TOTSMP: ASCII digits parsed to an int, or a
                // numeric item read directly.
                if ( format == (int)DATA_TYPE.ASCII )
                {
                    str16 = "";
                    ret = HSMS.D_GetITEM_A ( ref smsg, ref str16 );
                    if ( ret < 0 ) break;
                    if ( !int.TryParse ( str16, out info.repgsz ) ) { ret = -1; break; }
                }
                else
                {
                    ret = HSMS.D_GetItem ( ref smsg, format, ref info.repgsz, 1 );
                }

                // SVID LIST
                ret = HSMS.D_GetITEM_L ( ref smsg );
                if ( ret < 0 ) break;
                // The SVID list length becomes svid_count. No array is allocated here when the
                // list is empty.
                info.svid_count = ret;

                if ( ret > 0 )
                {
                    info.svid_list = new uint[info.svid_count];
                    for ( int i = 0; i < info.svid_count; i++ )
                    {
                        // Each SVID is read in the format the library is configured to use for
                        // SVIDs, not a format taken from the message.
                        ret = HSMS.D_GetItem ( ref smsg, HSMS_LIB.get_SVID_format(), ref info.svid_list[i], 1 );
                        if ( ret < 0 ) break;
                    }
                }

                break;
            }

            PRILAVEL_Malloc.FreeMemory ( buffptr );

            if ( ret < 0 ) return -1;

            return 0;
        }

        /// <summary>
        /// Checks only the first eight characters; any characters after them are ignored.
        /// </summary>
        private static bool is_dsper_str ( string dsp_str )
        {
            if ( dsp_str == null || dsp_str.Length < 8 ) return false;

            for ( int i = 0; i < 8; i++ )
            {
                if ( dsp_str[i] < '0' || dsp_str[i] > '9' ) return false;
            }

            return true;
        }

        /// <summary>
        /// Reads DSPER as hhmmssxx and returns hundredths of a second. Hours, minutes and seconds
        /// are folded in base 60, then the total is scaled by 100 and the last pair added. For
        /// example, "00013025" gives ((0*60+1)*60+30)*100+25 = 9025.
        /// </summary>
        public static int dsper_str_to_bin ( string dsp_str )
        {
            int v;
            string seg_str = dsp_str.Substring ( 0, 2 );

            v = Convert.ToInt32 ( seg_str );

            seg_str = dsp_str.Substring ( 2, 2 );
            v = ( v * 60 ) + Convert.ToInt32 ( seg_str );

            seg_str = dsp_str.Substring ( 4, 2 );
            v = ( v * 60 ) + Convert.ToInt32 ( seg_str );

            seg_str = dsp_str.Substring ( 6, 2 );
            v = ( v * 100 ) + Convert.ToInt32 ( seg_str );

            return v;
        }

        /// <summary>
        /// Builds the S2F24 reply, whose whole body is ack written as one binary item.
        /// </summary>
        public static int EncodeS2F24 ( ref DSHMSG smsg, int ack )
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG ( ref smsg, 2, 24, 0, BUFF_SIZE );

            ret = HSMS.D_PutItem ( ref smsg, (int)DATA_TYPE.BINARY, ref ack, 1 );

            return ret;
        }

        /// <summary>
        /// Writes trid and dsper as ASCII items. TOTSMP and REPGSZ are written as decimal text when
        /// their configured format is ASCII, and as numeric items in that format otherwise. On any
        /// failed write, the message buffer is freed and -1 returned.
        /// </summary>
        public static int EncodeS2F23 ( ref DSHMSG smsg, TTRACE_INFO info )
        {
            int ret = 0;

            int trid_format = HSMS_LIB.get_TRID_format();
            int totsmp_format = HSMS_LIB.get_TOTSMP_format();
            int repgsz_format = HSMS_LIB.get_REPGSZ_format();
            int svid_format = HSMS_LIB.get_SVID_format();

            HSMS_LIB.setup_DSHMSG ( ref smsg, 2, 23, 1, BUFF_SIZE_2 );

            while ( true )
            {
                // TRACE DATA
                ret = HSMS.D_PutITEM_L ( ref smsg, 5 );
                if ( ret < 0 ) break;

                // TRACE ID
                ret = HSMS.D_PutITEM_A ( ref smsg, info.trid );
                if ( ret < 0 ) break;

                // DSPER
                ret = HSMS.D_PutITEM_A ( ref smsg, info.dsper );
                if ( ret < 0 ) break;


                //TOTALSMP

                if ( totsmp_format == (int)DATA_TYPE.ASCII )
                {
                    string temp = info.totsmp.ToString();
                    ret = HSMS.D_PutITEM_A ( ref smsg, info.totsmp.ToString() );
                    if ( ret < 0 ) break;
                }
                else
                {
                    ret = HSMS.D_PutItem ( ref smsg, totsmp_format, ref info.totsmp, 1 );
                    if ( ret < 0 ) break;
                }

                // REPGSZ
                if ( repgsz_format == (int)DATA_TYPE.ASCII )
                {
                    string temp = info.repgsz.ToString();
                    ret = HSMS.D_PutITEM_A ( ref smsg, info.repgsz.ToString() );
                    if ( ret < 0 ) break;
                }
                else
                {
                    ret = HSMS.D_PutItem ( ref smsg, repgsz_format, ref info.repgsz, 1 );
                    if ( ret < 0 ) break;
                }

                // SVID LIST
                ret = HSMS.D_PutITEM_L ( ref smsg, info.svid_count );
                if ( ret < 0 ) break;

                // svid_count is the list length just written, and the loop indexes svid_list up to
                // it, so svid_list must hold at least that many ids.
                for ( int i = 0; i < info.svid_count; i++ )
                {
                    ret = HSMS.D_PutItem ( ref smsg, svid_format, ref info.svid_list[i], 1 );
                    if ( ret < 0 ) break;
                }

                break;
            }

            // ERROR, free MEMORY
            if ( ret < 0 )
            {
                PRILAVEL_Malloc.FreeMemory ( smsg.buffer );
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Restarts item reading at the start of the body and reads a single binary ack. Returns -1
        /// if that item cannot be read.
        /// </summary>
        public static int DecodeS2F24 ( ref DSHMSG smsg, ref int ack )
        {
            HSMS.D_InitItemGet ( ref smsg );

            int ret = HSMS.D_GetItem ( ref smsg, (int)DATA_TYPE.BINARY, ref ack, 1 );

            if ( ret < 0 ) return -1;

            return 0;
        }
    }

    public class S2F23_Proc
    {
        /// <summary>
        /// The trace is stored under its trid and enabled only if storing returned 0. Any negative
        /// result from decode, set or enable gives ack 1. info is cleared after the reply is sent.
        /// </summary>
        public static int S2F23_r_proc ( ref DSHMSG smsg, int trid )
        {
            int ret = 0, ack = 0;
            DSHMSG rsp;

            rsp = new DSHMSG();

            TTRACE_INFO info = new TTRACE_INFO();

            ret = class_S2F23.DecodeS2F23 ( ref smsg, ref info );

            if ( ret == 0 )
            {
                ret = EngAPI.M_TRACE.set ( info.trid, info );
                if ( ret == 0 ) ret = EngAPI.M_TRACE.enable ( info.trid );
            }

            if ( ret < 0 ) ack = 1;

            class_S2F23.EncodeS2F24 ( ref rsp, ack );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            info.clear();

            return ret;
        }
    }
}
