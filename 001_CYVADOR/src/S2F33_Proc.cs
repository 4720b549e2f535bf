/*
 * Handles an incoming S2F33 report definition. DecodeS2F33 parses it into a TRP_LIST, the reports
 * are changed in EngAPI.M_RP, and an S2F34 reply carrying ecode as one byte is sent under the same
 * transaction id trid. An empty report list clears every report, and a report with no VIDs is
 * deleted. Any other report is created or replaced with its VIDs and with their names looked up in
 * class_V; class_Report.v_change is set to 1 after each change.
 */
namespace CYVADOR {
    public class S2F33_Proc
    {
		public static int S2F33_r_proc(ref DSHMSG smsg,int trid)
		{
			int rsp = 0,ecode = 0;
			DSHMSG rmsg = new DSHMSG();
			TRP_LIST	reqlist = new TRP_LIST();
			TRP_INFO reinfo = new TRP_INFO();

			rsp = class_S2F33.DecodeS2F33(ref smsg, ref reqlist);

			if (rsp == 0)
			{
				if (reqlist.count == 0) {
					EngAPI.M_RP.init(EngAPI.M_RP.max_count);
					class_Report.v_change = 1;
				}
				else {
					for(int i = 0;i < reqlist.count;i++){

						//RPID에 대하여  
						uint rpid = reqlist.rp_list[i].rpid;
					
						//No V page -삭제
						if (reqlist.rp_list[i].count == 0) {
							EngAPI.M_RP.delete(rpid);
							class_Report.v_change = 1;
							continue;
						}

                        //RPID없는거는 할당.
						TRP_INFO pRpt = EngAPI.M_RP.get_TRP_INFO(rpid);
                        if (pRpt == null)
                        {
                            EngAPI.M_RP.allocate_id(rpid);
                            // A new report gets a generated name, e.g. rpid 7 gives "RP_7"; an
                            // existing report keeps its current name.
                            reinfo.name = "RP_" + rpid.ToString();
                        }
                        else
                        {
                            reinfo.name = pRpt.name;
                        }


						//vid count
						reinfo.v_count = reqlist.rp_list[i].count;	

						//vid, name 할당
						if(reinfo.v_count > 0)	
						{
							reinfo.vid_list = new uint[reinfo.v_count];
						}
						reinfo.vname_list = new string[reinfo.v_count];

						//vid에 대하여 
						for(int j = 0; j < reqlist.rp_list[i].count; j++)
						{
							//rid,vID에 기능 확인(vid가 존재하는지 확인)
							TV_INFO pVid = class_V.get_TV_INFO(reqlist.rp_list[i].vid_list[j]);
							if(pVid == null)
							{
								//리포트 정의 오류 
								ecode = 1;
								break;
							}


							//get vname
							reinfo.vid_list[j] = reqlist.rp_list[i].vid_list[j];
							reinfo.vname_list[j] = pVid.name;
						}

						//invalid vid count
						if (ecode == 1) {
							// An unknown VID ends the whole loop: a report id allocated just above
							// is removed again, while reports handled earlier in the list stay as
							// already set.
							if (pRpt == null) EngAPI.M_RP.delete(rpid);
							break;
						}

						//Report 정의에 추가
						EngAPI.M_RP.set(rpid, reinfo);

						//Report 정의 변경
						class_Report.v_change = 1;
					}

				}
			}
			else
			{
				ecode = 1;
			}

			
			class_S2F33.EncodeS2F34(ref rmsg,ecode);
            rsp = EngAPI.SendResponse(ref rmsg, (uint)trid);

			reqlist.clear();
			
			return rsp;
		}
	}
}
