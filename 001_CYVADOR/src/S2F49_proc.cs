/*
 * Answers a received S2F49 request by decoding it, setting the ack to 3 when decoding fails and
 * leaving it 0 otherwise, then encoding an S2F50 reply and sending it under the caller's
 * transaction id; the send result is returned.
 */
using HSMSDll ;

namespace CYVADOR
{
    public class S2F49_Proc
	{

		static public int S2F49_r_proc(ref DSHMSG smsg, int trid)
		{
			int hc_ack = 0 ;
			DSHMSG rspmsg = new DSHMSG() ;

			int retx = 0 ;
            TERCMD_INFO rinfo = new TERCMD_INFO() ;

            TRCMD_ERR_INFO info = new TRCMD_ERR_INFO();

            retx = class_S2F49.DecodeS2F49(ref smsg, ref rinfo) ;
            if (retx < 0)
            {
                hc_ack = 3 ;
            }

            info.hc_ack = hc_ack ;

            rinfo.clear();

            retx = class_S2F49.EncodeS2F50(ref rspmsg, info) ;
            retx = EngAPI.SendResponse(ref rspmsg, (uint)trid) ;

            rinfo.Dispose() ;
            info.Dispose() ;

            return retx ;
        }

	};
}
