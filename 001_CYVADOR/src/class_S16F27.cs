/*
 * Reads and writes control job command messages. The request is a list of three: the job id, a
 * one-byte command, and a parameter list that is either empty or holds one name and value pair.
 * The reply is a flag followed by an optional error code and text. Each method chains its steps so
 * that the first negative result skips the rest. It then folds the outcome to 0 or -1 and clears
 * what it filled on failure.
 */
using System;

namespace CYVADOR
{
	public class class_S16F27
	{
		// MF_CJOBCOMMAND
		static int BUFF_SIZE = 2048;
		public static int DecodeS16F27(ref DSHMSG smsg, ref TCJ_CMD_INFO info)
		{
			if (info == null)
			{
				info = new TCJ_CMD_INFO();
			}
			else
			{
				info.clear();
			}

			// This scratch buffer receives the raw parameter value. It is freed after parsing
			// whatever the outcome.
			IntPtr buffer = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9140);

			HSMS.D_InitItemGet(ref smsg);
			int rtn = HSMS.D_GetITEM_LX(ref smsg, 3);
			if (rtn >= 0)
			{
				rtn = HSMS.D_GetITEM_A(ref smsg, ref info.ctljobid);
				if (rtn >= 0)
				{
					rtn = HSMS.D_GetItem(ref smsg, (int)Data_format.U1, ref info.cmd, 1);
					if (rtn >= 0)
					{
						// Reading a LIST with no buffer returns its element count. A count of 2
						// means one name and value pair, 0 means no parameter, and any other count
						// fails.
						rtn = HSMS.D_GetItem(ref smsg, (int)Data_format.LIST, IntPtr.Zero, 1);
						if (rtn >= 0)
						{
							int cnt = rtn;
							if (cnt == 2)
							{
								info.cp_info = new TCMD_PARA();
								rtn = HSMS.D_GetITEM_A(ref smsg, ref info.cp_info.cpname);
								if (rtn >= 0)
								{
									// The format is taken from smsg.next, the type of the item
									// about to be read. Any format is accepted and stored
									// alongside the value.
									int fmt = info.cp_info.cpval_fmt = smsg.next;
									rtn = HSMS.D_GetItem(ref smsg, fmt, buffer, BUFF_SIZE);
									if (rtn >= 0)
									{
										info.cp_info.cpval_size = rtn;
										info.cp_info.cpval = class_data_lib.PtrToFormatData(buffer, fmt, rtn, 5543);
									}
								}
							}
							else if (cnt != 0)
							{
								rtn = -1;
							}
						}
					}
				}
			}			

			PRILAVEL_Malloc.FreeMemory(buffer);

			// info is cleared on failure, so callers never see a half-read command.
			if (rtn < 0)
			{
				info.clear();
				return -1;
			}
			else
			{
				return 0;
			}
		}

		// S16F28
		public static int EncodeS16F28(ref DSHMSG smsg, TCJ_CMD_ERR_INFO info)
		{
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 28, 0, BUFF_SIZE);

            int rtn = 0;
            rtn = HSMS.D_PutITEM_L(ref smsg, 2);
			if (rtn >= 0)
			{
				rtn = HSMS.D_PutItem(ref smsg, (int)Data_format.BOOL, ref info.acka, 1);
				if (rtn >= 0)
				{
					// A null rsp_info encodes an empty list, meaning the reply has no error
					// detail.
					if (info.rsp_info == null)
					{
						rtn = HSMS.D_PutITEM_L(ref smsg, 0);
					}
					else
					{
						rtn = HSMS.D_PutITEM_L(ref smsg, 2);
						if (rtn >= 0)
						{
							rtn = HSMS.D_PutItem(ref smsg, (int)Data_format.U1, ref info.rsp_info.errcode, 1);
							if (rtn >= 0)
							{
								rtn = HSMS.D_PutITEM_A(ref smsg, info.rsp_info.errtext);
							}
						}	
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

		// 외부구현용
		public static int EncodeS16F27(ref DSHMSG smsg, TCJ_CMD_INFO info)
		{
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 27, 1, BUFF_SIZE);

			int rtn = 0;
			rtn = HSMS.D_PutITEM_L(ref smsg, 3);
			if (rtn >= 0)
			{
				rtn = HSMS.D_PutITEM_A(ref smsg, info.ctljobid);
				if (rtn >= 0)
				{
					rtn = HSMS.D_PutItem(ref smsg, (int)Data_format.U1, ref info.cmd, 1);
					if (rtn >= 0)
					{
						// A null cp_info encodes an empty parameter list, the same 0 count that
						// DecodeS16F27 accepts.
						if (info.cp_info == null)
						{
							rtn = HSMS.D_PutITEM_L(ref smsg, 0);
						}
						else
						{
							rtn = HSMS.D_PutITEM_L(ref smsg, 2);
							if (rtn >= 0)
							{
								rtn = HSMS.D_PutITEM_A(ref smsg, info.cp_info.cpname);
								if (rtn >= 0)
								{
									// The value is written with the format and size that
									// DecodeS16F27 records.
									rtn = HSMS.D_PutItem(ref smsg, info.cp_info.cpval_fmt, info.cp_info.cpval, info.cp_info.cpval_size);
								}
							}
						}
					}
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

		// 외부구현용
		public static int DecodeS16F28(ref DSHMSG smsg, ref TCJ_CMD_ERR_INFO info)
		{
			int rtn = 0;
			info.clear();
			HSMS.D_InitItemGet(ref smsg);
			rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
			if (rtn >= 0)
			{
				rtn = HSMS.D_GetItem(ref smsg, (int)Data_format.BOOL, ref info.acka, 1);
				if (rtn >= 0)
				{
					// A count of 0 leaves the error detail unset, and any count other than 0 or 2
					// fails.
					int cnt = HSMS.D_GetITEM_L(ref smsg);
					if (cnt == 2)
					{
						rtn = HSMS.D_GetItem(ref smsg, (int)Data_format.U1, ref info.rsp_info.errcode, 1);
						if (rtn >= 0)
						{
							rtn = HSMS.D_GetITEM_A(ref smsg, ref info.rsp_info.errtext);
						}
					}
					else if (cnt != 0)
					{
						rtn = -1;
					}
				}
			}

			if (rtn < 0)
			{
				info.clear();
				return -1;
			}
			else
			{
				return 0;
			}
		}
	}
}
