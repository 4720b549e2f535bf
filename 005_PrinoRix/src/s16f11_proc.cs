/*
 * Handles S16F11 process job creation by decoding the job and setting its initial control-job and
 * process-job states and start time. It then stores the job in EngAPI.M_PRJ and replies S16F12.
 * ACKA is false with PJ_BadID on a decode failure, or with PJ_DupID when the store rejects the id;
 * otherwise it follows formAckSet. An accepted job received in STATE_CJRECEIVED becomes the
 * current process job, and the process window is notified.
 */
using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s16f11_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//	
		//	AOøÎ Äï ¤¾Ç S16F11ýæ ûçÄÂöý SólÆÆÁÜï§ prjob infoýæ Äï ¤¾ ë½Î÷£.
		//
		public static void s16f11(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S16F11 : PRJob Create");
			bool			acka			= true;
			CYVADOR.DSHMSG	mmsg			= new CYVADOR.DSHMSG();	// MAX mmsg
			string			prjid			= "";
			int				errcode			= PRJ_ERR.PJ_BadID;
			TPRJ_INFO		prj_info		= new TPRJ_INFO();
			TPRJ_ERR_INFO	err_prj_info	= new TPRJ_ERR_INFO();
			int				rc				= 0;

			rc	= CYVADOR.class_S16F11.DecodeS16F11(ref smsg, ref prj_info);
			if(rc < 0) {
				acka = false;
				err_prj_info.add_err(errcode, prjid);
			} else {
				prjid			= err_prj_info.prjid	= prj_info.prjid;
	
				prj_info.c_state		= CTRLJOB_STATE.Queued;
				prj_info.pre_c_state	= CTRLJOB_STATE.Selected;
				prj_info.pj_state		= PRJOB_STATE.WaitingForStart;
				prj_info.pre_pj_state 	= PRJOB_STATE.Queued;
				// The start time is local time as 14 digits, from year down to second.
				prj_info.stime			= DateTime.Now.ToString("yyyyMMddHHmmss");
				
				rc = EngAPI.M_PRJ.set(prj_info.prjid, prj_info);
				if(rc < 0) {
					acka	= false;
					errcode	= PRJ_ERR.PJ_DupID;
					err_prj_info.add_err(errcode, prjid);
				}
			}

			// Here a nonzero configured ack means accept, so a configured 0 turns the reply into a
			// rejection even when storing worked.
			if(acka) acka = formAckSet.get_ack_data(formAckSet.ACK_S16F11) != 0;
			err_prj_info.acka	= acka;
			// After a decode failure prjid was never taken from the job, so the reply carries an
			// empty id.
			err_prj_info.prjid	= prjid;

			CYVADOR.class_S16F11.EncodeS16F12(ref mmsg, err_prj_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			if(acka) {
				if(DshWpInfo.wp_proc != null) {
					int	proc_state = DshWpInfo.get_proc_state();
					if(proc_state == (int) PROC_STATE.STATE_CJRECEIVED) {
						EngAPI.M_SV.set_value((uint) SVID.CURR_PRJ_ID, prj_info.prjid);
						DshWpInfo.set_prjid(prj_info.prjid);
						DshWpInfo.send_wp_msg((int) WP_COM_ID.PROC,
							PrinoRix.resource.MSG_PROC_PRJCREATED, 0, 0, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}

			prj_info.Dispose();
			err_prj_info.Dispose();
		}
	

	}
}
