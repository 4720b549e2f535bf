/*
 * Answers a host S2F13 request by decoding the requested ID list and encoding an S2F14 value
 * reply; if either step fails, it sends an S2F14 holding an empty list instead.
 */
using System;

namespace CYVADOR
{
	public class S2F13_Proc
	{
		public static int S2F13_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;
			DSHMSG rmsg = new DSHMSG();
			TVID_LIST list = new TVID_LIST();

			rc = class_S2F13.DecodeS2F13(ref smsg, ref list);

			if (rc == 0)
			{
				rc = class_S2F13.EncodeS2F14(ref rmsg,list);
			}

			if (rc < 0)
			{
				HSMS_LIB.setup_DSHMSG(ref rmsg,2,14,0,16);
				rc = HSMS.D_PutITEM_L(ref rmsg,0);
			}

			rc = EngAPI.SendResponse(ref rmsg, (UInt32)trid);


			return rc;
		}
	}
}
