/*
 * Decodes an S2F41 remote command only to choose the reply code: hc_ack is 1 when decoding fails
 * and 2 otherwise. The S2F42 is then sent with drinfo's error list left as newly constructed.
 */
namespace CYVADOR {
    public class S2F41_Proc
    {
		public static int S2F41_r_proc(ref DSHMSG smsg,int trid)
		{
			int rsp = 0;

			DSHMSG rmsg = new DSHMSG();
			int rsack = 0;
			TRCMD_INFO		reqinfo = new TRCMD_INFO();
			TRCMD_ERR_INFO	drinfo  = new TRCMD_ERR_INFO();

			rsp = class_S2F41.DecodeS2F41(ref smsg,ref reqinfo);
			
			if (rsp < 0) rsack = 1;
			else rsack = 2;
		
			//send s2f42
			reqinfo.clear();	
			drinfo.hc_ack = rsack;

			class_S2F41.EncodeS2F42(ref rmsg,drinfo);
            rsp = EngAPI.SendResponse(ref rmsg,(uint)trid);

			reqinfo.Dispose();
			drinfo.Dispose();
			
			return rsp;
		}
	}
}
