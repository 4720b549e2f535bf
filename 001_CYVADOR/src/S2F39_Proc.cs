/*
 * Answers any S2F39 with an S2F40 whose single binary byte is taken from rsp, which is still 0 at
 * that point.
 */
namespace CYVADOR {
    public class S2F39_Proc
    {
        private static int BUFF_SIZE = 8;

		public static int S2F39_r_proc(ref DSHMSG smsg,int trid)
		{

			int rsp = 0;
			DSHMSG rmsg = new DSHMSG();


			HSMS_LIB.setup_DSHMSG(ref rmsg, 2,40, 0, BUFF_SIZE);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_B, ref rsp,1);

            rsp = EngAPI.SendResponse(ref rmsg, (uint)trid);
			return rsp;
		}


	}
}
