/*
 * Encodes and decodes S2F43 spooling reset requests, L,n { L,2 <U1 stream> L,m { <U1 function>...
 * } }, and S2F44 replies, L,2 <B rsack> L,k { L,3 <U1 stream> <B strack> L,j { <U1 function>... }
 * }. Requests are held in a TSPOOL_INFO and replies in a TSPOOL_ERR_INFO. All items use U1 or
 * binary formats, with a fixed BUFF_SIZE of 1000 and no setter. Any failed step returns -1, and
 * the encoders free the message buffer first.
 */
using System;


/// <summary>
///  S2F44, S2F43 Data encode, decode
///  송수신 버퍼 사이즈 고정은 application에서 처리
/// </summary>

namespace CYVADOR {
    public class class_S2F43
    {
		private static int BUFF_SIZE = 1000;


        /// <summary>
        /// The caller must have allocated info.stre_list with at least n entries, since it is not
        /// created here; entries are filled by position i, not by stream number. Each stream entry
        /// must be a list of exactly two items, or decoding fails. On success s_count ends as n,
        /// which also counts streams with empty function lists; on failure info keeps whatever was
        /// read.
        /// </summary>
        public static int DecodeS2F43(ref DSHMSG smsg, ref TSPOOL_INFO info)
        {
            int rsp = 0;
			int stream_count = 0,stream_no=0,func_no=0,no;

            HSMS.D_InitItemGet(ref smsg);
			info.clear();

			no = rsp = HSMS.D_GetITEM_L(ref smsg);
			if (rsp >= 0 && (info.stre_list == null || no > info.stre_list.Length))
			{
				rsp = -1;
			}
			if (rsp >= 0)
			{
				for (int i = 0; i < no; i++)
				{
					rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp != 2) 
					{
						rsp = -1;
						break;
					}
					rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref stream_no,1);
					if (rsp < 0)	break;
					info.stre_list[i].stream = stream_no;
					stream_count = rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp < 0)	break;
					if (rsp != 0)
					{
						info.s_count++; 

						for (int j = 0; j < stream_count; j++)
						{
							rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref func_no,1);
							if (rsp < 0)	break;
							// Adds func_no to entry i; e.g. stream 6 at position 0 with functions
							// 1 and 3 gives two calls, both with i 0.
							rsp = info.add_spool_SF(i, func_no);
							info.stre_list[i].stream = stream_no;
							if (rsp < 0)	break;
						}
						if (rsp < 0)	break;
					}
				}
			}
			if (rsp < 0)	return -1;
			info.s_count = no;
			return 0;
		}

        public static int EncodeS2F44(ref DSHMSG smsg, TSPOOL_ERR_INFO rsp_info)
        {
            Int32 rsp = 0;

			HSMS_LIB.setup_DSHMSG(ref smsg, 2,44, 0, BUFF_SIZE);
			rsp = HSMS.D_PutITEM_L(ref smsg, 2);
			if (rsp >= 0)
			{
				rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.rsack, 1);
				if (rsp >= 0)
                {
					rsp = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
					// Only entries with a nonzero flag are written, with the index i itself sent
					// as the stream number. So err_count must equal the number of flagged entries
					// for the list header written above to match. For example, a flagged
					// stre_list[6] with strack 1 and functions 1 and 3 becomes L,3 <U1 6> <B 1>
					// L,2 <U1 1> <U1 3>.
					for (int i = 0; rsp_info.stre_list != null && i < rsp_info.stre_list.Length; i++)	// stre_list is indexed by stream (add_err)
					{                    
                        if (rsp_info.stre_list[i] != null && rsp_info.stre_list[i].flag != 0)
                        {                            
					        rsp = HSMS.D_PutITEM_L(ref smsg, 3);
					        if (rsp >= 0) rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref i, 1);
							if (rsp < 0)	break;
					        rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.stre_list[i].strack, 1);
							if (rsp < 0)	break;
					        rsp = HSMS.D_PutITEM_L(ref smsg, rsp_info.stre_list[i].f_count);
							if (rsp < 0)	break;
							for (int j = 0; j < rsp_info.stre_list[i].f_count; j++)
							{
					        	rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].func_list[j], 1);
								if (rsp < 0)	break;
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

        public static int EncodeS2F43(ref DSHMSG smsg, TSPOOL_INFO info)
        {
            int rsp = 0;
			int Xsize = 0;

            // A first pass counts the streams that have functions, so the outer list header can
            // carry that count before any stream is written; streams with no functions are skipped
            // in both passes.
            for (int i = 0; i < info.s_count; i++)
			{
				if (info.stre_list[i] != null && info.stre_list[i].f_count > 0)
				{
					Xsize++; 
				}
			}

            HSMS_LIB.setup_DSHMSG(ref smsg, 2,43, 1, BUFF_SIZE);
			// The do/while(false) gives the writes a single break target leading to the shared
			// failure handling.
			do {
				rsp = HSMS.D_PutITEM_L(ref smsg, Xsize);
				if (rsp < 0) break;

                for (int i = 0; i < info.s_count; i++)
				{                
	                if (info.stre_list[i] != null && info.stre_list[i].f_count > 0)
					{
						rsp = HSMS.D_PutITEM_L(ref smsg, 2);
						if (rsp < 0) break;

						//PutTiem의 stream은 UInt16이라서 U4로 하면 데이터 밀림 
                        rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.stre_list[i].stream, 1); //// stream 
						if (rsp < 0) break;

						rsp = HSMS.D_PutITEM_L(ref smsg, info.stre_list[i].f_count);
						if (rsp < 0) break;
						
					    for (int j = 0; j < info.stre_list[i].f_count; j++)
					    {
					    	rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.stre_list[i].func_list[j], 1);
							if (rsp < 0)
						    	break;
                    	}
				    }
                }
			} while  (false);
            if (rsp < 0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);			
				return -1;
			}
            return 0;
        }

        public static int DecodeS2F44(ref DSHMSG smsg, ref TSPOOL_ERR_INFO rsp_info)
        {
            int rsp = 0;

			HSMS.D_InitItemGet(ref smsg);
			rsp_info.clear();

			rsp = HSMS.D_GetITEM_LX(ref smsg, 2);
			if (rsp >= 0)
			{
				rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.rsack,1);
				if (rsp >= 0)
				{
					rsp = rsp_info.err_count = HSMS.D_GetITEM_L(ref smsg);
					if (rsp >= 0)
					{
						// Unlike EncodeS2F44, stre_list is filled here by position in the message,
						// with each stream number held in the entry's stream field.
						rsp_info.stre_list = new TSTRE_ERR_INFO[rsp];
						for (int i = 0; i < rsp_info.err_count; i++)
						{
							rsp_info.stre_list[i] = new TSTRE_ERR_INFO();

							rsp = HSMS.D_GetITEM_LX(ref smsg, 3);
							if (rsp < 0)	break;
							rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].stream,1);
							if (rsp < 0)	break;
							rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.stre_list[i].strack, 1);
							if (rsp < 0)	break;
							rsp = HSMS.D_GetITEM_L(ref smsg);
							if (rsp < 0)	break;

							rsp_info.stre_list[i].f_count = rsp; 
							rsp_info.stre_list[i].func_list = new int[rsp];
							for (int j = 0; j < rsp_info.stre_list[i].f_count; j++)
							{
								rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].func_list[j],1);
								if (rsp < 0)	break;
							}
							if (rsp < 0)	break;
						} 
					}
				}
			}
			if (rsp < 0)
			{
				rsp_info.clear();			
				return -1;
			}
			return 0;
		}
	}
}
