/*
 * Parses sub-command records from a byte buffer into AL, CE and RP info objects and registers each
 * with the engine. Each loader starts at pos and repeatedly reads a 4-character command name, maps
 * it with class_vconf.identify_sub_cmd, then reads a length written as 8 hex characters followed
 * by the value. When pos reaches str_size with rtn 0, the object is passed to alloc_and_set and
 * then set on the matching EngAPI table. Each call replaces the object held in its class's static
 * field.
 */
namespace CYVADOR
{
    using System.Windows.Forms;

	//
	//	class_load
	//

	class class_load_AL
	{
		/// <summary>
		/// Replaced with a new object at the start of every load_al call.
		/// </summary>
		private static TAL_INFO al_info;

		/// <summary>
		/// pos is shared with the caller and advanced through the buffer; err_cmt is written only
		/// on a failed read.
		/// </summary>
		public static int load_al( int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt )
		{
			al_info = new TAL_INFO(id);
			al_info.alid = id;
			al_info.name = vname;
			al_info.ceoff_name = "";
			// Both CE names default to empty strings, so records without them still hold strings.
			al_info.ceon_name = "";

			string	cmd_item;
			int		rtn;

			int		len = 0;
			int		i;
			
			for (;;){
				// Reaching str_size is the normal end and sets rtn to 0, which allows registration
				// below.
				if ( pos >= str_size ) { rtn = 0; break; }
				OutLine( ch_buf, pos, str_size );
				cmd_item = class_str.get_str_from_ch( ch_buf, ref pos, 4, str_size );
				if ( cmd_item == "" ){
					rtn = -1;
					err_cmt = "command not found";
					break;
				}

				//設定された cmd_item にマッチする 次のオブジェクトのパラメータを取り出す
				i = class_vconf.identify_sub_cmd( cmd_item );
				// A negative index means the name matched no known sub-command.
				if ( i < 0 ){
					rtn = -1;
					err_cmt = "command parameter name error";
					break;
				}

				switch( i ){
				case (int)ENUM_ALSUB1_CMD.eALCMD_name:
					// Reads the value length into len; the value bytes follow it.
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					al_info.name = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					// Moves pos past the len value bytes to the next command name.
					pos += len;
					break;

				case (int)ENUM_ALSUB1_CMD.eALCMD_code:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					// The converted value is held in rtn first, so a negative result skips the
					// assignment.
					if((rtn = class_data_lib.make_byte_array_to_int( ch_buf, ref pos, str_size, len))<0) break;
					al_info.alcd = (uint)rtn;
					break;

				case (int)ENUM_ALSUB1_CMD.eALCMD_text:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					al_info.altx = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					pos += len;
					break;

				case (int)ENUM_ALSUB1_CMD.eALCMD_ceon_name:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					al_info.ceon_name = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					pos += len;
					break;

				case (int)ENUM_ALSUB1_CMD.eALCMD_ceoff_name:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					al_info.ceoff_name = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					pos += len;
					break;

				case (int)ENUM_ALSUB1_CMD.eALCMD_enabled:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					if ( (rtn = class_data_lib.make_byte_array_to_int( ch_buf, ref pos, str_size, len ) ) < 0 ) break;
					al_info.enabled = rtn;
					break;

				// Recognised but stores nothing.
				case (int)ENUM_ALSUB1_CMD.eSET_END:
					break;
				}

			}

			// Registers only when parsing ended with rtn 0; set runs only if alloc_and_set
			// returned a non-negative value.
			if ( rtn == 0 ){	
				rtn = EngAPI.M_AL.alloc_and_set( id, al_info );
				if( 0 <= rtn ) rtn = EngAPI.M_AL.set( id, al_info );
			}

			return 0;

		}

		/// <summary>
		/// Empty body; called with the current position before each command is read.
		/// </summary>
		public static void	OutLine( byte[] buff, int pos, int len )
		{
		}	

	}

	class class_load_CE
	{
		private static TCE_INFO ce_info;

		public static int load_ce( int cmd, string rpname, uint id, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt )
		{
			ce_info = new TCE_INFO( id );
			ce_info.ceid = id;
			ce_info.name = rpname;
			string	cmd_item;
			int		rtn;

			int		len = 0;
			int		i;
			int		cmd_index = 0;
			int		rp_index = 0;
			// Scratch space for up to 256 setc names, later copied into an exact-size rpname_list.
			string[] dummy_list = new string[256];
			
			for (;;){
				if ( pos >= str_size ) { rtn = 0; break; }
				OutLine( ch_buf, pos, str_size );
				cmd_item = class_str.get_str_from_ch( ch_buf, ref pos, 4, str_size );
				if ( cmd_item == "" ){
					rtn = -1;
					err_cmt = "command not found";
					break;
				}

				//設定された cmd_item にマッチする 次のオブジェクトのパラメータを取り出す
				cmd_index = class_vconf.identify_sub_cmd( cmd_item );
				if ( cmd_index < 0 ){
					rtn = -1;
					err_cmt = "command parameter name error";
					break;
				}

				switch( cmd_index ){
				case (int)ENUM_CESUB1_CMD.eCECMD_enabled:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					if ( ( rtn = class_data_lib.make_byte_array_to_int( ch_buf, ref pos, str_size, len ) ) < 0 ) break;
					// Only the value 1 enables; any other non-negative value disables.
					if ( rtn == 1 ) ce_info.enabled = true;
					else ce_info.enabled = false;
					break;

				case (int)ENUM_CESUB1_CMD.eCECMD_setc:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					string work_name = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					// rp_index counts names read, e.g. three setc commands give rp_index 3 and a
					// three-element rpname_list.
					dummy_list[rp_index++] = work_name;
					pos += len;
					break;

				}

			}

			if ( rtn == 0 ){	
				// rp_count is set even when zero, in which case rpname_list is not assigned here.
				ce_info.rp_count = rp_index;
				if ( rp_index > 0 ){
					ce_info.rpname_list = new string[rp_index];
					for ( i=0; i<rp_index; i++ ){
						ce_info.rpname_list[i] = dummy_list[i];
					}
				}
				rtn = EngAPI.M_CE.alloc_and_set( id, ce_info );
				if( 0 <= rtn ) rtn = EngAPI.M_CE.set( id, ce_info );
			}

			return 0;

		}

		public static void	OutLine( byte[] buff, int pos, int len )
		{
		}	

	}


	class class_load_RP
	{
		private static TRP_INFO rp_info;

		public static int load_rp( int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt )
		{
			rp_info = new TRP_INFO(id);
			rp_info.rpid = id;
			rp_info.name = vname;
			string	cmd_item;
			int		rtn;

			int		len = 0;
			int		i;
			
			// Same scheme as the CE loader: vname values collect here and are copied into a
			// vname_list of length v_index.
			string[] dummy_list = new string[256];
			int v_index = 0;
			int cmd_index = 0;

			for (;;){
				if ( pos >= str_size ) { rtn = 0; break; }
				cmd_item = class_str.get_str_from_ch( ch_buf, ref pos, 4, str_size );
				if ( cmd_item == "" ){
					rtn = -1;
					err_cmt = "command not found";
					break;
				}

				cmd_index = class_vconf.identify_sub_cmd( cmd_item );
				if ( cmd_index < 0 ){
					rtn = -1;
					err_cmt = "command parameter name error";
					break;
				}

				// Only vname reads a value; other recognised sub-commands leave pos unchanged.
				switch( cmd_index ){
				case (int)ENUM_RPSUB1_CMD.eRPCMD_vname:
					if ( class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref len ) < 0 ){
						err_cmt = "command form length error";
						rtn = -1;
						break;
					}
					string work_name = class_data_lib.byte_array_to_string( ch_buf, ref pos, str_size, len );
					dummy_list[v_index++] = work_name;
					pos += len;
					break;

				}

			}

			if ( rtn == 0 ){	
				rp_info.v_count = v_index;
				if ( v_index > 0 ){
					rp_info.vname_list = new string[v_index];
					for ( i=0; i<v_index; i++ ){
						rp_info.vname_list[i] = dummy_list[i];
					}
				}
				// Registers the collected names the same way the other loaders do.
				rtn = EngAPI.M_RP.alloc_and_set( id, rp_info );
				if( 0 <= rtn ) rtn = EngAPI.M_RP.set( id, rp_info );
			}

			return 0;

		}

		/// <summary>
		/// Empty body, and load_rp does not call it.
		/// </summary>
		public static void	OutLine( byte[] buff, int pos, int len )
		{
		}	

	}
}
