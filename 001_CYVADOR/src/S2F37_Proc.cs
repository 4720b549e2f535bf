/*
 * Handles an S2F37 enable/disable request and returns erack in an S2F38. The decoded ceed flag is
 * applied to the listed CEIDs, or to every CEID in EngAPI.M_CE when the list is empty.
 */
namespace CYVADOR {
    public class S2F37_Proc
    {
		public static int S2F37_r_proc(ref DSHMSG smsg,int trid)
		{
			int rsp = 0,erack = 0;
			DSHMSG rmsg = new DSHMSG();
			TEDER_INFO	teder_info = new TEDER_INFO() ;

			rsp = class_S2F37.DecodeS2F37(ref smsg, ref teder_info);

			if (rsp == 0)
			{
				if (teder_info.count == 0)
				{
					//get ceid list from TCE_MAP
					uint[] ceid_list = new uint[EngAPI.M_CE.max_count];

					int count = EngAPI.M_CE.get_id_list(ceid_list, EngAPI.M_CE.max_count);
					for(int i = 0;i < count;i++)
					{
						EngAPI.M_CE.set_ceed(ceid_list[i],teder_info.ceed);
					}
				}
				else
				{
					for (int i = 0; i < teder_info.count; i++)
					{
						TCE_INFO pCeInfo = EngAPI.M_CE.get_TCE_INFO(teder_info.id_list[i]);

						if (pCeInfo == null)
						{
							erack = 1;
							break;
						}
					}

					// All ids are checked before any flag is set, so one unknown CEID leaves every
					// event unchanged.
					if (erack == 0) 
					{
						for (int i = 0; i < teder_info.count; i++)
						{
							EngAPI.M_CE.set_ceed(teder_info.id_list[i], teder_info.ceed);
						}
					}
				}
			}
			else
			{
				erack = 1;
				
			}

			class_S2F37.EncodeS2F38(ref rmsg,erack);
            rsp = EngAPI.SendResponse(ref rmsg, (uint)trid);

			teder_info.clear();			
			
			return rsp;
		}
	}
}
