/*
 * Encodes and decodes the S3F23 request and its S3F24 reply. The request body is a three-element
 * list of action, name and a parameter list of name/value pairs whose values may be in any
 * single-item format; DecodeS3F23 reads each value into a temporary unmanaged buffer and converts
 * it to managed data, and EncodeS3F23 writes the stored format, value and size back out. The reply
 * reuses TCACT_ERR_INFO.
 */
using System;

namespace CYVADOR
{
	public class class_S3F23
	{
		#region Variable..
		/// <summary>
		/// Bounds both the scratch buffer in DecodeS3F23 and the capacity of every message set up
		/// here.
		/// </summary>
		private static int BUFF_SIZE = 1024 ;
        #endregion Variable..

        /**
			@brief TPORTG_INFO Decode S03F23 Message

			@param [in] smsg		Recv Mesage
			@param [out] info       Decoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int DecodeS3F23(ref DSHMSG smsg, ref TPORTG_INFO info)
        {
            // A null info is replaced and reaches the caller through ref; otherwise it is cleared.
            if ( info == null)
                info = new TPORTG_INFO() ;
            else
	    		info.clear();

        // Every path after this allocation reaches error_r, by goto or by leaving the loop, so the
        // buffer is freed before the result is checked.
        nint buff = DSH_Malloc.AllocMem(BUFF_SIZE, 9440) ;

	    HSMS.D_InitItemGet(ref smsg);

        int retx = HSMS.D_GetITEM_LX(ref smsg, 3) ;
        if ( retx < 0 ) goto error_r ;

        retx = HSMS.D_GetITEM_A(ref smsg, ref info.action) ;
        if ( retx < 0 ) goto error_r ;

        retx = HSMS.D_GetITEM_A(ref smsg, ref info.name) ;
        if ( retx < 0 ) goto error_r ;

        retx = HSMS.D_GetITEM_L(ref smsg) ;
        if ( retx < 0 ) goto error_r ;

        // With count 0 the list is left unallocated and retx 0 lets the method return 0.
        info.count = retx ;
        if ( retx > 0 )
        {
            info.list = new TPORT_PARA[retx] ;

            for (int i = 0; i < info.count; i++)
            {
                info.list[i] = new TPORT_PARA() ;
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0)
                    break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].name);
                if (retx < 0)
                    break;

                // The value's format is peeked from smsg.next and kept, since both the read and
                // the later conversion need it.
                info.list[i].format = smsg.next;

                retx = HSMS.D_GetItem(ref smsg, smsg.next, buff, BUFF_SIZE);
                if (retx < 0)
                    break;

                info.list[i].size = retx ;
                // A zero-length value leaves value unassigned while size is recorded as 0.
                if ( retx > 0 )
                {
                    info.list[i].value = class_data_lib.PtrToFormatData(buff, info.list[i].format, retx, 5507) ;
                }
            }
        }
        error_r:;

        DSH_Malloc.FreeMemory(buff) ;

        // A failure returns -1 without clearing info, so entries decoded before it remain.
        if (retx < 0)
            return -1 ;

        return 0 ;
        }

        /// <summary>
        /// This reuses the carrier action error structure. CAACK is written here as format 8, while
        /// S3F18 uses format 41. A failed write frees the buffer and returns -1.
        /// </summary>
        static public int EncodeS3F24(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {

            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 24, 0, BUFF_SIZE) ;

            int retx = HSMS.D_PutITEM_L(ref smsg, 2) ;
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref erinfo.caack, 1);
            if (retx < 0) goto error_r;

            retx = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
            if (retx < 0) goto error_r;

            // err_list must hold err_count entries; each is written as a two-element list of a U1
            // code and its text.
            for (int i = 0; i < erinfo.err_count; i++)
            {
                retx = HSMS.D_PutITEM_L(ref smsg, 2);
                if (retx < 0) break;

                retx = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                if (retx < 0) break;

                retx = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                if (retx < 0) break;
            }

            error_r:;
            if (retx < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer) ;
                return -1;
            }
            return 0 ;
        }

        /**
			@brief S03F23 Encode Msg

			@param [out] smsg	Encoded Message
			@param [in] info      Encode Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int EncodeS3F23(ref DSHMSG smsg, TPORTG_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 23, 1, BUFF_SIZE);

            int retx = HSMS.D_PutITEM_L(ref smsg, 3);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.action);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_A(ref smsg, info.name);
            if (retx < 0)
                goto error_r;

            retx = HSMS.D_PutITEM_L(ref smsg, info.count);
            if (retx < 0)
                goto error_r;

            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {
                    retx = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (retx < 0) break;

                    retx = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);
                    if (retx < 0) break;

                    // Each value goes out with the format and size stored in its entry, the fields
                    // DecodeS3F23 fills.
                    retx = HSMS.D_PutItem(ref smsg, info.list[i].format, info.list[i].value, info.list[i].size);
                    if (retx < 0) break;
                }
            }
        error_r:;
            if (retx < 0)
            {
                // A failed write frees the message buffer and returns -1.
                DSH_Malloc.FreeMemory(smsg.buffer) ;
                return -1;
            }
            return 0 ;
        }

        /**
			@brief Decode S03F24 Message

			@param [in] smsg		Recieved Message
			@param [out] erinfo        Decoded Info

			@return 0이상: Success, 0미만: Error
		*/
        static public int DecodeS3F24(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
        {
            // erinfo must already exist since it is cleared directly.
            erinfo.clear() ;

            HSMS.D_InitItemGet(ref smsg);

            int retx = HSMS.D_GetITEM_LX(ref smsg, 2) ;
            if (retx < 0) goto error_r;

            // caack is read as one binary item, the format EncodeS3F24 writes.
            retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref erinfo.caack, 1);
            if (retx < 0) goto error_r;

            retx = HSMS.D_GetITEM_L(ref smsg);
            if (retx < 0) goto error_r;

            erinfo.err_count = retx ;
            // For a count of 0 err_list is not allocated and the loop does not run.
            if (retx > 0)
                erinfo.err_list = new TERR_INFO[retx];

            for (int i = 0; i < erinfo.err_count; i++)
            {
                erinfo.err_list[i] = new TERR_INFO() ;
                retx = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (retx < 0) break;

                retx = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                if (retx < 0) break;

                retx = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[i].errtext);
                if (retx < 0) break;
            }

            error_r:;
            // On failure the entries read so far stay in erinfo; only the -1 return signals it.
            if (retx < 0)
                return -1 ;
            return 0 ;
        }
    }
}
