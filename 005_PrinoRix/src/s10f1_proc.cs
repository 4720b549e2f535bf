using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s10f1_proc
	{
		/// <summary>
		/// Fixed at 1, so the S10F2 reply is always built by hand below.
		/// </summary>
		private	static int rsp_mode = 1;

		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//		ïÕøðÆÆÁÜ ç´ì§ TID ò§öþ À¾°Ã ŸÝ¯ýÑÌïê, stream Àì»Çöý ÂýÉÞÆ¹½éÞÍÎê
		//		ÅøÄË öý é¤Î½ Äï ¤¾ Àìüù¿øÊÀ¼®ý ÆÆÁÜÀÌ ò®öú²ô
		//
		public static void s10f1(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			int rcstat = 0;
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			CYVADOR.TTERM_INFO	term_info = new CYVADOR.TTERM_INFO();

			// 1 - ÍüËôÑÌ
			rcstat	= CYVADOR.class_S10F1.DecodeS10F1(ref smsg, ref term_info);
			if(rcstat == 0) {
				disp_DshTMsg.disp_TTERM_INFO(term_info);
				if(DshWpInfo.wp_monitor != null) {
					IntPtr h_monitor = class_wp_ope.h_monitor;
					// The ANSI copy must stay valid until SendMessage returns; SendMessage is
					// synchronous, so freeing it right after is fine.
					IntPtr p_text = Marshal.StringToCoTaskMemAnsi(term_info.text);
					WinAPI.SendMessage(h_monitor, wm_msg.WM_term_msg, p_text, 0);
					Marshal.FreeCoTaskMem(p_text);
				}
			} else {
				OutLog("  !! S10F1 decode error");
				rcstat = 1;
			}
			
			// 2 - <B> 0=Accept,1=NotAccept

			//
			//	Ä¨ïê¿óÉ RSP MODE = 0øÎ¡¤çõ ÆÆÁÜ²ô,
			//					  RSP MODE = 1 øÎ ¸ô½¿ÆÆÁÜ..
			//
			if(rsp_mode == 0) {
				// 3 - S10F2øÎ ñûíúèð ÆÆÁÜï§,
				CYVADOR.class_S10F1.EncodeS10F2(ref mmsg, rcstat);
				rcstat = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);
				
			} else {
				mmsg.stream	= (int)COMM_STREAM.S10;
				mmsg.function = (int)COMM_FUNC.S10F2;
				mmsg.wbit	= 0;
				// 128 bytes holds the one-byte binary ack item.
				IntPtr th_buffer = Marshal.AllocCoTaskMem(128);
				mmsg.buffer = th_buffer;
				mmsg.length = 128;


				CYVADOR.HSMS.D_InitItemPut(ref mmsg);
				CYVADOR.HSMS.D_PutItem(ref mmsg, (int)CYVADOR.H_T_DATA.BIN, ref rcstat, 1);
				CYVADOR.EngAPI.SendResponse(ref mmsg, trid);
				
			}
		}
	
	}
}
