/*
 * Builds and parses S2F13 requests for constant values by ID and their S2F14 replies. Each encoder
 * reserves a message with setup_DSHMSG, writes a list header and then one item per entry. On any
 * write failure it releases the buffer with free_DSHMSG and returns -1. DecodeS2F14 walks the
 * incoming items, recursing through decode_v_list_data for nested lists and allocating unmanaged
 * storage for each scalar value. The fourth setup argument is 1 in every request encoder in these
 * files and 0 in every reply encoder that calls setup_DSHMSG.
 */
namespace CYVADOR
{
	public class class_S2F13
	{
		static int BUFF_SIZE = 8192;
		static int ID_LIST_SIZE = 4096;
		public static int DecodeS2F13(ref DSHMSG smsg, ref TVID_LIST sv_list)
		{
			return class_V_LIB.Decode_ECID_LIST(ref smsg,ref sv_list);
		}

		// 장비쪽 S2F14 보내는 데이타 만듬.. 

		public static int EncodeS2F14(ref DSHMSG smsg, TVID_LIST list)
		{
			int rc,i;

			// An empty list means all constants: it is refilled from EngAPI.M_EC, up to
			// ID_LIST_SIZE (4096) IDs.
			if (list.count == 0)
			{
				list.id_list = new uint[ID_LIST_SIZE];
				list.count = EngAPI.M_EC.get_id_list(list.id_list,ID_LIST_SIZE);
			}

			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 14, 0, BUFF_SIZE);

			rc = HSMS.D_PutITEM_L(ref smsg, list.count);

			if (rc >= 0)
			{
				for (i=0; i< list.count; i++)
				{
					uint id;
					TV_INFO info;
					id = list.id_list[i];

					info = EngAPI.M_EC.get_TV_INFO(id);

					// An ID unknown to EngAPI.M_EC aborts the whole reply rather than skipping
					// that one entry.
					if (info == null)
					{
						rc = -1;
						break;
					}
					rc = class_V_LIB.encode_var(ref smsg,id);
					if (rc < 0) break;
				}
			}
			if (rc < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			return 0;
		}

		public static int EncodeS2F13(ref DSHMSG smsg, TVID_LIST list)
		{
			int rc,i;

			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 13, 1, BUFF_SIZE);
			rc = HSMS.D_PutITEM_L(ref smsg, list.count);

			if (rc >= 0)
			{
				for (i=0; i< list.count; i++)
				{
					rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), 
						ref list.id_list[i], 1);

					if (rc < 0) break;

				}
			}
			if (rc < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			return 0;
		}

		//호스트쪽 S2F14 메시지 Decode해서 만듬..
 		public static int DecodeS2F14(ref DSHMSG smsg, ref TV_VALUE_LIST list)
		{
			int rc,i,fmt,msg_size = 0;

			HSMS.D_InitItemGet(ref smsg);

			list.clear();

			rc = 0;

			// When the next item is format Z the body is empty, so the list stays cleared and 0 is
			// returned.
			if (smsg.next != (int)data_format.Z)
			{
				rc = HSMS.D_GetITEM_L(ref smsg);

				if (rc >= 0)
				{
					list.count = rc;

					if (rc > 0)
					{
						list.list = new TV_VALUE[rc];

						for (i=0; i< list.count; i++)
						{
							list.list[i] = new TV_VALUE();
							fmt = list.list[i].format = smsg.next;

							// A nested list stores its element count in size, and
							// decode_v_list_data fills its elements recursively.
							if (fmt == (int)data_format.L)
							{
								rc = HSMS.D_GetITEM_L(ref smsg);
			
								if (rc < 0) break;

								list.list[i].size = rc; 

								if (rc > 0)
								{
									list.list[i].V_L_list = new TV_VALUE_LIST();
									list.list[i].V_L_list.list = new TV_VALUE[rc];

									rc = decode_v_list_data(ref smsg,ref list.list[i].V_L_list,rc);
								}
							}
							else
							{
								// The data size of the next item is read from the message; fmt is
								// passed by ref and is then used for both the allocation and the
								// read.
								msg_size = HSMS.get_fmt_data_size(ref smsg,ref fmt,ref msg_size);

								if (msg_size > 0)
								{
									int msize = msg_size;

									// ASCII values get one byte more than their data size, so 5
									// characters allocate 6 bytes.
									if (fmt == (int)data_format.ASCII) 
									{
										msize += 1;
									}
									list.list[i].value = PRILAVEL_Malloc.AllocMem(msize,(int)data_type.NGTV_SXIF_CLEAR_LIST);
								}

								rc = HSMS.D_GetItem(ref smsg,fmt, list.list[i].value, msg_size);
      				
								if (rc < 0) break;
								list.list[i].size = rc; 
							}
						}				
					}
					else
					{
						// An explicit empty top-level list is rejected, unlike a body with no
						// items at all.
						rc = -1;
					}
				}
			}

			if (rc < 0)
			{
				list.clear();
				return -1;
			}

			return 0;
		}

		/// <summary>
		/// Fills count entries of a list whose array the caller has already allocated, recursing
		/// for nested lists. Running out of items (format Z) before count entries returns -1, and
		/// any other failure clears the list and returns -1.
		/// </summary>
		public static int decode_v_list_data(ref DSHMSG smsg, ref TV_VALUE_LIST list, int count)
		{
			int i,fmt,rc = 0, data_count = 0;
			TV_VALUE vv = new TV_VALUE();

			for (i=0; i< count; i++)
			{
				list.list[i] = new TV_VALUE();

				if (smsg.next == (int)data_format.Z)
				{
					return -1;
				}

				fmt = list.list[i].format = smsg.next;

				if (fmt == (int)data_format.L)
				{
					rc = HSMS.D_GetITEM_L(ref smsg);

					if (rc < 0) break;
					vv.size = rc; 

					if (vv.size > 0)
					{
						list.list[i].V_L_list = new TV_VALUE_LIST();
						list.list[i].V_L_list.list = new TV_VALUE[rc];

						rc = decode_v_list_data(ref smsg,ref list.list[i].V_L_list,rc);

						if (rc < 0) 
						{
							list.list[i].V_L_list.clear();
							break;
						}
					}
				}
				else
				{
					data_count = HSMS.get_fmt_data_size(ref smsg,ref fmt,ref data_count);

					if (data_count > 0)
					{
						int msize = data_count;

						if (fmt == (int)data_format.ASCII) 
						{
							msize += 1;
						}
						list.list[i].value = PRILAVEL_Malloc.AllocMem(msize,(int)data_type.NGTV_SXIF_CLEAR_V_L_LIST);
					}

					rc = HSMS.D_GetItem(ref smsg,fmt,list.list[i].value, data_count);
      				
					if (rc < 0) break;
					list.list[i].size = rc; 
				}
			}
			if (rc < 0)
			{
				list.clear();
				return -1;
			}
			return 0;
		}
	}
}
