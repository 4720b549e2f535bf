/*
 * Handles S15F13 recipe create or update by decoding the recipe and storing it in EngAPI.M_RCP
 * under its rcpid. It replies S15F14 with rmack 1 on a decode or store failure, and otherwise with
 * the formAckSet value. A nonzero rmack adds one RR_R_Line error naming the rcpid. With a zero
 * rmack and the process window in STATE_RECIPEREAD, the rcpid becomes the current recipe SV and
 * the window is told the recipe arrived.
 */
using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s15f13_proc
	{

		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç :	
		//		S15F13/S15F14 SF¾æ (AOøÎ ¸ô½¿ÍüËô)
		//
		public static void s15f13(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S15F13 : Create / Update Recipe Request");
			int		rmack		= 0;
			// The same error code serves every failure. After a decode failure rcpid is still
			// empty, so the error text is empty.
			int		errcode		= RCP_ERR.RR_R_Line;
			CYVADOR.DSHMSG	mmsg		= new CYVADOR.DSHMSG();
			int				rc			= 0;
			TRCP_INFO		recipe		= new TRCP_INFO();
			TRCP_ERR_INFO	err_info	= new TRCP_ERR_INFO();
			bool			is_new		= false;
			String			rcpid		= "";

			// 2. recipe mode ×î¿üýÊÀ¼®ýæ BINARY x,  ใaÈ¤ÀÂý success
			rc	= CYVADOR.class_S15F13.DecodeS15F13(ref smsg, ref recipe, ref is_new);
			if(rc < 0) {
				rmack = 1;
			} else {
				rcpid	= recipe.rcpid;
				rc = EngAPI.M_RCP.set(rcpid, recipe);
				if(rc < 0) rmack = 1;
				else rmack = formAckSet.get_ack_data(formAckSet.ACK_S15F13);
			}

			if(rmack != 0) {
				err_info.rmack = rmack;
				err_info.add_err(errcode, rcpid);
			}

			// 3. S15F14 FÆÆÁÜï§ irÊ©ý... ê¾è¡ încÀæ říââ..!!
			CYVADOR.class_S15F13.EncodeS15F14(ref mmsg, err_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			if(rmack == 0) {
				if(DshWpInfo.wp_proc != null) {
					int	proc_state = DshWpInfo.get_proc_state();
					if(proc_state == (int) PROC_STATE.STATE_RECIPEREAD) {
						EngAPI.M_SV.set_value((uint) SVID.CURR_RCP_ID, recipe.rcpid);
						DshWpInfo.set_rcpid(recipe.rcpid);
						DshWpInfo.send_wp_msg((int) WP_COM_ID.PROC,
							PrinoRix.resource.MSG_PROC_RCPRECEIVED, 0, 0, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}

			// 책임정련공간 메모리 해제..
			recipe.Dispose();
			err_info.Dispose();
		}

	}
}
