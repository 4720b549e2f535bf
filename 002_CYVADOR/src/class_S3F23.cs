/*
 * Decodes and encodes S3F23 messages and their S3F24 replies. DecodeS3F23 reads an action, a name
 * and a list of named parameters, converting each raw value from a shared scratch buffer into its
 * stored form, and EncodeS3F23 writes the same structure back out. EncodeS3F24 and DecodeS3F24
 * carry a caack followed by a list of error code and text pairs. Each method returns 0 on success
 * and -1 on the first failed item, and both encoders free the message buffer when they fail.
 */
using System;


namespace CYVADOR 
{
    public class class_S3F23
    {
        /// <summary>
        /// Reads a three-item list: action, name, and a list of two-item parameter entries, each a
        /// name and a value. info is created or cleared first, and after a failed read it may
        /// already hold some parameters.
        /// </summary>
        public static int DecodeS3F23 ( ref DSHMSG smsg, ref TPORTG_INFO info )
        { 
        
            int ret = 0;

            if ( info == null ) info = new TPORTG_INFO();
            else info.clear();

            // One scratch buffer receives each raw parameter value in turn, read with BUFF_SIZE as
            // its limit. Every exit from the loop below reaches the free that follows it.
            IntPtr value = PRILAVEL_Malloc.AllocMem ( BUFF_SIZE, (int)PRILAVEL_Malloc.EXMALLOC_RESULT.S3F23_DECODE );

            HSMS.D_InitItemGet ( ref smsg );

            // The loop runs once, and break jumps to the cleanup after it.
            while ( true )
            {
                ret = HSMS.D_GetITEM_LX ( ref smsg, 3 );
                if ( ret < 0 ) break;

                ret = HSMS.D_GetITEM_A ( ref smsg, ref info.action );
                if ( ret < 0 ) break;

                ret = HSMS.D_GetITEM_A ( ref smsg, ref info.name );
                if ( ret < 0 ) break;

                ret = HSMS.D_GetITEM_L ( ref smsg );
                if ( ret < 0 ) break;
                info.count = ret;

                if ( ret > 0 )
                {
                    // Entries are created as they are read, so after a failure the array holds
                    // nulls past the failed index.
                    info.list = new TPORT_PARA[ret];

                    for ( int x = 0; x < info.count; x++ )
                    {
                        info.list[x] = new TPORT_PARA();

                        ret = HSMS.D_GetITEM_LX ( ref smsg, 2 );
                        if ( ret < 0 ) break;

                        ret = HSMS.D_GetITEM_A ( ref smsg, ref info.list[x].name );
                        if ( ret < 0 ) break;

                        // The format is taken from the next item's header before reading, so a
                        // value of any item type is accepted and its type is recorded.
                        info.list[x].format = smsg.next;
                        ret = HSMS.D_GetItem ( ref smsg, smsg.next, value, BUFF_SIZE );
                        if ( ret < 0 ) break;

                        // size is the count returned by the read. A zero-length value is not
                        // converted, so value stays unset.
                        info.list[x].size = ret;
                        if ( ret > 0 ) info.list[x].value = class_data_lib.PtrToFormatData ( value, info.list[x].format, ret, (int)PRILAVEL_Malloc.EXMALLOC_RESULT.S3F23_PROC );
                    }
                }

                break;
            }

            PRILAVEL_Malloc.FreeMemory ( value );

            if ( ret < 0 ) return -1;

            return 0;
        }

        /// <summary>
        /// Builds S3F24: a list of the caack followed by a list of errcode/errtext pairs; returns
        /// -1 and frees the buffer when a write fails.
        /// </summary>
        public static int EncodeS3F24 ( ref DSHMSG smsg, TCACT_ERR_INFO erinfo )
        {
            HSMS_LIB.setup_DSHMSG ( ref smsg, 3, 24, 0, BUFF_SIZE );

            int ret = 0;

            while ( true )
            {
                ret = HSMS.D_PutITEM_L ( ref smsg, 2 );
                if ( ret < 0 ) break;

                ret = HSMS.D_PutItem ( ref smsg, (int)DATA_TYPE.BINARY, ref erinfo.caack, 1 );
                if ( ret < 0 ) break;

                ret = HSMS.D_PutITEM_L ( ref smsg, erinfo.err_count );
                if ( ret < 0 ) break;

                // The loop indexes err_list up to err_count, so err_list must hold at least that
                // many entries. A count of 0 writes an empty list.
                for ( int i = 0; i < erinfo.err_count; i++ )
                {
                    ret = HSMS.D_PutITEM_L ( ref smsg, 2 );
                    if ( ret < 0 ) break;

                    // Each error code goes out as a single U1 item, followed by its text as ASCII.
                    ret = HSMS.D_PutItem ( ref smsg, (int)DATA_TYPE.U1, ref erinfo.err_list[i].errcode, 1 );
                    if ( ret < 0 ) break;

                    ret = HSMS.D_PutITEM_A ( ref smsg, erinfo.err_list[i].errtext );
                    if ( ret < 0 ) break;
                }

                break;
            }

            if ( ret < 0 )
            {
                PRILAVEL_Malloc.FreeMemory ( smsg.buffer );
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Writes the three-item body from info, each parameter as its name followed by its value
        /// in its stored format and size. On any failed write the buffer is freed and -1 returned.
        /// </summary>
        public static int EncodeS3F23 ( ref DSHMSG smsg, TPORTG_INFO info )
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG ( ref smsg, 3, 23, 1, BUFF_SIZE );

            while ( true )
            {
                ret = HSMS.D_PutITEM_L ( ref smsg, 3 );
                if ( ret < 0 ) break;

                ret = HSMS.D_PutITEM_A ( ref smsg, info.action );
                if ( ret < 0 ) break;

                ret = HSMS.D_PutITEM_A ( ref smsg, info.name );
                if ( ret < 0 ) break;

                ret = HSMS.D_PutITEM_L ( ref smsg, info.count );
                if ( ret < 0 ) break;

                if ( info.count > 0 )
                {
                    for ( int i = 0; i < info.count; i++ )
                    {
                        ret = HSMS.D_PutITEM_L ( ref smsg, 2 );
                        if ( ret < 0 ) break;

                        ret = HSMS.D_PutITEM_A ( ref smsg, info.list[i].name );
                        if ( ret < 0 ) break;

                        ret = HSMS.D_PutItem ( ref smsg, info.list[i].format, info.list[i].value, info.list[i].size );
                        if ( ret < 0 ) break;
                    }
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
        /// Reads caack and the error list from S3F24; returns -1 when a read fails, so a partly
        /// filled erinfo is not taken as valid.
        /// </summary>
        public static int DecodeS3F24 ( ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo )
        {
            // erinfo is cleared first, so entries from an earlier reply do not mix with the new
            // ones.
            erinfo.clear();

            HSMS.D_InitItemGet ( ref smsg );

            int ret = 0;

            while ( true )
            {
                ret = HSMS.D_GetITEM_LX ( ref smsg, 2 );
                if ( ret < 0 ) break;
                ret = HSMS.D_GetItem ( ref smsg, (int)DATA_TYPE.BINARY, ref erinfo.caack, 1 );
                if ( ret < 0 ) break;

                ret = HSMS.D_GetITEM_L ( ref smsg );
                if ( ret < 0 ) break;
                erinfo.err_count = ret;

                if ( ret > 0 )
                {
                    erinfo.err_list = new TERR_INFO[ret];
                }

                // With err_count 0 the loop body does not run, and err_list is left untouched.
                for ( int x = 0; x < erinfo.err_count; x++ )
                {
                    erinfo.err_list[x] = new TERR_INFO();

                    ret = HSMS.D_GetITEM_LX ( ref smsg, 2 );
                    if ( ret < 0 ) break;

                    ret = HSMS.D_GetItem ( ref smsg, (int)DATA_TYPE.U1, ref erinfo.err_list[x].errcode, 1 );
                    if ( ret < 0 ) break;

                    ret = HSMS.D_GetITEM_A ( ref smsg, ref erinfo.err_list[x].errtext );
                    if ( ret < 0 ) break;
                }

                break;
            }
            if ( ret < 0 ) return -1;
            return 0;
        }

        /// <summary>
        /// Sets the S3F23 and S3F24 message buffer sizes in this class and the scratch buffer size
        /// used by DecodeS3F23.
        /// </summary>
        private static int BUFF_SIZE = 1024;            // S3F24 Message Buff Size
    }
}
