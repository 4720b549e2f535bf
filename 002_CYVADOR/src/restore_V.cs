/*
 * Parses one variable record from a backup message and, when asked, applies it to the registered
 * variable. get_v_info fills wk_info from class_V, then overwrites it from the record: id check,
 * name, format, value, limits, collection events and timestamp. A 256 KB tracked scratch buffer is
 * freed before the method returns. On a parse failure wk_info is cleared and -1 is returned. With
 * f nonzero, set_v_info replaces the value, the link list, the limits and the event lists of the
 * variable found by id.
 */
using System;


namespace CYVADOR
{
	class restore_V
	{
		/// <summary>
		/// Capacity given when reading a value item into the scratch buffer.
		/// </summary>
		const int BUFF_SIZE = 1024 * 256;

		public static int get_v_info(ref DSHMSG smsg, uint vid, int f)
		{
			int rc;

			// The record must be a seven-item list. For VARIABLE_ID the link count and link list
			// take the places of the value and limits items, so both layouts hold seven.
			rc = HSMS.D_GetITEM_LX(ref smsg, 7);
			if (rc < 0){
				return -1;
			}

			TV_INFO wk_info = new TV_INFO();
			// A negative result ends here, before the scratch buffer is allocated.
			rc = class_V.get( vid, ref wk_info);
			if ( rc < 0)
				return -1;

			IntPtr tmp = DSH_Malloc.AllocMem(BUFF_SIZE, 7001);

			// do/while(false) sends every failure to the single FreeMemory of tmp.
			do {
				uint tvid = 0;
				rc = HSMS.D_GetItem(ref smsg, DATA_FMT.U4, ref tvid, 1);
				if (rc < 0){
					break;
				}
				// A record stored under another id is rejected with -1.
				if (vid != tvid){
					rc = -1;
					break;
				}

				//-----
				rc = HSMS.D_GetITEM_A(ref smsg, ref wk_info.name);
                if (rc < 0){
					break;
				}
				//-----
				rc = HSMS.D_GetItem (ref smsg, DATA_FMT.U4, ref wk_info.format, 1);
				if (rc < 0){
					break;
				}

				int fmt = wk_info.format;

				// A VARIABLE_ID value is an I4 link count followed by a list of that many U4 ids;
				// with 0 links the link fields are untouched.
				if (fmt == DATA_FMT.VARIABLE_ID){
					int elem_count = 0;

					// 1st  get link count
					rc =  HSMS.D_GetItem(ref smsg, DATA_FMT.I4, ref elem_count, 1);
					if (rc < 0){
						break;
					}
					wk_info.set_value(elem_count);
					rc =  HSMS.D_GetITEM_LX( ref smsg, elem_count);

					if (rc < 0){
						break;
					}

					if (elem_count > 0 ){
						wk_info.link_v_count = elem_count;
						wk_info.link_vid_list = new uint[elem_count];

						for (int i=0; i<elem_count; i++){
							rc = HSMS.D_GetItem( ref smsg, 
								DATA_FMT.U4,
								ref wk_info.link_vid_list[i], 1);
							if (rc < 0){
								break;
							}
						}
						if (rc < 0){
							break;
						}
					}
				}
				else if ( fmt != DATA_FMT.A2 && 
					fmt != DATA_FMT.A3){
					// rc is the element count, kept as asize, and the value block holds
					// get_data_fmt_size(format) times rc bytes. For example, 3 elements of a
					// 4-byte format give a 12-byte block copied from tmp.
					rc = HSMS.D_GetItem( ref smsg, 
						smsg.next, tmp, BUFF_SIZE);
					if ( rc < 0){
						break;
					}
					wk_info.asize = rc;

					int size = HSMS_LIB.get_data_fmt_size( 
						wk_info.format) * rc;
					wk_info.value = 
						DSH_Malloc.AllocMem(size, 7010);

					class_data_lib.copy_memory( wk_info.value, 
						tmp, size);

				}
				else if ( fmt == DATA_FMT.A2 || 
					fmt == DATA_FMT.A3){
					rc = HSMS.D_GetItem( ref smsg, 
						smsg.next, tmp, BUFF_SIZE);
					if ( rc < 0){
						break;
					}
					
					wk_info.asize = rc;

					// An empty string leaves value unset; the text is kept zero-ended, as its readers take it.
					if (rc > 0){
						// For example, a 5-character value gets a 6-byte zeroed block with 5 bytes
						// copied in.
						wk_info.value = DSH_Malloc.CAllocMem(rc + 1, 7011);
					
						class_data_lib.copy_memory( wk_info.value, 
							tmp, rc);
					}
				}
			//----------
				if (fmt != DATA_FMT.VARIABLE_ID){
					rc =  HSMS.D_GetITEM_L(ref smsg);
					if (rc < 0){
						break;
					}

					if (rc > 0){
						wk_info.limit = new TLIMIT_INFO();
						wk_info.limit.limitid_count = rc;
						wk_info.limit.limitid_list 
							= new TLIMIT_ID_INFO[rc];

						for(int i=0; i<wk_info.limit.limitid_count; i++){

							wk_info.limit.limitid_list[i] 
								= new TLIMIT_ID_INFO();

							rc =  HSMS.D_GetITEM_LX(ref smsg, 3);
							if (rc < 0){
								break;
							}

							rc = HSMS.D_GetItem ( ref smsg, 
								DATA_FMT.B,
								ref wk_info.limit.limitid_list[i].limit_id, 1);
							if (rc < 0){
								break;
							}

							// Numeric bounds are one element of fmt each, read into blocks of
							// get_data_fmt_size(fmt) bytes; string bounds go through StrToTasmMem.
							if (fmt != DATA_FMT.A2 && 
								fmt != DATA_FMT.A3){
								int size = HSMS_LIB.get_data_fmt_size( 
									fmt);

								wk_info.limit.limitid_list[i].upperdb 
									= DSH_Malloc.AllocMem(size, 7013);

								rc = HSMS.D_GetItem (ref smsg, fmt, 
									wk_info.limit.limitid_list[i].upperdb, 1);
								if (rc < 0){
									break;
								}

								wk_info.limit.limitid_list[i].lowerdb 
									= DSH_Malloc.AllocMem(size, 7014);
								rc = HSMS.D_GetItem (ref smsg, fmt, 
									wk_info.limit.limitid_list[i].lowerdb, 1);
								if (rc < 0){
									break;
								}
							}
							else if (fmt == DATA_FMT.A2 || 
								fmt == DATA_FMT.A3){
								string temp_str = "";

								rc = HSMS.D_GetITEM_A( ref smsg, 
									ref temp_str);
								if (rc < 0){
									break;
								}

								IntPtr p;

								{
									p = DSH_Malloc.StrToTasmMem( 
										temp_str, 7015);

									wk_info.limit.limitid_list[i].upperdb = p;
								}

								rc = HSMS.D_GetITEM_A( ref smsg, 
									ref temp_str);
								if (rc < 0){
									break;
								}

								{
									p = DSH_Malloc.StrToTasmMem( 
										temp_str, 7016);
									wk_info.limit.limitid_list[i].lowerdb = 
										p;
								}
							}
						}

						// Carries a failure inside the limit loop out of the do block.
						if (rc < 0){
							break;
						}
					}
				//--------
				}
				//--------
				rc =  HSMS.D_GetITEM_L(ref smsg);
				if (rc < 0){
					break;
				}

				wk_info.ce_count = rc;

				if (rc > 0){
					wk_info.ce_name_list = new string[rc];
					wk_info.ceid_list = new uint[rc];

					for (int i=0; i<wk_info.ce_count; i++){
						rc =  HSMS.D_GetITEM_LX(ref smsg, 2);
						if (rc < 0){
							break;
						}

						rc =  HSMS.D_GetITEM_A(ref smsg, 
							ref wk_info.ce_name_list[i]);

						if (rc < 0){
							break;
						}

						rc =  HSMS.D_GetItem( ref smsg, 
							DATA_FMT.U4,
							ref wk_info.ceid_list[i], 1);
						if (rc < 0){
							break;
						}
					}
					if (rc < 0){
						break;
					}
				}

			//-----
				rc =  HSMS.D_GetITEM_L(ref smsg);
				if (rc < 0){
					break;
				}

				// A timestamp is taken only from a list of exactly 8 U2 items, in the order year,
				// month, day of week, day, hour, minute, second and millisecond. A list of any
				// other length is skipped without reading its items.
				if (rc == 8){
					rc = 0;
					ushort	x = 0;
					wk_info.tstamp = new class_DateTime();

					//-----
					while (true){
						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Year = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Month = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.DayOfWeek = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Day = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Hour = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Minute = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Second = x;

						rc = HSMS.D_GetItem_U2( ref smsg, 
							DATA_FMT.U2, ref x, 1);
						if ( rc < 0 ){
							break;
						}
						wk_info.tstamp.Millsecond = x;

						break;
					}
				}	// end of if ( rc == 8)

				break;
			} while (false);
			//-----
			DSH_Malloc.FreeMemory(tmp);

			// A failed parse clears wk_info, and set_v_info is not reached.
			if (rc < 0){
				wk_info.clear();
				return -1;
			}
			//------
			if (f != 0){
				rc = set_v_info(vid, wk_info);
			}

			return 0;
		}

		public static int set_v_info(uint vid, TV_INFO src_info)
		{
			// The target is looked up by src_info.vid, and an unknown id gives -1.
			TV_INFO dest_info = class_V.get_TV_INFO( src_info.vid);
			if ( dest_info == null)
				return -1;
			if ( src_info == null)
				return -1;

			int count;
			
			dest_info.asize = src_info.asize;

			// The old value block is freed and the pointer zeroed before CopyPtrToFormatData
			// receives it by ref, together with the source format and asize.
			if ( dest_info.value != IntPtr.Zero){
				DSH_Malloc.FreeMemory(dest_info.value);
				dest_info.value = IntPtr.Zero;
			}

			class_data_lib.CopyPtrToFormatData( 
				ref dest_info.value,    // destination ptr
				src_info.value,         // source ptr
				src_info.format,
				dest_info.asize);

			if (src_info.format == DATA_FMT.VARIABLE_ID 
				&& src_info.link_v_count > 0){

				dest_info.link_v_count = src_info.link_v_count;
			    dest_info.link_vid_list = new uint[dest_info.link_v_count];
			    dest_info.link_vname_list = new string[dest_info.link_v_count];

				for (int i= 0; i< dest_info.link_v_count; i++){
					dest_info.link_vid_list[i] 
						= src_info.link_vid_list[i];
					// Each link name is looked up again, and an id with no registered variable
					// gets an empty name.
					TV_INFO link_info = class_V.get_TV_INFO(dest_info.link_vid_list[i]);
					dest_info.link_vname_list[i] 
						= (link_info != null) ? link_info.name : "";
				}
			}	//-------------------------------------------------
				// rev.2.2
			if (dest_info.limit != null){
				dest_info.limit.clear();
				dest_info.limit = null;
			}

			if (src_info.limit != null){
				if (src_info.limit.limitid_list != null){
					if ((count = src_info.limit.limitid_count) > 0){
						dest_info.limit = new TLIMIT_INFO(src_info.vid);
						dest_info.limit.limitid_count = count;
						dest_info.limit.limitid_list = 
							new TLIMIT_ID_INFO[count];

						for (int i= 0;  i< count; i++){

							dest_info.limit.limitid_list[i] =	
								new TLIMIT_ID_INFO();

							dest_info.limit.limitid_list[i].limit_id
								= src_info.limit.limitid_list[i].limit_id;

							// Each bound is copied as one element of the source format.
							class_data_lib.CopyPtrToFormatData( 
								ref dest_info.limit.limitid_list[i].lowerdb,   // destination ptr
								src_info.limit.limitid_list[i].lowerdb,        // source ptr
								src_info.format,
								1);
								//--------------------
							class_data_lib.CopyPtrToFormatData( 
							ref dest_info.limit.limitid_list[i].upperdb,       // destination ptr
								src_info.limit.limitid_list[i].upperdb,        // source ptr
								src_info.format,
								1);
						}

					}
				}
			}
				//----------------
			dest_info.ce_count = src_info.ce_count;

			// Event lists are rebuilt from the source, and a count of 0 leaves both null.
			dest_info.ceid_list = null;
			dest_info.ce_name_list = null;

			if (src_info.ce_count > 0){
				dest_info.ceid_list = new uint[src_info.ce_count];
				dest_info.ce_name_list = new string[src_info.ce_count];

				for (int i= 0; i< src_info.ce_count; i++){
					dest_info.ceid_list[i]= src_info.ceid_list[i];
					dest_info.ce_name_list[i] = src_info.ce_name_list[i];
				}
			}

			return 0;
		}
	}
}
