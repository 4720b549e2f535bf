/*
 * Builds S2F17 time requests and S2F18 time replies, and reads the time text out of a received
 * S2F18. The reply text is DateTime.Now formatted with time_format. That format is a shared static
 * field, and SetDateTimeFormat replaces it for all later replies.
 */
using System;

namespace CYVADOR
{
	public class class_S2F17
	{
		static int BUFF_SIZE = 32;

		static string time_format = ("yyyyMMddHHmmss");

		
		//호스트쪽에서 보냄
		public static int EncodeS2F17(ref DSHMSG smsg)
		{
			// S2F17 carries no body, so the buffer size is 0.
			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 17, 1, 0);
 			return 0;
		}

		//호스트쪽에서 받음
		public static int EncodeS2F18(ref DSHMSG smsg)
		{
			int rc;
        
			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 18, 0, BUFF_SIZE);

			System.DateTime now = System.DateTime.Now;

			// The default format yields 14 digits: four for the year, then two each for month,
			// day, hour, minute and second.
			string time_string = now.ToString(time_format);

			rc = HSMS.D_PutITEM_A(ref smsg, time_string);

			if (rc < 0) return -1;

			return 0;
		}

		public static void SetDateTimeFormat(string fmt)
		{
			time_format = fmt;
		}

		public static string GetDateTimeFormat()
		{
			return time_format;
		}

		//장비 쪽에서 Time 받음
		public static int EncodeS2F18(ref DSHMSG smsg, ref string time_data)
		{
			int	rc;

			time_data = ("");


			HSMS.D_InitItemGet(ref smsg);

			rc = HSMS.D_GetITEM_A(ref smsg, ref time_data);

			return rc;
		}
	}
}
