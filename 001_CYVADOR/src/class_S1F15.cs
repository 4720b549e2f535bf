/*
 * Wraps HSMS_LIB's one-byte acknowledge encoder and decoder for stream 1, function 16. The decoder
 * folds any success to 0.
 */
namespace CYVADOR
{
	public class class_S1F15
	{
		public static int EncodeS1F16(ref DSHMSG smsg, int oflack)
		{
            int rtn = HSMS_LIB.Encode_ack(ref smsg, 1, 16, oflack);
			return rtn;
		}

		public static int DecodeS1F16(ref DSHMSG smsg, ref int oflack)
		{
			int rtn = HSMS_LIB.Decode_ack(ref smsg, ref oflack);
			if (rtn < 0)
			{
				return rtn;
			}
			return 0;
		}
	}
}
