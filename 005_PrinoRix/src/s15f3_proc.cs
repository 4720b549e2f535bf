using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s15f3_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç :	N¡ÆÚ Äï ¤¾ S15F3 ûçÄÂý óÑð³²ô, S15F4 ÆÆÁÜ.
		//
		public static void s15f3(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S15F3 : Recipe Name Action Request");
			CYVADOR.DSHMSG 	mmsg	= new CYVADOR.DSHMSG();
			
			// 1 - ÍüËôÑÌ
			int	rc		= 0;
			int act_code	= 0;
			TRCP_ACT_INFO	act_info	= new TRCP_ACT_INFO();
			TRCP_ERR_INFO	err_info	= new TRCP_ERR_INFO();

			// 2. DISPLAY / SÆÆÁÜ ò®öúÁõó´, DISPLAY g³ÝÙíö¾æ... !!
			rc	= CYVADOR.class_S15F3.DecodeS15F3(ref smsg, ref act_info);
			if(rc < 0) {
				OutLog("  !! S15F3 decode error");
				err_info.rmack = 1;
				err_info.err_list			= new TERR_INFO[1];
				err_info.err_list[0]		= new TERR_INFO();
				err_info.err_list[0].errcode = 1;
				err_info.err_list[0].errtext = "not found";

			} else {
				disp_rcp_info.disp_TRCP_ACT_INFO(act_info);		// ÆÆÁÜÉÆ£ºÌö ò® ýËÏì æùîÁï§ g³ÝÙíö¾æ´..
				act_code	= formAckSet.get_ack_data(formAckSet.ACK_S15F3) ;			// Ânâ¥
				err_info.rmack = act_code;
			}
			
			// 3 - S15F4 ÆÆÁÜ
			CYVADOR.class_S15F3.EncodeS15F4(ref mmsg, err_info);
			CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			// 책임정련공간에서 malloc 한 것들 정리..
			act_info.clear();
			err_info.Dispose();
		}
	
	}
}
