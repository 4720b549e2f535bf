/*
 * Encodes and decodes S2F33 report definitions and their one-byte S2F34 acknowledgements through
 * the HSMS item reader and writer. The S2F33 body is L,2 <DATAID> L,n { L,2 <RPID> L,m { <VID>...
 * } }, with item formats taken from HSMS_LIB. Encoders set up the buffer with setup_DSHMSG
 * (stream, function, 1 for the request and 0 for the reply, size) and then append items. Decoders
 * reset the read position with D_InitItemGet and read the items in the same order. BUFF_SIZE and
 * dataid are static, so the size set by set_S2F33_MSG_size and the last DATAID are shared by all
 * calls.
 */
using System;


/// <summary>
///  S2F34, S2F33 Data encode, decode
///  송수신 버퍼 사이즈 고정은 application에서 처리
/// </summary>

namespace CYVADOR {
    public class class_S2F33
    {
        public static void set_S2F33_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }

        /// <summary>
        /// Fills list from a received S2F33; each step stops at the first negative result, and any
        /// failure returns -1, leaving the entries read so far in list. For example, report 5 with
        /// VIDs 10 and 20 gives count 1, rp_list[0].rpid 5, rp_list[0].count 2 and vid_list {10,
        /// 20}. A report with an empty VID list keeps vid_list unset.
        /// </summary>
        public static int DecodeS2F33(ref DSHMSG smsg, ref TRP_LIST list)
        {
            Int32 rsp = 0;

            if (list == null)
            {
                list = new TRP_LIST();
            }
            else
            {
                list.clear();
            }		
            HSMS.D_InitItemGet(ref smsg);
            rsp = HSMS.D_GetITEM_LX(ref smsg,2);
            if (rsp >= 0)
            {
                // The DATAID is read into the static field and is not handed back to the caller.
                rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(),ref dataid,1);
                if (rsp >= 0 )
                {
                    rsp = HSMS.D_GetITEM_L(ref smsg);
                    if (rsp >= 0)
                    {
                        list.count = rsp;
                        if (rsp > 0)
                        {
                            list.rp_list = new TRP_LINK[rsp];
                            for (int i = 0; i < list.count; i++)
                            {
                                list.rp_list[i] = new TRP_LINK();
                                rsp = HSMS.D_GetITEM_LX(ref smsg,2);
                                if (rsp < 0)	break;
                                rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref list.rp_list[i].rpid,1);
                                if (rsp < 0)	break;
                                rsp = HSMS.D_GetITEM_L(ref smsg);
                                if (rsp < 0)	break;
                                list.rp_list[i].count = rsp;
                                if (rsp > 0)
                                {
                                    list.rp_list[i].vid_list = new uint[rsp];
                                    for (int j = 0; j < list.rp_list[i].count; j++)
                                    {
                                        rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.rp_list[i].vid_list[j],1);
                                        if (rsp < 0)	break;
                                    }
                                }
                                // Needed because the break inside the VID loop only leaves that
                                // inner loop.
                                if (rsp < 0) break;
                            }
                        }
                    }
                }
            }
            if (rsp < 0) return -1;

            return 0;
        }
        public static int EncodeS2F34(ref DSHMSG smsg, int drack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 34, 0,8);

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref drack,1);

            return 0;
        }

        public static int EncodeS2F33(ref DSHMSG smsg, TRP_LIST list)
        {
			int rsp = 0;
			int val_fmt,id_fmt;

			HSMS_LIB.setup_DSHMSG(ref smsg,2, 33,1, BUFF_SIZE);

			id_fmt = HSMS_LIB.get_RPID_format();
			val_fmt = HSMS_LIB.get_VID_format();

			rsp = HSMS.D_PutITEM_L(ref smsg,2);
			if (rsp >= 0)
			{
				dataid = HSMS_LIB.get_dataid(2); 
				rsp = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(),ref dataid,1);
				if (rsp >= 0)
				{
					rsp = HSMS.D_PutITEM_L(ref smsg,list.count);
					if (rsp >= 0)
					{
						for (int i = 0; i < list.count; i++)
						{
							rsp = HSMS.D_PutITEM_L(ref smsg, 2);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutItem(ref smsg, id_fmt, ref list.rp_list[i].rpid, 1);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutITEM_L(ref smsg, list.rp_list[i].count);
							if (rsp < 0)	break;
							for (int j = 0; j < list.rp_list[i].count; j++)
							{
								rsp = HSMS.D_PutItem(ref smsg,val_fmt, ref list.rp_list[i].vid_list[j],1);
								if (rsp < 0)	break;
							}
							if (rsp < 0)	break;
						}
					}
				}
			}
			// On a failed write, the buffer set up above is released with DSH_Malloc.FreeMemory
			// before -1 is returned.
			if (rsp < 0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);			
				return -1;
			}
			return 0;
		}

        public static int DecodeS2F34(ref DSHMSG smsg, ref int ack)
        {
            Int32 rsp = 0;

            HSMS.D_InitItemGet(ref smsg);
			rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B,ref ack,1);
			if (rsp < 0) return -1;

			return 0;
		}

		private static int BUFF_SIZE = 8192;
		private static UInt32 dataid = 0;
    }
}
