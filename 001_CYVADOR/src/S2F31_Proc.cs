/*
 * Handles S2F31 by decoding the host's date-time text and setting the system clock only when
 * DALRODEX_INFO.IsAdministrator returns true. It answers S2F32 with 0, or with 1 on a decode
 * failure or missing rights.
 */
using System;

namespace CYVADOR
{
	public class S2F31_Proc
	{
		public static int S2F31_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;
			int ack = 0;
			DSHMSG rmsg = new DSHMSG();

			string date_time = ("");

			rc = class_S2F31.DecodeS2F31(ref smsg, ref date_time);


			if (rc == 0)
			{
				DALRODEX_INFO.DT_TIME tt = new DALRODEX_INFO.DT_TIME();

				DALRODEX_INFO.make_DateTime_info(date_time,ref tt);

				bool var = DALRODEX_INFO.IsAdministrator();

				if (var == true)
				{
					DALRODEX_INFO.SetDateTime(tt);
				}
				else ack = 1;
			}
			else ack = 1;


			class_S2F31.EncodeS2F32(ref rmsg, ack);

			rc = EngAPI.SendResponse(ref rmsg, (UInt32)trid);

			return rc;
		}
	}

}
