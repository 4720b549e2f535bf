/*
 * Encodes and decodes S2F41 remote commands and their S2F42 replies. An S2F41 is L,2 <A RCMD> L,n
 * { L,2 <A name> <value> }, where each value is either a single item (stored as format, size and
 * converted object) or a list stored in link_list. When encoding, list values are walked
 * recursively by encode_link_data_value. BUFF_SIZE, set by set_S2F41_MSG_size, sizes both the
 * request buffer and the scratch buffer used while decoding values.
 */
using System;


/// <summary>
///  S2F42, S2F41 RCMD data encode, decode
///  송수신 버퍼 사이즈 고정은 application에서 처리
/// </summary>

namespace CYVADOR {
    public class class_S2F41
    {
		public static void set_S2F41_MSG_size(int buff_size)
		{
			BUFF_SIZE = buff_size;
		}

        /// <summary>
        /// Fills info and returns 0, or the negative value from the first failed read; a failure
        /// inside the parameter list also clears info. The unmanaged scratch buffer is freed on
        /// every path, since all paths reach the single exit below.
        /// </summary>
        public static int DecodeS2F41(ref DSHMSG smsg, ref TRCMD_INFO info)
        {
            int rsp = 0;
			IntPtr buff;
			int idx;

			if (info == null)
			{
				info = new TRCMD_INFO();
			}
			else
			{
				info.clear();
			}

            buff = DSH_Malloc.AllocMem(BUFF_SIZE,9190);

            HSMS.D_InitItemGet(ref smsg);
            rsp = HSMS.D_GetITEM_LX(ref smsg,2);
            if (rsp >= 0)
            {
				//RCMD 명령어와 플러그로
                rsp = HSMS.D_GetITEM_A(ref smsg, ref info.cmd);//명려어 
                if (rsp >= 0)
                {
					//플러그의 갯수
					rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp >= 0)
					{			
						info.count = rsp;
						

						// list is allocated even when n is 0, as an empty array.
						info.list = new TOBJ_PARA[info.count];

						if(rsp > 0)
						{
							for(int i = 0;i < info.count;i++)
							{
								info.list[i] = new TOBJ_PARA();

								rsp = HSMS.D_GetITEM_LX(ref smsg,2);
								if (rsp < 0)  break;
						
								// set dev-name(플러그이름). 
								rsp = HSMS.D_GetITEM_A(ref smsg,ref info.list[i].name);
								if (rsp < 0)  break;

                                // The format of the next item decides how the value is read: a
                                // nonzero format is read as one item into buff, and 0 is read as a
                                // list.
                                idx = smsg.next;
								info.list[i].val_data.format = idx;
								
								if(idx != 0) 
								{
									rsp = HSMS.D_GetItem(ref smsg,idx ,buff,BUFF_SIZE);
									if (rsp < 0)  break;

									info.list[i].val_data.size = rsp;
									
									if (rsp > 0)
									{
										//get value의 데이터 항목 

										info.list[i].val_data.value = (object)class_data_lib.PtrToFormatData(buff,idx,rsp,5546);
									}
								}
								else
								{
									//CPL LINK
									rsp = HSMS.D_GetITEM_L(ref smsg);
									if (rsp < 0)  break;

									info.list[i].val_data.size = rsp;
									
									if(rsp > 0)
									{
										// For a list value, size, link_size and link_count all
										// hold the element count; e.g. a three-element list sets
										// each of them to 3 and link_case to 1.
										info.list[i].val_data.link_case = 1;
										info.list[i].val_data.link_size = rsp;
										info.list[i].val_data.link_count = rsp;
										info.list[i].val_data.link_list = new TDATA_ITEM[rsp];
										rsp = TDATA_ITEM.decode_dataitem(ref smsg,buff,BUFF_SIZE, info.list[i].val_data.link_list,rsp);
										if (rsp < 0)  break;
									}

								}

								if (rsp < 0) break;
							}
						}

						if(rsp < 0)
						{
							info.clear();
					
						}
						else
						{
							// Success is normalised to 0, because rsp still holds the last read's
							// result here.
							rsp = 0;
						}
					}				
                }
            }
			
			DSH_Malloc.FreeMemory(buff);

            return rsp;
        }

		

        public static int EncodeS2F42(ref DSHMSG smsg, TRCMD_ERR_INFO rsp_info)
        {
            int rsp = 0;
			
			HSMS_LIB.setup_DSHMSG(ref smsg, 2,42, 0, BUFF_SIZE);

			rsp = HSMS.D_PutITEM_L(ref smsg, 2);
			if (rsp >= 0) 
			{
            	rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);
				if (rsp >= 0)				
				{
					rsp = HSMS.D_PutITEM_L(ref smsg,rsp_info.err_count);
					if (rsp >= 0) 
					{
						// Each error entry is written as an ASCII cp_name followed by a one-byte
						// cp_ack.
						for (int i = 0; i < rsp_info.err_count; i++)
						{
							rsp = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].cp_name);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
							if (rsp < 0)	break;
						}
					}
				}
			}
			if (rsp < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);			
				return -1;
			}
			return 0;
        }

        public static int EncodeS2F41(ref DSHMSG smsg, TRCMD_INFO info)
        {
            int rsp = 0;


			HSMS_LIB.setup_DSHMSG(ref smsg, 2,41, 1, BUFF_SIZE);		

			rsp = HSMS.D_PutITEM_L(ref smsg,2);
			if (rsp >= 0) 
			{
				rsp = HSMS.D_PutITEM_A(ref smsg,info.cmd);
				if (rsp >= 0)
				{
					rsp = HSMS.D_PutITEM_L(ref smsg, info.count);
					if (rsp >= 0) 
                	{
						int fm;

						for (int i = 0; i < info.count; i++) 
						{
							rsp = HSMS.D_PutITEM_L(ref smsg, 2);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);
							if (rsp < 0)	break;

							fm = info.list[i].val_data.format;
							if (fm != 0)
							{
								rsp = HSMS.D_PutItem(ref smsg, fm, info.list[i].val_data.value,
								                     info.list[i].val_data.size);
							}
							else
							{
								//CPL LINK
								rsp = encode_link_data_value(ref smsg, info.list[i].val_data);


							}
							if (rsp < 0)	break;
						}
					}
				}
			}
			if (rsp < 0) 
			{
				DSH_Malloc.FreeMemory(smsg.buffer);			
				return -1;
			}
            return 0;
        }

		/// <summary>
		/// Writes a list value as L,link_count and then each element, recursing into elements whose
		/// format is 0, so nested lists come out in the order they were decoded. Returns -1 on the
		/// first failure and leaves freeing the buffer to EncodeS2F41.
		/// </summary>
		public static int encode_link_data_value( ref DSHMSG smsg, TDATA_ITEM dinfo)
		{
			int rsp = 0;

			rsp = HSMS.D_PutITEM_L(ref smsg, dinfo.link_count); 
			if (rsp >= 0)
			{
				for (int i = 0; i < dinfo.link_count; i++)
				{
					if (dinfo.link_list[i].format == 0) 
					{
						rsp = encode_link_data_value(ref smsg,dinfo.link_list[i]);
					}
					else
					{
						rsp = HSMS.D_PutItem(ref smsg,dinfo.link_list[i].format, dinfo.link_list[i].value,
													dinfo.link_list[i].size);
					}
					if (rsp < 0)	break;
				}
			}
			if (rsp < 0)
			{
				return -1;
			}
			
			return 0;
		}
        
        public static int DecodeS2F42(ref DSHMSG smsg, ref TRCMD_ERR_INFO rsp_info)
        {
            int rsp = 0;

            HSMS.D_InitItemGet(ref smsg);
			rsp_info.clear();
			
            rsp = HSMS.D_GetITEM_LX(ref smsg,2);
            if (rsp >= 0)
            {
                rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack,1);
				if (rsp >= 0)
				{
					rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp >= 0) 
					{
						rsp_info.err_count = rsp;
						// err_list is sized from the list header; a failure returns -1 with the
						// entries read so far left in place.
						rsp_info.err_list = new TCP_ACK_INFO[rsp];

						for (int i = 0; i < rsp_info.err_count; i++)
						{
							rsp_info.err_list[i] = new TCP_ACK_INFO();

							rsp = HSMS.D_GetITEM_LX(ref smsg,2);
							if (rsp < 0)	break;
							rsp = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].cp_name);
							if (rsp < 0)	break;
							rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);
							if (rsp < 0)	break;
						}
					}
				}
			}
			if (rsp < 0)	return -1;

			return 0;
        }

		
		private static int BUFF_SIZE = 8192;
    }
}
