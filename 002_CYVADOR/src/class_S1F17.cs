/*
 * Builds and reads the S1F18 reply. The encoder writes onlack through HSMS_LIB.Encode_ack for
 * stream one, function one8, and the decoder passes back any negative status, otherwise 0.
 */
namespace CYVADOR
{
    public class class_S1F17
    {
        public static int EncodeS1F18(ref DSHMSG smsg, int onlack)
        {
            var rtn= HSMS_LIB.Encode_ack(ref smsg,(int)SECS_STREAM.one,(int)SECS_FUNCTION.one8, onlack);
            return rtn;
        }
        public static int DecodeS1F18(ref DSHMSG smsg, ref int onlack)
        {
            var rtn = HSMS_LIB.Decode_ack(ref smsg,ref onlack);
            if (rtn < 0) return rtn;
            return 0;
        }
    }
}
