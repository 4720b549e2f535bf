/*
 * Answers S1F17 with an S1F18 holding ack 0 under the received transaction id; smsg is not read.
 */
namespace CYVADOR
{
	public class S1F17_Proc
	{
		public static int S1F17_r_proc(ref DSHMSG smsg, int trid)
		{
			int rc = 0;

			int	ack = 0;
			
			DSHMSG	s17;
			s17 = new DSHMSG();
			rc = class_S1F17.EncodeS1F18(ref s17, ack);

			rc = EngAPI.SendResponse(ref s17, (uint)trid);

			return rc;
		}
	}
}
