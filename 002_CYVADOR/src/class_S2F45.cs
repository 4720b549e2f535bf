/*
 * Converts between variable-limit data and SECS-II messages, for both the S2F45 request that
 * defines limit bounds per VID and the S2F46 reply that acknowledges them. Each encoder sets up a
 * fresh message and writes nested list headers and items in order. Each decoder resets the read
 * position and then reads the same nesting back. Both decoders and EncodeS2F45 look up each VID's
 * registered format through class_V, because bound values are written and read in that format.
 * Every method returns 0 on success and -1 on any failure.
 */
using System;

namespace CYVADOR
{
	public class class_S2F45
	{
		/// <summary>
		/// Buffer size handed to setup_DSHMSG by both encoders when a new message is started.
		/// </summary>
		private static int BUFF_SIZE = 16384;

		/// <summary>
		/// Reads L,2 {DATAID, L,n {L,2 {VID, L,m {L,2 {LIMITID, L,0 or L,2 {UPPERDB, LOWERDB}}}}}}
		/// into lmt_list, and returns 0 or -1.
		/// </summary>
		public static int DecodeS2F45(ref DSHMSG smsg, ref TLIMIT_LIST lmt_list)
		{
			int result;
			uint dataId = 0u;
			int format = 0;
			int arraySize = 0;
			// A null list is replaced so the caller always gets an object back; a reused list only
			// has its count reset, and its arrays are replaced below once the counts are known.
			if (lmt_list == null)
			{
				lmt_list = new TLIMIT_LIST();
			}
			else
			{
				lmt_list.vid_count = 0;
			}
			// The while(true) runs once and serves as a block that any failed read can break out
			// of, so the single check after it handles every failure.
			while (true)
			{
				HSMS.D_InitItemGet(ref smsg);
				result = HSMS.D_GetITEM_LX(ref smsg, 2);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataId, 1);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_GetITEM_L(ref smsg);
				if (result < 0)
				{
					break;
				}
				lmt_list.vid_count = result;
				// An empty VID list is a valid message: result is 0, so the method returns 0 with
				// vid_count 0.
				if (result == 0)
				{
					break;
				}
				lmt_list.limit_list = new TLIMIT_INFO[result];
				for (int i = 0; i < lmt_list.vid_count; i++)
				{
					lmt_list.limit_list[i] = new TLIMIT_INFO();
					result = HSMS.D_GetITEM_LX(ref smsg, 2);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref lmt_list.limit_list[i].vid, 1);
					if (result < 0)
					{
						break;
					}
					// Bound values carry no format of their own here; they are read with the
					// format registered for the VID, so an unknown VID fails the whole decode.
					TV_INFO vInfo = class_V.get_TV_INFO(lmt_list.limit_list[i].vid);
					if (vInfo == null)
					{
						result = -1;
						break;
					}
					format = (lmt_list.limit_list[i].format = vInfo.format);
					arraySize = (lmt_list.limit_list[i].asize = vInfo.asize);
					result = HSMS.D_GetITEM_L(ref smsg);
					if (result < 0)
					{
						break;
					}
					lmt_list.limit_list[i].limitid_count = result;
					// A VID with no limit IDs is kept with limitid_count 0 and no limit array.
					if (result == 0)
					{
						continue;
					}
					lmt_list.limit_list[i].limitid_list = new TLIMIT_ID_INFO[result];
					for (int j = 0; j < lmt_list.limit_list[i].limitid_count; j++)
					{
						lmt_list.limit_list[i].limitid_list[j] = new TLIMIT_ID_INFO();
						result = HSMS.D_GetITEM_LX(ref smsg, 2);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref lmt_list.limit_list[i].limitid_list[j].limit_id, 1);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_GetITEM_L(ref smsg);
						// Each limit's attribute list must hold 0 items (no bounds) or 2 (upper,
						// then lower); any other count fails.
						if (result != 0 && result != 2)
						{
							result = -1;
							break;
						}
						if (result == 0)
						{
							continue;
						}
						// Each bound gets its own allocated buffer, and D_GetItem writes the value
						// into it in the VID's format.
						lmt_list.limit_list[i].limitid_list[j].upperdb = PRILAVEL_Malloc.AllocMem(8, 9200);
						result = HSMS.D_GetItem(ref smsg, format, lmt_list.limit_list[i].limitid_list[j].upperdb, 1);
						if (result < 0)
						{
							break;
						}
						lmt_list.limit_list[i].limitid_list[j].lowerdb = PRILAVEL_Malloc.AllocMem(8, 9201);
						result = HSMS.D_GetItem(ref smsg, format, lmt_list.limit_list[i].limitid_list[j].lowerdb, 1);
						if (result < 0)
						{
							break;
						}
					}
					// A break inside the limit loop leaves only that loop, so the error is passed
					// out here.
					if (result >= 0)
					{
						continue;
					}
					break;
				}
				break;
			}
			// On any failure the partly filled list is cleared, so no half-decoded entries reach
			// the caller.
			if (result < 0)
			{
				lmt_list.clear();
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Builds the S2F46 reply from list: VLAACK, then one entry per err_count. On failure the
		/// message buffer is freed and -1 is returned.
		/// </summary>
		public static int EncodeS2F46(ref DSHMSG smsg, TLIMIT_ERR_LIST list)
		{
			int result;
			while (true)
			{
				HSMS_LIB.setup_DSHMSG(ref smsg, 2, 46, 0, BUFF_SIZE);
				result = HSMS.D_PutITEM_L(ref smsg, 2);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.vlaack, 1);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_PutITEM_L(ref smsg, list.err_count);
				if (result < 0)
				{
					break;
				}
				for (int i = 0; i < list.err_count; i++)
				{
					// Each entry is a three-item list: the VID, its LVACK, then the flat list of
					// limit ID and ack pairs.
					result = HSMS.D_PutITEM_L(ref smsg, 3);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.limit_list[i].vid, 1);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].lvack, 1);
					if (result < 0)
					{
						break;
					}
					// each limit ID and ack pair goes flat in the list (one pair: L,2), as DecodeS2F46 reads it
					result = HSMS.D_PutITEM_L(ref smsg, 2 * list.limit_list[i].lmt_count);
					if (result < 0)
					{
						break;
					}
					for (int j = 0; j < list.limit_list[i].lmt_count; j++)
					{
						result = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limit_id[j], 1);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitack[j], 1);
						if (result < 0)
						{
							break;
						}
					}
					// A break in the pair loop leaves only that loop, so the error is passed out
					// here.
					if (result < 0)
					{
						break;
					}
				}
				break;
			}
			if (result < 0)
			{
				PRILAVEL_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Builds the S2F45 request from list, with a DATAID taken from HSMS_LIB. The nesting
		/// matches what DecodeS2F45 reads. On failure the buffer is freed and -1 is returned.
		/// </summary>
		public static int EncodeS2F45(ref DSHMSG smsg, TLIMIT_LIST list)
		{
			uint dataId = HSMS_LIB.get_dataid(2);
			int vidFormat = HSMS_LIB.get_VID_format();
			int result = 0;
			while (true)
			{
				HSMS_LIB.setup_DSHMSG(ref smsg, 2, 45, 1, BUFF_SIZE);
				result = HSMS.D_PutITEM_L(ref smsg, 2);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataId, 1);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_PutITEM_L(ref smsg, list.vid_count);
				if (result < 0)
				{
					break;
				}
				for (int i = 0; i < list.vid_count; i++)
				{
					// The VID's registered format decides how its bounds are written, so an
					// unregistered VID aborts the message.
					TV_INFO vInfo = class_V.get_TV_INFO(list.limit_list[i].vid);
					if (vInfo == null)
					{
						result = -1;
						break;
					}
					result = HSMS.D_PutITEM_L(ref smsg, 2);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_PutItem(ref smsg, vidFormat, ref list.limit_list[i].vid, 1);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_PutITEM_L(ref smsg, list.limit_list[i].limitid_count);
					if (result < 0)
					{
						break;
					}
					for (int j = 0; j < list.limit_list[i].limitid_count; j++)
					{
						result = HSMS.D_PutITEM_L(ref smsg, 2);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitid_list[j].limit_id, 1);
						if (result < 0)
						{
							break;
						}
						// An entry with no upper buffer is written as an empty list, which
						// DecodeS2F45 reads as a limit with no bounds.
						if (list.limit_list[i].limitid_list[j].upperdb == IntPtr.Zero)
						{
							result = HSMS.D_PutITEM_L(ref smsg, 0);
							continue;
						}
						result = HSMS.D_PutITEM_L(ref smsg, 2);
						result = HSMS.D_PutItem(ref smsg, vInfo.format, list.limit_list[i].limitid_list[j].upperdb, 1);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_PutItem(ref smsg, vInfo.format, list.limit_list[i].limitid_list[j].lowerdb, 1);
						if (result < 0)
						{
							break;
						}
					}
					if (result < 0)
					{
						break;
					}
				}
				break;
			}
			if (result < 0)
			{
				PRILAVEL_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Reads an S2F46 reply into list and returns 0, or -1 on the first failed read.
		/// </summary>
		public static int DecodeS2F46(ref DSHMSG smsg, ref TLIMIT_ERR_LIST list)
		{
			int result;
			int vidFormat = HSMS_LIB.get_VID_format();
			// The list is cleared up front; on failure it is not cleared again, so it keeps
			// whatever entries were read before the error.
			list.clear();
			while (true)
			{
				HSMS.D_InitItemGet(ref smsg);
				result = HSMS.D_GetITEM_LX(ref smsg, 2);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.vlaack, 1);
				if (result < 0)
				{
					break;
				}
				result = HSMS.D_GetITEM_L(ref smsg);
				if (result < 0)
				{
					break;
				}
				list.err_count = result;
				list.limit_list = new TLIMIT_ERR_INFO[result];
				for (int i = 0; i < list.err_count; i++)
				{
					list.limit_list[i] = new TLIMIT_ERR_INFO();
					result = HSMS.D_GetITEM_LX(ref smsg, 3);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_GetItem(ref smsg, vidFormat, ref list.limit_list[i].vid, 1);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].lvack, 1);
					if (result < 0)
					{
						break;
					}
					result = HSMS.D_GetITEM_L(ref smsg);
					if (result < 0)
					{
						break;
					}
					// The list holds ID/ack pairs flat, so its item count is halved: 2 items give
					// lmt_count 1, and 0 items give 0 and leave both arrays unset. Only the
					// two-item case reads a pair.
					list.limit_list[i].lmt_count = result / 2;
					if (result == 2)
					{
						list.limit_list[i].limit_id = new int[1];
						list.limit_list[i].limitack = new int[1];
						result = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limit_id[0], 1);
						if (result < 0)
						{
							break;
						}
						result = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref list.limit_list[i].limitack[0], 1);
						if (result < 0)
						{
							break;
						}
					}
					if (result < 0)
					{
						break;
					}
				}
				break;
			}
			// No message buffer is freed on this path; only the encoders free one.
			if (result < 0)
			{
				return -1;
			}
			return 0;
		}
	}
}
