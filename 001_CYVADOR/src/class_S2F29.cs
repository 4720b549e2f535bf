/*
 * Encodes and decodes S2F29 constant-namelist requests and their S2F30 replies. A request lists
 * ECIDs, and an empty list means every constant known to EngAPI.M_EC. Each reply entry is a
 * six-item list: ID, name, minimum, maximum, nominal value and units. DecodeS2F30 looks up each
 * returned ID in EngAPI.M_EC to learn the format of its three limit values. It reads those values
 * through one scratch buffer of DATA_SIZE bytes, which is freed on both the success and failure
 * paths.
 */
using System;

namespace CYVADOR
{
	public class class_S2F29
	{
		static int BUFF_SIZE = 16384;
		static int ID_LIST_SIZE = 4096;
		static int DATA_SIZE = 131072;

		/// <summary>
		/// Replaces BUFF_SIZE, which is shared by all later EncodeS2F30 and EncodeS2F29 calls.
		/// </summary>
		public static void set_S2F29_MSG_size(int buff_size)
		{
			BUFF_SIZE = buff_size;
		}

		
		public static int DecodeS2F29(ref DSHMSG smsg, ref TVID_LIST ec_list)
		{
			int rc,i;

			if (ec_list == null)
			{
				ec_list = new TVID_LIST();
			}
			else ec_list.count = 0;

			HSMS.D_InitItemGet(ref smsg);

			rc = HSMS.D_GetITEM_L(ref smsg);

			if (rc >= 0)
			{
				ec_list.count = rc;

				// An empty request is expanded here to all id_count IDs from EngAPI.M_EC, so
				// EncodeS2F30 receives an empty list only when id_count is 0.
				if (rc == 0)
				{
					ec_list.count = EngAPI.M_EC.id_count;
					ec_list.id_list = new UInt32[ec_list.count];
					EngAPI.M_EC.get_id_list(ec_list.id_list,ec_list.count);
				}
				else
				{
					ec_list.id_list = new UInt32[rc];

					for (i=0;i< ec_list.count; i++)
					{
						rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_ECID_format(), 
											ref ec_list.id_list[i], 1);
						if (rc < 0) break;
					}
				}

			}

			if (rc < 0) return -1;

			return 0;
		}

		public static int EncodeS2F30(ref DSHMSG smsg, TVID_LIST list)
		{
			int rc,i;

			// If count is still 0 here, the IDs are fetched again from EngAPI.M_EC, up to
			// ID_LIST_SIZE (4096).
			if (list.count == 0)	//호스트에서 ECID에 0 주었음. 
			{
				list.id_list = new UInt32[ID_LIST_SIZE];

				list.count = EngAPI.M_EC.get_id_list(list.id_list,ID_LIST_SIZE);
			}

			HSMS_LIB.setup_DSHMSG(ref smsg,2,30,0,BUFF_SIZE);

			rc = HSMS.D_PutITEM_L(ref smsg, list.count);

			if (rc >= 0)
			{
				for (i=0; i< list.count; i++)
				{
					// Each entry is opened as a six-element list before its ID is looked up; an
					// unknown ID aborts the entire reply.
					rc = HSMS.D_PutITEM_L(ref smsg,6);

					UInt32 id = list.id_list[i];

					if (rc < 0) break;

					TV_INFO info = EngAPI.M_EC.get_TV_INFO(id);

					if (info == null) 
					{
						rc = -1;
						break;
					}

					rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ECID_format(), 
										ref info.vid, 1);
					if (rc < 0) break;

					rc = HSMS.D_PutITEM_A(ref smsg, info.name);
					if (rc < 0) break;

					// A missing limit (IntPtr.Zero) is written as a zero-length item in the
					// constant's format, which keeps the six-element shape; otherwise it is
					// written with size info.asize. The same rule applies to max and nominal
					// below.
					if (info.min == IntPtr.Zero)
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.min, 0);
					}
					else
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.min, info.asize);
					}

					if (rc < 0) break;

					if (info.max == IntPtr.Zero)
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.max, 0);
					}
					else
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.max, info.asize);
					}

					if (rc < 0) break;


					if (info.nominal == IntPtr.Zero)
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.nominal, 0);
					}
					else
					{
						rc = HSMS.D_PutItem(ref smsg, info.format, info.nominal, info.asize);
					}

					if (rc < 0) break;

					rc = HSMS.D_PutITEM_A(ref smsg, info.units);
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

		public static int EncodeS2F29(ref DSHMSG smsg, TVID_LIST list)
		{
			int rc,i;
			
			HSMS_LIB.setup_DSHMSG(ref smsg,2,29,1, BUFF_SIZE);
			rc = HSMS.D_PutITEM_L(ref smsg,list.count);

			if (rc >= 0)
			{
				for (i=0; i< list.count; i++)
				{
					rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), 
						ref list.id_list[i],1);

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

		public static int DecodeS2F30(ref DSHMSG smsg, ref TEC_NAME_LIST list)
		{
			if (list == null)
			{
				list = new TEC_NAME_LIST();
			}
			else list.clear();

			int rc,i,format;

			format = HSMS_LIB.get_ECID_format();
			HSMS.D_InitItemGet(ref smsg);

			IntPtr value_ptr = PRILAVEL_Malloc.AllocMem(DATA_SIZE,
				(int)data_type.NGTV_SXIF_CLEAR_S2F30_DATA);


			rc = HSMS.D_GetITEM_L(ref smsg);

			if (rc >= 0)
			{
				list.count = rc;
				list.name_list = new TEC_NAME[rc];

				for (i=0; i< list.count; i++)
				{
					list.name_list[i] = new TEC_NAME();

					rc = HSMS.D_GetITEM_LX(ref smsg,6);
					if (rc < 0) break;

					// The ID must arrive in the configured ECID format; otherwise decoding stops
					// with -1.
					if (smsg.next != format) 
					{
						rc = -1;
						break;
					}
					rc = HSMS.D_GetItem(ref smsg,smsg.next,
						ref list.name_list[i].ecid,1);
					if (rc < 0) break;

					// The ID must be known locally, because its format decides how the min, max
					// and nominal values are read.
					TV_INFO info = EngAPI.M_EC.get_TV_INFO(list.name_list[i].ecid);

					if (info == null) 
					{
						rc = -1;
						break;
					}
					rc = HSMS.D_GetITEM_A(ref smsg,ref list.name_list[i].name);
					if (rc < 0) break;

					// Each of min, max and nominal is read into the scratch buffer, with DATA_SIZE
					// (131072) as the limit. It is copied out using the byte count that D_GetItem
					// returned.
					rc = HSMS.D_GetItem(ref smsg, info.format,value_ptr,DATA_SIZE);
					if (rc < 0) break;

					list.name_list[i].ecmin = 
						class_data_lib.PtrToFormatData(value_ptr,info.format,rc,
						(int)data_type.NGTV_SXIF_CLEAR_ECMIN);

					rc = HSMS.D_GetItem(ref smsg, info.format,value_ptr,DATA_SIZE);
					if (rc < 0) break;

					list.name_list[i].ecmax = 
						class_data_lib.PtrToFormatData(value_ptr,info.format,rc,
						(int)data_type.NGTV_SXIF_CLEAR_ECMAX);

					rc = HSMS.D_GetItem(ref smsg, info.format,value_ptr,DATA_SIZE);
					if (rc < 0) break;

					list.name_list[i].nominal = 
						class_data_lib.PtrToFormatData(value_ptr,info.format,rc,
						(int)data_type.NGTV_SXIF_CLEAR_NOMINAL);

					// Units are read as ASCII whatever the constant's format is.
					rc = HSMS.D_GetItem(ref smsg, (int)data_format.ASCII,value_ptr,DATA_SIZE);
					if (rc < 0) break;

					list.name_list[i].units = 
						class_data_lib.PtrToFormatData(value_ptr,(int)data_format.ASCII,rc,
						(int)data_type.NGTV_SXIF_CLEAR_NOMINAL_2);
				}
			}

			// On success rc is set to 0, because it would otherwise hold the last item size or the
			// list count. On failure the negative rc is returned unchanged.
			if (rc < 0) 
			{
				list.clear();
			}
			else rc = 0;

			PRILAVEL_Malloc.FreeMemory(value_ptr);

			return rc;
		}
	}
}
