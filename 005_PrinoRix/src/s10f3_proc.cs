/*
 * Handles S10F3 by decoding the terminal text and showing it, then forwarding it to the monitor
 * window when DshWpInfo.wp_monitor is set. It replies S10F4 with the configured ack, or with 1
 * when decoding fails.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s10f3_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//		S10F3øÎ ¸ô½¿ÍüËô ûçÄÂöý S10F4 ìÎª¡ï§ rcstat Àì» Ëòñ¨êÃÉÞáÅÄö¸ô½¿
		//		Ðªñ¾ðæÉÆ öýË¿û¡Ðí³ÀÖâ¨.
		//
		public static void s10f3(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			int rcstat = 0;
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			CYVADOR.TTERM_INFO	term_info = new CYVADOR.TTERM_INFO();

			rcstat	= CYVADOR.class_S10F3.DecodeS10F3(ref smsg, ref term_info);
			if(rcstat == 0) {
				disp_DshTMsg.disp_TTERM_INFO(term_info);
				// On a good decode the reply code comes from formAckSet, replacing the 0 the
				// decoder returned.
				rcstat = formAckSet.get_ack_data(formAckSet.ACK_S10F3);
				if(DshWpInfo.wp_monitor != null) {
					IntPtr h_monitor = class_wp_ope.h_monitor;
					IntPtr p_text = Marshal.StringToCoTaskMemAnsi(term_info.text);
					// SendMessage returns only after the monitor window has handled the message,
					// so the ANSI copy can be freed right after.
					WinAPI.SendMessage(h_monitor, wm_msg.WM_term_msg, p_text, 0);
					Marshal.FreeCoTaskMem(p_text);
				}

			} else {
				OutLog("  !! S10F3 decode error");
				rcstat = 1;

			}
			
			// 3 - S10F4øÎ ñûíúèð ÆÆÁÜï§,
			CYVADOR.class_S10F3.EncodeS10F4(ref mmsg, rcstat);
			rcstat = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);
		}
	
	}
}
