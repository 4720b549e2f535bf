/*
 * Handles S10F5 by decoding multi-line terminal text into TTERM_MULTI_INFO and displaying it. It
 * replies S10F6 with the formAckSet value, or with 1 if decoding fails.
 */
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s10f5_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//		S10F5øÎ ¸ô½¿ÍüËô ûçÄÂöý S10F6 ìÎª¡ï§ rcstat Àì» Ëòñ¨êÃÉÞáÅÄö¸ô½¿
		//		Ðªñ¾ðæÉÆ öýË¿û¡Ðí³ÀÖâ¨.
		//
		public static void s10f5(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			int rcstat = 0;
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			CYVADOR.TTERM_MULTI_INFO	term_info = new CYVADOR.TTERM_MULTI_INFO();

			rcstat	= CYVADOR.class_S10F5.DecodeS10F5(ref smsg, ref term_info);
			if(rcstat == 0) {
				disp_DshTMsg.disp_TTERM_MULTI_INFO(term_info);
				rcstat = formAckSet.get_ack_data(formAckSet.ACK_S10F5);
			} else {
				OutLog("  !! S10F5 decode error");
				// The code 1 replaces whatever nonzero status the decoder returned.
				rcstat = 1;

			}
			
			// 3 - S10F6øÎ ñûíúèð ÆÆÁÜï§,
			CYVADOR.class_S10F5.EncodeS10F6(ref mmsg, rcstat);
			CYVADOR.EngAPI.SendResponse(ref mmsg, trid);
		}
	
	}
}
