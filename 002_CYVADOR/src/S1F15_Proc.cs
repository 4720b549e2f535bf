/*
 * Answers S1F15 with an S1F16 holding ack 0 under the received transaction id; smsg is not read.
 */
namespace CYVADOR
{
	public class S1F15_Proc
	{
		public static int S1F15_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;

			int	ack = 0;
			
			DSHMSG	s15;
			s15 = new DSHMSG();
			rc = class_S1F15.EncodeS1F16(ref s15, ack);

			rc = EngAPI.SendResponse(ref s15, (uint)trid);

			return rc;
		}
	}
}
