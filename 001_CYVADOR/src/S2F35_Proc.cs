/*
 * Handles an incoming S2F35 event report link request and answers with an S2F36 carrying err_code.
 * A first pass checks that every CEID exists in EngAPI.M_CE and that every linked RPID exists in
 * EngAPI.M_RP. Only when all of them pass does a second pass replace each event's report list, so
 * a request with one bad id changes nothing. An empty request list reinitialises M_CE instead.
 */
namespace CYVADOR {
    public class S2F35_Proc
    {
		public static int S2F35_r_proc(ref DSHMSG smsg,int trid)
		{
			int rsp = 0,err_code=0;
			DSHMSG rmsg = new DSHMSG();
			TCE_LIST rinfo;

            rinfo = new TCE_LIST();

			rsp = class_S2F35.DecodeS2F35(ref smsg, ref rinfo);

			if (rsp == 0)
			{
				if (rinfo.count > 0)
				{
					for (int i = 0; i < rinfo.count; i++)
					{
						TCE_INFO pCeInfo = EngAPI.M_CE.get_TCE_INFO(rinfo.ce_list[i].ceid);

						if (pCeInfo == null)
						{
							err_code = 1;
							break;
						}

						if (rinfo.ce_list[i].rp_count > 0)
						{

							for (int j = 0; j < rinfo.ce_list[i].rp_count; j++)
							{
								TRP_INFO pRptInfo = EngAPI.M_RP.get_TRP_INFO(rinfo.ce_list[i].rp_list[j]);

								if (pRptInfo == null)
								{
									// This break only leaves the RPID loop; err_code stays 1, so
									// the link pass below is skipped.
									err_code = 1;
									break;
								}
							}
						}
					}

                    if (err_code == 0)
                    { 
					    for(int i = 0;i < rinfo.count;i++)
					    {
							TCE_LINK pCeLink = rinfo.ce_list[i];

						    uint ceid2  = pCeLink.ceid;
                            TCE_INFO pCeInfo = new TCE_INFO();

							rsp = EngAPI.M_CE.get(ceid2,ref pCeInfo);

							//Init 
							pCeInfo.rp_count = 0;
							pCeInfo.rpid_list = null;
	
							if(pCeLink.rp_count > 0)
							{
								pCeInfo.rp_count = pCeLink.rp_count;
								pCeInfo.rpid_list = new uint[pCeInfo.rp_count];
								pCeInfo.rpname_list = new string[pCeInfo.rp_count];

								//Link data에 대하여 
								for(int j = 0; j < pCeLink.rp_count; j++)
								{
									uint rpid = pCeLink.rp_list[j];

									TRP_INFO pRptInfo= new TRP_INFO();

									rsp = EngAPI.M_RP.get(rpid,ref pRptInfo);
									pCeInfo.rpid_list[j] = rpid;
									pCeInfo.rpname_list[j] = pRptInfo.name;

									pRptInfo.Dispose();
								}
							}

							//Report 정의에 추가
							EngAPI.M_CE.set(ceid2,pCeInfo);

							pCeInfo.Dispose();
					    }
                    }

				}
				else if (rinfo.count == 0)
				{
					EngAPI.M_CE.init(EngAPI.M_CE.max_count);
				}
            }
            else
            {
				err_code = 1;
			}

			
			class_S2F35.EncodeS2F36(ref rmsg,err_code);
            rsp = EngAPI.SendResponse(ref rmsg, (uint)trid);
			
			rinfo.clear();
			
			return rsp;
		}
	}
}
