/*
 * Reads and writes job command messages. The request is a list of four: a data id, the job id, a
 * command name, and a list of name and value pairs. The reply body is written and read by
 * class_S16F11's EncodeS16Fxx and DecodeS16Fxx. The decoder fills a TPRJ_CMD_INFO, looks up the
 * command's index in class_PRJ_TAB, and reads each value through a scratch buffer that is freed
 * before it returns.
 */
using System;

namespace CYVADOR
{
	public class class_S16F5
	{
		// MF_TPRJOBCOMMAND
		static int BUFF_SIZE = 4096;
		public static int DecodeS16F5(ref DSHMSG smsg, ref TPRJ_CMD_INFO info)
		{
			int rtn = 0;
			if (info == null)
			{
				info = new TPRJ_CMD_INFO();
			}
			else
			{
				info.clear();
			}

			IntPtr buffer = DSH_Malloc.AllocMem(BUFF_SIZE, 9160);
			uint dataid = 0;

			HSMS.D_InitItemGet(ref smsg);
			rtn = HSMS.D_GetITEM_LX(ref smsg, 4);
			if (rtn >= 0)
			{
				// The data id is read in the format HSMS_LIB reports, and its value is not kept.
				// Only a positive result goes on to the ids; a result of 0 stops here, and the
				// method still returns 0.
				rtn = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
				if (rtn > 0)
				{
					rtn = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);
					if (rtn >= 0)
					{
						rtn = HSMS.D_GetITEM_A(ref smsg, ref info.cmd);
						if (rtn >= 0)
						{
							// The index is looked up as soon as the name is read, before the
							// parameters, so it is set even if a parameter read fails later.
							info.cmd_index = class_PRJ_TAB.get_cmd_index(info.cmd);
							rtn = HSMS.D_GetITEM_L(ref smsg);
							if (rtn >= 0)
							{
								// count comes from the list header, so after a break it can exceed
								// the number of entries actually read.
								info.count = rtn;
								if (rtn > 0)
								{
									info.list = new TCMD_PARA[rtn];
									for (int i = 0; i < info.count; i++)
									{
										info.list[i] = new TCMD_PARA();
										rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
										if (rtn < 0)
										{
											break;
										}
										rtn = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].cpname);
										if (rtn < 0)
										{
											break;
										}
										info.list[i].cpval_fmt = smsg.next;
										// Each value is read into the 4096-byte buffer in its own
										// format. A zero-length value leaves cpval unset and
										// records a cpval_size of 0.
										rtn = HSMS.D_GetItem(ref smsg, smsg.next, buffer, BUFF_SIZE);
										if (rtn < 0)
										{
											break;
										}
										info.list[i].cpval_size = rtn;
										if (rtn > 0)
										{
											info.list[i].cpval = class_data_lib.PtrToFormatData(buffer, info.list[i].cpval_fmt, rtn, 5544);
										}
									}
								}
							}
						}
					}
				}
			}

			DSH_Malloc.FreeMemory(buffer);

			// Unlike DecodeS16F27, a failure here does not clear info, so the fields read before
			// the failure remain.
			if (rtn < 0)
			{
				return -1;
			}
			else
			{
				return 0;
			}
		}

		// S16F6
		public static int EncodeS16F6(ref DSHMSG smsg, TPRJ_ERR_INFO rsp_info)
		{
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 6, 0, BUFF_SIZE);

            int rtn = class_S16F11.EncodeS16Fxx(ref smsg, rsp_info);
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

		// S16F5
		public static int EncodeS16F5(ref DSHMSG smsg, TPRJ_CMD_INFO info)
		{
			int rtn = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 5, 1, BUFF_SIZE);

			// A data id for stream 16 is fetched from HSMS_LIB. As in the decoder, only a positive
			// put result continues.
			uint dataid = HSMS_LIB.get_dataid(16);
			rtn = HSMS.D_PutITEM_L(ref smsg, 4);
			if (rtn >= 0)
			{
				rtn = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
				if (rtn > 0)
				{
					rtn = HSMS.D_PutITEM_A(ref smsg, info.prjid);
					if (rtn >= 0)
					{
						rtn = HSMS.D_PutITEM_A(ref smsg, info.cmd);
						if (rtn >= 0)
						{
							rtn = HSMS.D_PutITEM_L(ref smsg, info.count);
							// With a count of 0, only the empty parameter list header is written.
							if (rtn >= 0 && info.count > 0)
							{
								for (int i = 0; i < info.count; i++)
								{
                                    rtn = HSMS.D_PutITEM_L(ref smsg, 2);
									if (rtn < 0)
									{
										break;
									}
									rtn = HSMS.D_PutITEM_A(ref smsg, info.list[i].cpname);
									if (rtn < 0)
									{
										break;
									}
									rtn = HSMS.D_PutItem(ref smsg, info.list[i].cpval_fmt, info.list[i].cpval, info.list[i].cpval_size);
									if (rtn < 0)
									{
										break;
									}
								}
							}
						}
					}
				}
			}
			if (rtn < 0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			else
			{
				return 0;
			}
		}

		// S16F6
		public static int DecodeS16F6(ref DSHMSG smsg, ref TPRJ_ERR_INFO info)
		{
			// The read cursor is reset here, before the shared decoder runs.
			HSMS.D_InitItemGet(ref smsg);
			int rtn = class_S16F11.DecodeS16Fxx(ref smsg, ref info);
			if (rtn < 0)
			{
				return -1;
			}
			else
			{
				return 0;
			}
		}
	}
}
