using System;
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s15f17_proc
	{
		private	static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		//
		//	Ø½Ç :	
		//		S15F17/S15F18 SF¾æ (AOøÎ ¸ô½¿ÍüËô)
		//
		public static void s15f17(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			int				rmack 		= 0;
			CYVADOR.DSHMSG	mmsg		= new CYVADOR.DSHMSG();
			int				rc			= 0;
			TRCP_S15F18_INFO	rcp_18_info = new TRCP_S15F18_INFO();
			TRCP_INFO		recipe		= new TRCP_INFO();
			TRCP_ERR_INFO	err_info	= new TRCP_ERR_INFO();
			String			rcpid		= "";
			int				q_count		= 0;
			int				errcode		= 0;

			// 1. S15F17 ÍüËôÑÌ
			rc	= CYVADOR.class_S15F17.DecodeS15F17(ref smsg, ref rcpid, ref q_count);
			if(rc < 0) {
				rmack	= 1;
				errcode	= RCP_ERR.RR_R_Line;	// S15F17ý SF¾  rc error.
			} else {
				rc	= EngAPI.M_RCP.get(rcpid, ref recipe);
				if(rc < 0) {
					rmack = 1;
					errcode	= RCP_ERR.RR_BadCode;	// Recipe id not found.
				} else {
					rmack 	= 0;
					rcp_18_info.rcpbody = recipe.rcpbody;	// recipe body ÝéÝçõ copy ²ô...!!
				}
				recipe.Dispose();
			}

			//  2. recipe_id control ÆÆÁÜ²ô.
			//  object ê¡ïê, MODIFY owerÍüËôò° access Ä®÷£.
			//  recipe id control: skip

			err_info.rmack = rmack;
			if(rmack != 0) {
				err_info.add_err(errcode, rcpid);
			}
			rcp_18_info.rmack = err_info.rmack;
			rcp_18_info.err_count = err_info.err_count;
			rcp_18_info.err_list = err_info.err_list;
			
			//  3. Rcp body integrity control
			if(q_count == 0) q_count = 1;
			rcp_18_info.q_count = q_count;

			//  4. S15F17 ÆÆÁÜï§ irÊ© -> íÞÏ¨
			CYVADOR.class_S15F17.EncodeS15F18(ref mmsg, rcp_18_info);
			CYVADOR.EngAPI.SendResponse(ref mmsg, trid);

			recipe.Dispose();
			rcp_18_info.Dispose();

		}

	}
}
