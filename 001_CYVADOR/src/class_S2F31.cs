/*
 * Encodes and decodes S2F31 date-time set requests, which carry one ASCII item, and their S2F32
 * acknowledge, which is one binary element. Each decoder resets the item cursor with D_InitItemGet
 * and maps any read failure to -1.
 */
namespace CYVADOR
{
	public class class_S2F31
	{
		//서버가 보냄...
		static int BUFF_SIZE = 32;

		//호스트쪽에서 받음...
		public static int DecodeS2F31(ref DSHMSG smsg, ref string date_time)
		{
			int rc;

			HSMS.D_InitItemGet(ref smsg);

			rc = HSMS.D_GetITEM_A(ref smsg, ref date_time);

			if (rc < 0) return -1;

			return 0;
		}

		//장비쪽
		public static int EncodeS2F32(ref DSHMSG smsg, int tiack)
		{
			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 32, 0, BUFF_SIZE);

			HSMS.D_PutItem(ref smsg, (int)data_format.BINARY, ref tiack, 1);

			return 0;
		}

		//장비쪽에서 해줌....
		public static int EncodeS2F31(ref DSHMSG smsg,string date_time)
		{
			int rc;

			HSMS_LIB.setup_DSHMSG(ref smsg,2,31,1,BUFF_SIZE);

			rc = HSMS.D_PutITEM_A(ref smsg,date_time);

			if (rc < 0)
			{
				PRILAVEL_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			return 0;
		}

		//호스트쪽에서 받음..
		public static int DecodeS2F32(ref DSHMSG smsg, ref int ack)
		{
			int rc;

			HSMS.D_InitItemGet(ref smsg);

			// Reads the acknowledge into ack; S2F31_Proc sends 0 when the clock was set and 1
			// otherwise.
			rc = HSMS.D_GetItem(ref smsg, (int)data_format.BINARY, ref ack, 1);

			if (rc < 0) return -1;

			return 0;
		}

	}

}
