using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s16f17_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç
		//	
		//	Host Äï ¤¾ Áìõòý S16F17ýæ ûçÄÂöý SólÆÆÁÜï§ prjob infoýæ Äï ¤¾ ë½Î÷£.
		//	ÝÉÄÑ ÆÆÁÜÉÆ¾æ þÒó° ùªÑÌýæ ø³îàíö¡°¡÷£.
		//
		public static void s16f17(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S16F17 : PRJob Dequeue");
			CYVADOR.DSHMSG	mmsg			= new CYVADOR.DSHMSG();	// MAX mmsg
			TPRJ_DEQ_INFO	prj_info		= new TPRJ_DEQ_INFO();
			TMPRJ_ERR_INFO	err_prj_info	= new TMPRJ_ERR_INFO();
			int				rc				= 0;

			rc	= CYVADOR.class_S16F17.DecodeS16F17(ref smsg, ref prj_info);
			if(rc < 0) {
				// On decode failure, only acka is set, and no job is removed.
				err_prj_info.acka = false;
				
			} else {
				for(int i = 0 ; i < prj_info.prj_count ; i++) {
					EngAPI.M_PRJ.delete(prj_info.prj_list[i]);
				}
				err_prj_info.set(prj_info.prj_list, prj_info.prj_count, formAckSet.get_ack_data(formAckSet.ACK_S16F17) != 0);
				
			}

			CYVADOR.class_S16F17.EncodeS16F18(ref mmsg, err_prj_info);
			rc = CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			prj_info.clear();

			err_prj_info.Dispose();
		}
	}
}
