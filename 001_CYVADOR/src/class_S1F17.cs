/*
 * Wraps HSMS_LIB's one-byte acknowledge encoder and decoder for stream 1, function 18. The decoder
 * folds any success to 0.
 */
namespace CYVADOR
{
	public class class_S1F17
	{
		public static int EncodeS1F18(ref DSHMSG smsg, int onlack)
		{
            int rtn = HSMS_LIB.Encode_ack(ref smsg, 1, 18, onlack);
			return rtn;
		}

		public static int DecodeS1F18(ref DSHMSG smsg, ref int onlack)
		{
			int rtn = HSMS_LIB.Decode_ack(ref smsg, ref onlack);
			if (rtn < 0)
			{
				return rtn;
			}
			return 0;
		}
	}
}
