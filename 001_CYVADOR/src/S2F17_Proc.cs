/*
 * Answers S2F17 with an S2F18 holding the local clock; the request body is never read.
 */
using System;

namespace CYVADOR
{
	public class S2F17_Proc
	{
		public static int S2F17_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;
			DSHMSG rmsg = new DSHMSG();

			rc = class_S2F17.EncodeS2F18(ref rmsg);


			rc = EngAPI.SendResponse(ref rmsg, (UInt32)trid);

			return rc;
		}
	}
}
