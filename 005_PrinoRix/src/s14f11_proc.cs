/*
 * Handles S14F11 for control jobs by decoding the job id and deleting the job from EngAPI.M_CJ
 * when it exists. It replies S14F12 with objack 1 on a decode failure, 3 when no such job exists,
 * and otherwise the formAckSet value. After a zero ack it tells the process window the deletion is
 * done, if that window is in EQ_CJ_DELETE.
 */
using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s14f11_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//
		//
		public static void s14f11(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S14F11 : Delete Object Request(Cj)");
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			TCJ_INFO		c_tcj	= new TCJ_INFO();
			TCJ_INFO		tcj;
			TOBJ_S14_ERR_INFO	err_info	= new TOBJ_S14_ERR_INFO();
			int				rc			= 0;

			// 1 - ÍüËôÑÌ
			rc	= CYVADOR.class_S14F11.DecodeS14F11(ref smsg, ref c_tcj);
			if(rc < 0) {
				err_info.objack	= 1;
			} else {
				// The lookup comes first, so a missing id yields objack 3 and no delete call.
				tcj	= EngAPI.M_CJ.get_TCJ_INFO(c_tcj.cjid);
				if(tcj == null) {
					err_info.objack = 3;			// didn't exist object
				} else {
					EngAPI.M_CJ.delete(c_tcj.cjid);
					err_info.objack = formAckSet.get_ack_data(formAckSet.ACK_S14F11);
				}
			}

			// 2 - S14F12 ñûíúèð Äð
			CYVADOR.class_S14F11.EncodeS14F12(ref mmsg, err_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			// 3 - èé´¡ÝÉ memory ªÍö
			if(c_tcj != null) c_tcj.clear();
			
			if(err_info.objack == 0) {
				if(DshWpInfo.wp_proc != null) {
					int	proc_state = DshWpInfo.get_proc_state();
					if(proc_state == WP_SUB.EQ_CJ_DELETE) {
						DshWpInfo.send_wp_msg((int) WP_COM_ID.PROC,
							PrinoRix.resource.MSG_PROC_DELCJDONE, 0, 0, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}

			c_tcj.Dispose();
			err_info.Dispose();
		}
	

	}
}
