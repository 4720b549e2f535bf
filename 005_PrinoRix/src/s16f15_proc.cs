/*
 * Handles S16F15 multi process job creation by decoding a list of jobs and storing each one in
 * EngAPI.M_PRJ. Stored ids are collected for the S16F16 reply, and each rejected job adds a
 * PJ_DupID error. ACKA is false on a decode failure or any rejection, and otherwise follows
 * formAckSet. When the reply accepts the jobs and the process window is in STATE_CJRECEIVED, the
 * first job becomes current, the window state moves to STATE_PRJRECEIVED, and the window is
 * notified.
 */
using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s16f15_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//	
		//	Host Äï ¤¾ Áìõòý S16F15ýæ ûçÄÂöý SólÆÆÁÜï§ prjob infoýæ Äï ¤¾ ë½Î÷£.
		//	ÝÉÄÑ ÆÆÁÜÉÆ¾æ þÒó° ùªÑÌýæ ø³îàíö¡°¡÷£.
		//
		public static void s16f15(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S16F15 : Multi PRJob Create");
			bool			acka			= true;
			CYVADOR.DSHMSG	mmsg			= new CYVADOR.DSHMSG();	// MAX mmsg
			string			prjid			= "";
			int				errcode			= PRJ_ERR.PJ_BadID;
			TPRJ_INFO		prj_info;
			TPRJ_LIST		prj_list 		= new TPRJ_LIST();
			TMPRJ_ERR_INFO	err_prj_info	= new TMPRJ_ERR_INFO();
			int				rc				= 0;

			rc	= CYVADOR.class_S16F15.DecodeS16F15(ref smsg, ref prj_list);
			if(rc < 0) {
				acka = false;
				// A decode failure reports a single PJ_BadID error with empty text.
				err_prj_info.err_count				= 1;
				err_prj_info.err_list.err_list		= new TERR_INFO[1];
				err_prj_info.err_list.err_list[0]	= new TERR_INFO();
				err_prj_info.err_list.err_list[0].errcode	= errcode;
				err_prj_info.err_list.err_list[0].errtext	= "";
				
			} else {
				if(prj_list.prj_count > 0) {
					// The array is sized for every job but filled only for stored ones; prj_count
					// counts the filled slots.
					err_prj_info.prj_list = new string[prj_list.prj_count];	// S16F16 lists the jobs stored.
					for(int i = 0 ; i <prj_list.prj_count ; i++) {
						prjid	= prj_list.prj_list[i].prjid;
						prj_info	= EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
						// An existing job with the same id is cleared before set is tried.
						if(prj_info != null) prj_info.clear();
						
						rc = EngAPI.M_PRJ.set(prjid, prj_list.prj_list[i]);
						if(rc < 0) {	// dup error
							if(err_prj_info.err_count == 0) {
								err_prj_info.err_list.err_list = new TERR_INFO[1];
							} else {
								// The error array grows by one slot per rejection. With two
								// rejections it is created with length 1, then resized to 2, and
								// err_count ends at 2.
								Array.Resize(ref err_prj_info.err_list.err_list, err_prj_info.err_count + 1);
							}
							err_prj_info.err_list.err_list[err_prj_info.err_count]	= new TERR_INFO();
							err_prj_info.err_list.err_list[err_prj_info.err_count].errcode	= PRJ_ERR.PJ_DupID;
							err_prj_info.err_list.err_list[err_prj_info.err_count].errtext	= prjid;
							err_prj_info.err_count++;
							acka	= false;
						} else {
							// The post-increment writes the slot at the current count, then
							// advances the count for the next stored job.
							err_prj_info.prj_list[err_prj_info.prj_count++] = prjid;
						}
					}
				}
			}

			if(acka) acka = formAckSet.get_ack_data(formAckSet.ACK_S16F15) != 0;
			err_prj_info.acka	= acka;
			CYVADOR.class_S16F15.EncodeS16F16(ref mmsg, err_prj_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			if(acka && prj_list.prj_count > 0) {
				if(DshWpInfo.wp_proc != null) {
					int	proc_state = DshWpInfo.get_proc_state();
					if(proc_state == (int) PROC_STATE.STATE_CJRECEIVED) {
						// Because acka is still true no job was rejected, so the first listed job
						// was stored.
						EngAPI.M_SV.set_value((uint) SVID.CURR_PRJ_ID, prj_list.prj_list[0].prjid);
						DshWpInfo.set_proc_state((int) PROC_STATE.STATE_PRJRECEIVED);
						DshWpInfo.set_prjid(prj_list.prj_list[0].prjid);
						DshWpInfo.send_wp_msg((int) WP_COM_ID.PROC,
							PrinoRix.resource.MSG_PROC_PRJCREATED, 0, 0, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}

			prj_list.Dispose();
			err_prj_info.Dispose();
		}
	

	}
}
