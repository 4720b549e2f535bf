/*
 * Builds and reads status variable value messages. The request is a list of ids, and the reply is
 * a list of values, each written by class_V_LIB.encode_var. An empty request means up to 4096 ids
 * from EngAPI.M_SV. The reply decoder turns each item into a TV_VALUE. Scalars are held in memory
 * from PRILAVEL_Malloc, and nested lists become child TV_VALUE_LISTs filled by decode_v_list_data,
 * which calls itself for deeper levels.
 */
namespace CYVADOR
{
	public class class_S1F3
	{
		static int BUFF_SIZE = 8192;        // 경우에 따라서 8k 요구
		static int ID_LIST_SIZE = 4096;

		/// <summary>
		/// This replaces BUFF_SIZE for every later encode in this class.
		/// </summary>
		public static void set_S1F3_MSG_size(int buff_size)
		{
			BUFF_SIZE = buff_size;
		}

		// MF_LISTSVVALUE
		public static int DecodeS1F3(ref DSHMSG smsg, ref TVID_LIST sv_list)
		{
			return class_V_LIB.Decode_SVID_LIST(ref smsg, ref sv_list);
		}

		//sv변수(S1F3에 대한 응답 S1F4 생성)
		public static int EncodeS1F4(ref DSHMSG smsg, TVID_LIST list)
		{
			// As in class_S1F11, a count of 0 means all variables, and the caller's list object is
			// refilled.
			if (list.count == 0)
			{
				list.id_list = new uint[ID_LIST_SIZE];
				list.count = EngAPI.M_SV.get_id_list(list.id_list, ID_LIST_SIZE);
			}
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 4, 0, BUFF_SIZE);

			int rtn = HSMS.D_PutITEM_L(ref smsg, list.count);
			if (rtn >= 0)
			{
				for (int i = 0; i < list.count; i++)
				{
					uint id = list.id_list[i];
					TV_INFO info = EngAPI.M_SV.get_TV_INFO(id);
					// The info lookup only confirms that the id exists. encode_var then writes the
					// value from the id itself.
					if (info == null)
					{
						rtn = -1;
						break;
					}
					rtn = class_V_LIB.encode_var(ref smsg, id);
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

		// S1F3
		public static int EncodeS1F3(ref DSHMSG smsg, TVID_LIST list)
		{
			// Among this class's encoders, only this one checks for a null list.
			if (list == null)
			{
				return (-1);
			}
			int rtn = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 3, 1, BUFF_SIZE);

            rtn = HSMS.D_PutITEM_L(ref smsg, list.count);
			if (rtn >= 0)
			{
				for (int i = 0; i < list.count; i++)
				{
					rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.id_list[i], 1);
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

		// MF_SVLIST
		// S1F4
		public static int DecodeS1F4(ref DSHMSG smsg, ref TV_VALUE_LIST list)
		{
			int lenx = 0;
			int rtn = 0;
			int fmt = 0;

			HSMS.D_InitItemGet(ref smsg);
			list.clear();

			// The loop always exits on its first pass, through one of its breaks.
			while (true)
			{
				rtn = 0;
				// A body with no item at all is a valid empty reply and returns 0 with an empty
				// list.
				if (smsg.next == (int)Data_format.NO_DATA)
				{
					// empty data no error (variable data is null)
					break;
				}
				rtn = HSMS.D_GetITEM_L(ref smsg);		// return length
				if (rtn < 0)
				{
					break;
				}
				list.count = rtn;
				// A top-level list of 0 items fails, unlike an absent body.
				if (rtn <= 0)
				{
					rtn = -1;
					break;
				}
				list.list = new TV_VALUE[rtn];
				for (int i = 0; i < list.count; i++)
				{
					list.list[i] = new TV_VALUE();
					fmt = list.list[i].format = smsg.next;			// list element type
					if (fmt == (int)Data_format.LIST)
					{
						rtn = HSMS.D_GetITEM_L(ref smsg);
						if (rtn < 0)
						{
							break;
						}
						else
						{
							list.list[i].size = rtn;
							if (rtn > 0)
							{
								list.list[i].V_L_list = new TV_VALUE_LIST();
								list.list[i].V_L_list.list = new TV_VALUE[rtn];
								// Nested lists are decoded recursively; a nested error stops the
								// decode.
								rtn = decode_v_list_data(ref smsg, ref (list.list[i].V_L_list), rtn);
								if (rtn < 0)
								{
									break;
								}
							}
							// continue skips the scalar read below. An empty nested list keeps
							// only its size of 0.
							continue;
						}
					}
					// The byte length of the next item sizes the value memory. A string gets one
					// extra byte, so a 5-byte string gets 6.
					lenx = HSMS.get_fmt_data_size(ref smsg, ref fmt, ref lenx);
					if (lenx > 0)
					{
						int lx = lenx;
						if (fmt == (int)Data_format.STR)
						{
							lx += 1;
						}
						list.list[i].value = PRILAVEL_Malloc.AllocMem(lx, 1791);
					}
					rtn = HSMS.D_GetItem(ref smsg, fmt, list.list[i].value, lenx);
					if (rtn < 0)
					{
						break;
					}
					list.list[i].size = rtn;
				}
				break;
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

		public static int decode_v_list_data(ref DSHMSG smsg, ref TV_VALUE_LIST list, int count)
		{
			int rtn = 0;
			int fmt;
			int lenx = 0;
			for (int i = 0; i < count; i++)
			{
				list.list[i] = new TV_VALUE();
				// Inside a nested list, a missing item fails at once, unlike the top level, where
				// no data is valid.
				if (smsg.next == (int)Data_format.NO_DATA)
				{
					return (-1);
				}
				fmt = list.list[i].format = smsg.next;
				if (fmt == (int)Data_format.LIST)
				{
					rtn = HSMS.D_GetITEM_L(ref smsg);
					if (rtn < 0)
					{
						break;
					}
					else
					{
						list.list[i].size = rtn;
						// An empty nested list keeps size 0 and gets no child list.
						if (list.list[i].size <= 0) continue;   // empty
						list.list[i].V_L_list = new TV_VALUE_LIST();
						list.list[i].V_L_list.list = new TV_VALUE[rtn];
						rtn = decode_v_list_data(ref smsg, ref (list.list[i].V_L_list), rtn);
						if (rtn < 0)
						{
							// On a nested failure the child list is cleared first, and then each
							// enclosing level clears its own list on the way out.
							list.list[i].V_L_list.clear();
							break;
						}
						continue;
					}
				}
				lenx = HSMS.get_fmt_data_size(ref smsg, ref fmt, ref lenx);
				if (lenx > 0)
				{
					int length = lenx;
					if (fmt == (int)Data_format.STR)
					{
						length += 1;
					}
					list.list[i].value = PRILAVEL_Malloc.AllocMem(length, 1792);
				}
				rtn = HSMS.D_GetItem(ref smsg, fmt, list.list[i].value, lenx);
				if (rtn < 0)
				{
					break;
				}
				list.list[i].size = rtn;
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
