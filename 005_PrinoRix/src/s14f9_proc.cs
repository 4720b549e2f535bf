/*
 * Handles S14F9 control job creation by decoding the job and storing it in EngAPI.M_CJ under its
 * cjid. If decoding or storing fails, the S14F10 reply carries objack 1 and one data error naming
 * the cjid. When storing works the ack comes from formAckSet, and a nonzero ack adds an error
 * entry. After a zero ack, a process window in STATE_NOTEXIST gets the cjid as the current job SV
 * and a job-created message. With no process window, the job details are displayed instead.
 */
using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s14f9_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//
		//
		public static void s14f9(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S14F9 : Create Object Request(Cj)");
			CYVADOR.DSHMSG mmsg = new CYVADOR.DSHMSG();
			TCJ_INFO			c_tcj	= new TCJ_INFO();
			TOBJ_S14_ERR_INFO	err_info	= new TOBJ_S14_ERR_INFO();
			int					rc		= 0;

			// 1 - ÍüËôÑÌ
			rc	= CYVADOR.class_S14F9.DecodeS14F9(ref smsg, ref c_tcj);
			if(rc < 0) {
				err_info.objack = 1;
				err_info.err_list.err_count = 1;
				err_info.err_list.err_list	= new TERR_INFO[1];
				err_info.err_list.err_list[0] = new TERR_INFO();
				err_info.err_list.err_list[0].errcode = 1;							// data error
				err_info.err_list.err_list[0].errtext = c_tcj.cjid;
			} else {
				// A negative result from set is reported the same way as a decode failure.
				rc	= EngAPI.M_CJ.set(c_tcj.cjid, c_tcj);
				if(rc < 0) {
					err_info.objack = 1;
					err_info.err_list.err_count = 1;
					err_info.err_list.err_list	= new TERR_INFO[1];
					err_info.err_list.err_list[0] = new TERR_INFO();
					err_info.err_list.err_list[0].errcode = 1;							// data error
					err_info.err_list.err_list[0].errtext = c_tcj.cjid;

				} else {
					int objack	= formAckSet.get_ack_data(formAckSet.ACK_S14F9);
					err_info.objack = objack;
					if(objack != 0) {
						err_info.add_err_info(1, "intentional error");
					}
				}
			}

			// 3 - S14F10 ñûíúèð Äð
			CYVADOR.class_S14F9.EncodeS14F10(ref mmsg, err_info);
			if(rc == 0) {
				err_info.cj_info = c_tcj;
			} else err_info.cj_info = null;
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);
			
			if(err_info.objack == 0) {
				if(DshWpInfo.wp_proc != null) {
					int	proc_state = DshWpInfo.get_proc_state();
					// Only STATE_NOTEXIST moves forward; in any other state the job stays stored
					// but the window gets no message.
					if(proc_state == (int) PROC_STATE.STATE_NOTEXIST) {
						CYVADOR.EngAPI.M_SV.set_value((uint) SVID.CURR_CJ_ID, c_tcj.cjid);
						DshWpInfo.set_cjid(c_tcj.cjid);
						DshWpInfo.send_wp_msg((int) WP_COM_ID.PROC,
							PrinoRix.resource.MSG_PROC_CJCREATED, 0, 0, IntPtr.Zero, IntPtr.Zero);
					} 

				} else {
					disp_cj_info.disp_class_CJ(c_tcj);

				}
			}
														
			// 3 - èé´¡ÝÉ memory ªÍö
			c_tcj.Dispose();
			err_info.Dispose();
		}
	

	}
}
