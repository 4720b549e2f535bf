/*
 * Encodes and decodes S2F15 constant-set requests, which are lists of ID/value pairs, and their
 * S2F16 acknowledge. DecodeS2F15 reads every value into one shared scratch buffer of BUFF_SIZE
 * bytes. It copies each value into separate storage through class_data_lib.PtrToFormatData and
 * frees the scratch buffer before returning on both success and failure.
 */
using System;

namespace CYVADOR
{
	public class class_S2F15
	{
		static int BUFF_SIZE = 8192;

		//호스트로부터 Decode( 호스트 쪽 메시지)...

		public static int DecodeS2F15(ref DSHMSG smsg, ref TVID_VAL_LIST ec_info)
		{
			int rc,i;
			IntPtr value_ptr;

			if (ec_info == null)
			{
				ec_info = new TVID_VAL_LIST();
			}
			else ec_info.count = 0;

			HSMS.D_InitItemGet(ref smsg);

			value_ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE,(int)data_type.NGTV_SXIF_CLEAR_S2F15_DATA);

			rc = HSMS.D_GetITEM_L(ref smsg);

			if (rc >= 0)
			{
				ec_info.count = rc;
				ec_info.list = new TVID_VAL[rc];

				for (i=0; i< ec_info.count; i++)
				{
					ec_info.list[i] = new TVID_VAL();

					// Each entry must be a two-element list: the ID in ECID format, then the
					// value.
					rc = HSMS.D_GetITEM_LX(ref smsg,2);

					if (rc < 0) break;

					rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_ECID_format(), 
										ref ec_info.list[i].id, 1);

					if (rc < 0) break;

					// The format of the value is taken from the message itself rather than from
					// the constant's definition; S2F15_Proc compares the two afterwards.
					ec_info.list[i].format = smsg.next;
					
					// The maximum size passed to D_GetItem is BUFF_SIZE (8192), the size of the
					// scratch buffer.
					rc = HSMS.D_GetItem(ref smsg,smsg.next,value_ptr,BUFF_SIZE);

					if (rc < 0) break;
					ec_info.list[i].size = rc;

					// A value of size zero leaves value unset and does not copy anything.
					if (rc >0)
					{
						ec_info.list[i].value = 
							class_data_lib.PtrToFormatData(value_ptr,ec_info.list[i].format,
							ec_info.list[i].size,
							(int)data_type.NGTV_SXIF_CLEAR_USE_EC_INFO);
					}
				}
			}

			PRILAVEL_Malloc.FreeMemory(value_ptr);

			// On failure, clear() discards the entries decoded so far before -1 is returned.
			if (rc < 0)
			{
				ec_info.clear();
				return -1;
			}

			return 0;
		}

		//사용자가 S2F16을 만듬...
		public static int EncodeS2F16(ref DSHMSG smsg, int ack)
		{
			int rc;
			
			rc = HSMS_LIB.Encode_ack(ref smsg, 2, 16, ack);

			return rc;
		}

		//장비가 S2F15만듬..

		public static int EncodeS2F15(ref DSHMSG smsg, TVID_VAL_LIST list)
		{
			int rc = 0,i;
			int format = HSMS_LIB.get_ECID_format();


			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 15, 1, BUFF_SIZE);

			// Each pair is written as a two-element list holding the ID in ECID format and the
			// value in its own format and size.
			int count = list.count;
			HSMS.D_PutITEM_L(ref smsg,count);

			for (i=0; i< count; i++)
			{
				rc = HSMS.D_PutITEM_L(ref smsg,2);
				if (rc < 0) break;

				rc = HSMS.D_PutItem(ref smsg, format, ref list.list[i].id, 1);

				if (rc < 0) break;

				rc = HSMS.D_PutItem(ref smsg, list.list[i].format, 
									list.list[i].value, list.list[i].size);
				if (rc < 0) break;

			}
			if (rc < 0)
			{
				PRILAVEL_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			return 0;
		}

		//호스트쪽에서..
		public static int DecodeS2F16(ref DSHMSG smsg, ref int ack)
		{
			return HSMS_LIB.Decode_ack(ref smsg, ref ack);
		}

	}

}
