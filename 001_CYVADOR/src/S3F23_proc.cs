/*
 * Answers a received S3F23 request the same way: a failed decode sets caack to 1, and an S3F24
 * reply built from the carrier action error structure is sent under the caller's transaction id.
 */
using System.Windows.Forms;
using HSMSDll;

namespace CYVADOR
{
	public class S3F23_Proc
	{
		static public int S3F23_r_proc(ref DSHMSG smsg, int trid)
		{
			DSHMSG rspmsg = new DSHMSG() ;
			int x = 0 , retx = 0 ;
            TPORTG_INFO pinfo = new TPORTG_INFO() ;
            TCACT_ERR_INFO rinfo = new TCACT_ERR_INFO() ;

            retx = class_S3F23.DecodeS3F23(ref smsg, ref pinfo) ;
            if (retx < 0)
            {
                x = 1 ;
                rinfo.caack = x ;
            }

            class_S3F23.EncodeS3F24(ref rspmsg, rinfo) ;
            retx = EngAPI.SendResponse(ref rspmsg, (uint)trid) ;

            return retx ;
        }
	};
}
