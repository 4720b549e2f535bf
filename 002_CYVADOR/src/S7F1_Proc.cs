/*
 * Acknowledges any S7F1 with an S7F2 that carries 0, without decoding the request, and returns the
 * send result.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F1_Proc
    {
        public static int S7F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int off_ack = 0;
            DSHMSG ret_smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref ret_smsg, 7, 2, 0, 16);
            HSMS.D_PutItem(ref ret_smsg, HSMS.ICODE_B, ref off_ack, 1);

            int ret = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return ret;
        }
    }
}
