/*
 * Builds and reads the S1F16 reply. The encoder writes oflack through HSMS_LIB.Encode_ack for
 * stream one, function one6, and the decoder passes back any negative status, otherwise 0.
 */
namespace CYVADOR
{
    public class class_S1F15
    {
        public static int EncodeS1F16(ref DSHMSG smsg, int oflack)
        {
            var rtn= HSMS_LIB.Encode_ack(ref smsg,(int)SECS_STREAM.one,(int)SECS_FUNCTION.one6, oflack);
            return rtn;
        }
        public static int DecodeS1F16(ref DSHMSG smsg, ref int oflack)
        {
            var rtn = HSMS_LIB.Decode_ack(ref smsg,  ref  oflack);
            if (rtn < 0) return rtn;
            return 0;
        }
    }
}
