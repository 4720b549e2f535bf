/*
 * Answers the request with a two-item list of the model name and the software revision, each
 * written as a string of the length EngAPI reports. The request body is not read.
 */
namespace CYVADOR
{
    public class S1F1_Proc
    {

        // RCD_COM_ES 요구
        public static int S1F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int rtn = 0;
            DSHMSG rsp_msg = new DSHMSG();
            rtn = EncodeS1F2_EQ(ref rsp_msg);             // S1F2(Online Data) 송신
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return rtn;
        }

        // S1F2 송신 (host에서 S1F1/2 요구에 대한 응답을 S1F2로 응답)
		static int BUFF_SIZE = 256;
		public static int EncodeS1F2_EQ(ref DSHMSG smsg)
		{
			int rtn = 0;
            // Replies in these files pass 0 as the third setup argument, and the request encoders
            // pass 1.
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 2, 0, BUFF_SIZE);

            string mdln = EngAPI.get_mdln();
			int len1 = EngAPI.get_mdln_size();

			string softrev = EngAPI.get_softrev();
			int len2 = EngAPI.get_softrev_size();

			rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, mdln, len1);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, softrev, len2);
			return rtn;
		}
	}
}
