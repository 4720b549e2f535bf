/*
 * Handles S2F23 trace setup by decoding the request, storing it under its trace ID and enabling
 * it. It answers S2F24 with ack 0, or 1 if any step returned a negative code.
 */
using System;

namespace CYVADOR
{
	public class S2F23_Proc
	{
		public static int S2F23_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;
			int ack = 0;
			DSHMSG rmsg = new DSHMSG();

			TTRACE_INFO info = new TTRACE_INFO();

			rc = class_S2F23.DecodeS2F23(ref smsg,ref info);

			if (rc == 0)
			{
				rc = EngAPI.M_TRACE.set(info.trid,info);

				if (rc == 0)
				{
					rc = EngAPI.M_TRACE.enable(info.trid);
				}
			}

			if (rc < 0) ack = 1;	//실패..

			class_S2F23.EncodeS2F24(ref rmsg, ack);

			rc = EngAPI.SendResponse(ref rmsg, (UInt32)trid);

			info.clear();

			return rc;
		}
	}
}
