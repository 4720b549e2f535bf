/*
 * Answers a received S3F17 carrier action request by decoding it, setting caack to 1 when decoding
 * fails, and sending an S3F18 reply under the caller's transaction id; the send result is
 * returned.
 */
using HSMSDll;

namespace CYVADOR
{
	public class S3F17_Proc
	{
		static public int S3F17_r_proc(ref DSHMSG smsg, int trid)
		{
			DSHMSG rspmsg = new DSHMSG() ;
			int x = 0, retx = 0 ;

            TCACT_INFO pinfo = new TCACT_INFO() ;

            TCACT_ERR_INFO rinfo = new TCACT_ERR_INFO();

            retx = class_S3F17.DecodeS3F17(ref smsg, ref pinfo) ;
            if (retx < 0)
            {
                x = 1 ;
                rinfo.caack = x ;
            }

            class_S3F17.EncodeS3F18(ref rspmsg, rinfo) ;
            retx = EngAPI.SendResponse(ref rspmsg, (uint)trid) ;

            pinfo.Dispose();
            rinfo.Dispose();

            return retx ;
        }

	};
}
