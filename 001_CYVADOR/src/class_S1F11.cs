/*
 * Builds and reads status variable name lists. The request is a list of ids. The reply is a list
 * of id, name and units triples taken from EngAPI.M_SV. An empty request list is first filled with
 * up to 4096 ids from EngAPI.M_SV.get_id_list.
 */
namespace CYVADOR
{
	public class class_S1F11
	{
		static int BUFF_SIZE = 16384;
		static int ID_LIST_SIZE = 4096;

		/// <summary>
		/// This changes BUFF_SIZE for every later encode in this class.
		/// </summary>
		public static void set_S1F11_MSG_size(int buff_size)
		{
			// 생성된 VID가 많아 1K사이즈 MSG에서 상위보고이벤트와 상위보고서 정의의 결과가 짤려서 온다.
			BUFF_SIZE = buff_size;
		}

		// MF_LISTSVNAME
		public static int DecodeS1F11(ref DSHMSG smsg, ref TVID_LIST sv_list)
		{
			return class_V_LIB.Decode_SVID_LIST(ref smsg, ref sv_list);
		}

		// S1F12(MF_SVNAMELIST)
		public static int EncodeS1F12(ref DSHMSG smsg, TVID_LIST list)
		{
			// A count of 0 means all variables. The id array is replaced and refilled here, and
			// the caller's list object sees the change.
			if (list.count == 0)
			{
				list.id_list = new uint[ID_LIST_SIZE];
				list.count = EngAPI.M_SV.get_id_list(list.id_list, ID_LIST_SIZE);
			}
			HSMS_LIB.setup_DSHMSG(ref smsg, 1, 12, 0, BUFF_SIZE);

			int rtn = HSMS.D_PutITEM_L(ref smsg, list.count);
			if (rtn >= 0)
			{
				for (int i = 0; i < list.count; i++)
				{
					rtn = HSMS.D_PutITEM_L(ref smsg, 3);		// SVID_LIST
					uint id = list.id_list[i];
					// An id with no info record fails the whole reply, and S1F11_Proc then sends
					// an empty list instead.
					TV_INFO info = EngAPI.M_SV.get_TV_INFO(id);
					if (info == null)
					{
						rtn = -1;
						break;
					}
					// The reply writes ids in the SVID format, while the request encoder and the
					// reply decoder use the VID format.
					rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_SVID_format(), ref info.vid, 1);
					if (rtn < 0)
					{
						break;
					}
					rtn = HSMS.D_PutITEM_A(ref smsg, info.name);
					if (rtn < 0)
					{
						break;
					}
					rtn = HSMS.D_PutITEM_A(ref smsg, info.units);
					if (rtn < 0)
					{
						break;
					}
				}
			}
			if (rtn < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			else
			{
				return 0;
			}
		}

		// S1F11
		public static int EncodeS1F11(ref DSHMSG smsg, TVID_LIST sv_list)
		{
			HSMS_LIB.setup_DSHMSG(ref smsg, 1, 11, 1, BUFF_SIZE);
			int rtn = HSMS.D_PutITEM_L(ref smsg, sv_list.count);
			for (int i = 0; i < sv_list.count; i++)
			{
				rtn = HSMS.D_PutItem_U4(ref smsg, HSMS_LIB.get_VID_format(), ref sv_list.id_list[i], 1);
				if (rtn < 0)
				{
					break;
				}
			}
			if (rtn < 0)
			{
				PRILAVEL_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			else
			{
				return 0;
			}
		}

		// S1F12(MF_SVNAMELIST)
		public static int DecodeS1F12(ref DSHMSG smsg, ref TSV_NAME_LIST list)
		{
			int rtn = 0;
			list.clear();
			HSMS.D_InitItemGet(ref smsg);
			rtn = HSMS.D_GetITEM_L(ref smsg);
			// A count of 0 returns success with an empty list, and a negative count returns -1.
			if (rtn > 0)
			{
				list.count = rtn;
				list.name_list = new TSV_NAME[rtn];
				for (int i = 0; i < list.count; i++)
				{
					list.name_list[i] = new TSV_NAME();
					rtn = HSMS.D_GetITEM_L(ref smsg);
					// Each entry must be a list of exactly three. Any other size fails, and the
					// whole list is cleared.
					if (rtn != 3)
					{
						rtn = -1;
						break;
					}
					rtn = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.name_list[i].svid, 1);
					if (rtn < 0)
					{
						break;
					}
					rtn = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[i].name);
					if (rtn < 0)
					{
						break;
					}
					rtn = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[i].units);
					if (rtn < 0)
					{
						break;
					}
				}
			}
			if (rtn < 0)
			{
				list.clear();
				return -1;
			}
			else
			{
				return 0;
			}
		}
	}
}
