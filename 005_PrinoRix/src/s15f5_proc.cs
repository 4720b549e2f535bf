/*
 * Handles S15F5 recipe rename by copying the stored recipe under the new id and deleting the old
 * id, then replying S15F6.
 */
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s15f5_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç :	N¡ÆÚ Äï ¤¾ S15F5 ûçÄÂý óÑð³²ô, S15F6 ÆÆÁÜ.
		//
		public static void s15f5(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S15F5 : Recipe Rename Request");
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			
			// 1 - ÍüËôÑÌ
			int	rc		= 0;
			TRCP_RENAME_INFO	rename_info		= new TRCP_RENAME_INFO();
			TRCP_ERR_INFO		err_info		= new TRCP_ERR_INFO();

			rc	= CYVADOR.class_S15F5.DecodeS15F5(ref smsg, ref rename_info);
			// Each step runs only when the one before it returned 0. A failure leaves rc negative
			// and skips the rest, so the old recipe is deleted only after the new id is stored.
			if(rc == 0) {
				// S15F6 ÆÆÁÜ
				TRCP_INFO	recipe		= new TRCP_INFO();
				rc = EngAPI.M_RCP.get(rename_info.rmnsspec, ref recipe);
				if(rc == 0) {
					recipe.rcpid	= rename_info.rmnewns;
					rc = EngAPI.M_RCP.set(recipe.rcpid, recipe);
					if(rc == 0) {
						EngAPI.M_RCP.delete(rename_info.rmnsspec);
						err_info.rmack = formAckSet.get_ack_data(formAckSet.ACK_S15F5);
					}
				}
			}

			// A negative rc from decode, get or set gives rmack 1 with one "not found" error.
			if(rc < 0) {
				err_info.rmack = 1;
				err_info.err_list			= new TERR_INFO[1];
				err_info.err_list[0]		= new TERR_INFO();
				err_info.err_list[0].errcode = 1;
				err_info.err_list[0].errtext = "not found";

			}
			CYVADOR.class_S15F5.EncodeS15F6(ref mmsg, err_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			// 책임정련공간에서 malloc 한 것들 정리..
			rename_info.clear();
			err_info.Dispose();
		}
	
	}
}
