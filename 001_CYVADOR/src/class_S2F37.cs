/*
 * Encodes and decodes S2F37 enable/disable event report messages, L,2 <BOOLEAN CEED> L,n {
 * <CEID>... }, and the one-byte S2F38 acknowledgement. Decoding stores the flag and the CEIDs in a
 * TEDER_INFO, and encoding writes them back in the same order. Any failed step gives -1.
 */
using System;


/// <summary>
///  S2F38, S2F37 Enable/Disable Event Report data encode, decode
///  송수신 버퍼 사이즈 고정은 application에서 처리
/// </summary>

namespace CYVADOR {
    public class class_S2F37
    {
		public static void set_S2F37_MSG_size(int buff_size)
		{
			BUFF_SIZE = buff_size;
		}

        /// <summary>
        /// Unlike the other decoders, info is used as passed and must not be null. The flag is
        /// stored before the CEID list is read, so a later failure still leaves info.ceed set.
        /// id_list is always allocated once the list header is read, as an empty array when n is 0,
        /// which S2F37_r_proc treats as applying to every event.
        /// </summary>
        public static int DecodeS2F37(ref DSHMSG smsg, ref TEDER_INFO info)
        {
            int rsp = 0;
			bool ceed = false;

            HSMS.D_InitItemGet(ref smsg);
			rsp = HSMS.D_GetITEM_LX(ref smsg,2);
			if (rsp >= 0)
			{
				rsp = HSMS.D_GetItem(ref smsg,HSMS.ICODE_BOOLEAN , ref ceed, 1);          
				if (rsp >= 0)
				{
					info.ceed = ceed;
					rsp = HSMS.D_GetITEM_L(ref smsg);
					if (rsp >= 0)
					{
						info.count = rsp;
						if (rsp >= 0)
						{
							//2F37에서 allocate
							info.id_list = new UInt32[rsp];
							for (int i = 0; i < info.count; i++)
							{
								rsp = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.id_list[i],1);
								if (rsp < 0)	break;
							}
						}
					}
				}
			}
			if (rsp < 0)	return -1;

			return 0;
		}

        public static int EncodeS2F38(ref DSHMSG smsg, int erack)
        {
            // The reply uses a fixed 16-byte buffer, not BUFF_SIZE.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 38, 0, 16);

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref erack,1);

            return 0;
        }

        public static int EncodeS2F37(ref DSHMSG smsg, TEDER_INFO info)
        {
            int rsp = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 37, 1, BUFF_SIZE);

            int ce_format = HSMS_LIB.get_CEID_format();

            rsp = HSMS.D_PutITEM_L(ref smsg, 2);
            if (rsp >= 0)
            {                
				rsp = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN,ref info.ceed,1);          
                if (rsp >= 0) 
				{
					rsp = HSMS.D_PutITEM_L(ref smsg,info.count);
					if (rsp >= 0) 
					{
						for (int i = 0; i < info.count; i++) 
						{
							rsp = HSMS.D_PutItem(ref smsg, ce_format, ref info.id_list[i],1);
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

		public static int DecodeS2F38(ref DSHMSG smsg, ref int ack)
        {
            Int32 rsp = 0;

            HSMS.D_InitItemGet(ref smsg);
			rsp = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B,ref ack,1);
			if (rsp < 0) return -1;
			return 0;
		}

		private static int BUFF_SIZE = 8192;
    }
}
