/*
 * Handles S2F15 by decoding ID/value pairs and applying each one through EngAPI.M_EC after
 * checking that the ID exists and its format matches. It then answers with S2F16 carrying a single
 * acknowledge code.
 */
using System;

namespace CYVADOR
{
	public class S2F15_Proc
	{
		public static int S2F15_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0,i,ack = 0;
			DSHMSG rmsg = new DSHMSG();

			TVID_VAL_LIST list = new TVID_VAL_LIST();

			rc = class_S2F15.DecodeS2F15(ref smsg, ref list);

			if (rc == 0)
			{
				for (i=0; i< list.count; i++)	//ECID에 SET
				{
					TV_INFO info;

					info = EngAPI.M_EC.get_TV_INFO(list.list[i].id);

					if (info == null)
					{
						ack = (int)SECS_ACK.INVALID_EC;
						// A missing ID or a format mismatch stops the loop, so later pairs are not
						// set, but pairs already set before it stay applied.
						break;
					}
					if (info.format != list.list[i].format)
					{
						ack = (int)SECS_ACK.INVALID_EC;
						break;
					}
					rc = EngAPI.M_EC.set_value(info.vid,list.list[i].value,list.list[i].size);

					// A set_value failure marks the acknowledge but the loop goes on with the
					// remaining pairs.
					if (rc < 0) ack = (int)SECS_ACK.INVALID_EC;
				}
			}
			else ack = (int)SECS_ACK.INVALID_EC;

			class_S2F15.EncodeS2F16(ref rmsg,ack);

			rc = EngAPI.SendResponse(ref rmsg,(UInt32)trid);

			list.Dispose();

			return rc;
		}
	}
}
