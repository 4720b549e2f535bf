/*
 * Encodes and decodes S2F35 event report link messages and their one-byte S2F36 acknowledgements.
 * The S2F35 body is L,2 <DATAID> L,n { L,2 <CEID> L,m { <RPID>... } }, with the CEID, RPID and
 * DATAID formats taken from HSMS_LIB. Every read or write step stops at the first negative result,
 * which becomes a -1 return. BUFF_SIZE (changed by set_S2F35_MSG_size and used only by
 * EncodeS2F35) and the last DATAID live in static fields shared by all calls.
 */
using System;


/// <summary>
///  S2F36, S2F35 Link Event Report Data encode, decode
///  송수신 버퍼 사이즈 고정은 application에서 처리
/// </summary>

namespace CYVADOR 
{
    public class class_S2F35
    {
		public static void set_S2F35_MSG_size(int buff_size)
		{
			BUFF_SIZE = buff_size;
		}
        /// <summary>
        /// A null list is replaced through ref by a new one; otherwise it is cleared first. An
        /// event sent with an empty report list gets rp_count 0 and no rp_list, which S2F35_r_proc
        /// treats as unlinking all of its reports.
        /// </summary>
        public static int DecodeS2F35(ref DSHMSG smsg, ref TCE_LIST list)
        {
            int rsp = 0;

			if (list == null)
			{
				list = new TCE_LIST();
			}
			else
			{
				list.clear();
			}

            HSMS.D_InitItemGet(ref smsg);
            rsp = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (rsp >= 0)
            {
                //Unsigned4 DATAID  장비에서 뭔가 의미 있는 값
                rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rsp >= 0)
                {
					rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp >= 0)
					{
						list.count = rsp;
						if (rsp > 0)
						{
							list.ce_list = new TCE_LINK[list.count];

							for (int i = 0; i < list.count; i++)
							{
								rsp = HSMS.D_GetITEM_LX(ref smsg, 2);
								if (rsp < 0)	break;
								list.ce_list[i] = new TCE_LINK();
								rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref list.ce_list[i].ceid, 1);
								if (rsp < 0)	break;

								//리포트 갯수 
								rsp = HSMS.D_GetITEM_L(ref smsg);
								if (rsp < 0)	break;
								list.ce_list[i].rp_count = rsp;
								if (rsp > 0)
								{
									list.ce_list[i].rp_list = new uint[rsp];
									for (int j = 0; j < list.ce_list[i].rp_count; j++)
									{
										rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref list.ce_list[i].rp_list[j], 1);
										if (rsp < 0)	break;
									}
								}
								// The RPID loop's break only leaves that loop, so the failure is
								// passed on to the event loop here.
								if (rsp < 0) break;

							}
						}
					}
                }
            }
            if (rsp < 0) return -1;

            return 0;
        }

        public static int EncodeS2F36(ref DSHMSG smsg, int lrack)
        {
            // The reply uses a fixed 8-byte buffer that does not depend on set_S2F35_MSG_size.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 36, 0, 8);

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref lrack, 1);

            return 0;
        }

        public static int EncodeS2F35(ref DSHMSG smsg, TCE_LIST list)
        {
            int rsp = 0;
            int ce_id, rp_id;


			HSMS_LIB.setup_DSHMSG(ref smsg, 2, 35, 1, BUFF_SIZE);
			ce_id = HSMS_LIB.get_CEID_format();
			rp_id = HSMS_LIB.get_RPID_format();

            rsp = HSMS.D_PutITEM_L(ref smsg, 2);
            if (rsp >= 0)
            {
				// A new DATAID is fetched from HSMS_LIB for each encoded request and kept in the
				// static field.
				dataid = HSMS_LIB.get_dataid(2); 
                rsp = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (rsp >= 0)
                {
					rsp = HSMS.D_PutITEM_L(ref smsg,list.count);
					if (rsp >= 0) {
						for (int i = 0; i < list.count; i++) {
							rsp = HSMS.D_PutITEM_L(ref smsg, 2);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutItem(ref smsg, ce_id, ref list.ce_list[i].ceid, 1);
							if (rsp < 0)	break;
							rsp = HSMS.D_PutITEM_L(ref smsg, list.ce_list[i].rp_count);
							if (rsp < 0)	break;
							for (int j = 0; j < list.ce_list[i].rp_count; j++) {
								rsp = HSMS.D_PutItem(ref smsg, rp_id, ref list.ce_list[i].rp_list[j], 1);
								if (rsp < 0)	break;
							}
							if (rsp < 0) break;
						}
					}
				}
			}
			if (rsp < 0) {
				DSH_Malloc.FreeMemory(smsg.buffer);			

				return -1;
			}
            return 0;
        }

		public static int DecodeS2F36(ref DSHMSG smsg, ref int ack)
        {
            Int32 rsp = 0;

            HSMS.D_InitItemGet(ref smsg);
			rsp = HSMS.D_GetItem(ref smsg,HSMS.ICODE_B , ref ack, 1);
			if (rsp < 0)	return -1;
			return 0;
        }
		private static int BUFF_SIZE = 8192;
		private static UInt32 dataid = 0;
    }
}
