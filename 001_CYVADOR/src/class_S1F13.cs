/*
 * Encodes and decodes the establish-communication request and its reply. The request is a list of
 * the model name and software revision. The reply is the ack byte followed by either that same
 * pair or an empty list, and the decoder accepts both forms. The encoders size their buffer as 32
 * bytes plus the two string lengths.
 */
namespace CYVADOR
{
	public class class_S1F13
	{

		static int BUFF_SIZE = 32;

		// establish comm. request MODELN(mdln 20 byte), SOFTREV(softrev 20 byte)
		public static int EncodeS1F13(ref DSHMSG smsg)
		{
			int rtn = 0;
			string mdln = EngAPI.get_mdln();
			int len1 = EngAPI.get_mdln_size();
			string softrev = EngAPI.get_softrev();
			int len2 = EngAPI.get_softrev_size();

            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 13, 1, BUFF_SIZE + len1 + len2);

            // OR-ing keeps the sign bit of any negative result, so one failed put makes rtn
            // negative even though the later puts still run.
            rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, mdln, len1);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, softrev, len2);
			if (rtn < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			// On success the OR of the put results is returned, which is not always 0.
			return rtn;
		}

		public static int EncodeS1F14(ref DSHMSG smsg, int ack)
		{
			int rtn = 0;
			string mdln = EngAPI.get_mdln();
			int len1 = EngAPI.get_mdln_size();
			string softrev = EngAPI.get_softrev();
			int len2 = EngAPI.get_softrev_size();
			
			HSMS_LIB.setup_DSHMSG(ref smsg, 1, 14, 0, BUFF_SIZE + len1 + len2);

            rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.BIN, ref ack, 1);
			rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, mdln, len1);
			rtn |= HSMS.D_PutItem(ref smsg, Data_format.STR, softrev, len2);
			if (rtn < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			return rtn;

		}

		public static int DecodeS1F13(ref DSHMSG smsg, ref string mdln, ref string softrev)
		{
			int rtn = 0;
			// Both outputs are reset first, so after a failure neither one holds the caller's
			// earlier value.
			mdln = softrev = "";
			// No D_InitItemGet call comes before this read, so the cursor must already be at the
			// start of the body.
			rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
			if (rtn >= 0)
			{
				rtn = HSMS.D_GetITEM_A(ref smsg, ref mdln);
				if (rtn >= 0)
				{
					rtn = HSMS.D_GetITEM_A(ref smsg, ref softrev);
				}
			}
			// Any non-negative result is folded to 0, and negative results are returned as they
			// are.
			if (rtn >= 0)
			{
				rtn = 0;
			}
			return rtn;
		}

		public static int DecodeS1F14(ref DSHMSG smsg, ref byte ack, ref string mdln, ref string softrev)
		{
			int rtn = 0;
			mdln = softrev = "";
			rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
			if (rtn >= 0)
			{
				rtn = HSMS.D_GetItem_B(ref smsg, Data_format.BIN, ref ack, 1);
				if (rtn >= 0)
				{
					rtn = HSMS.D_GetITEM_L(ref smsg);
					if (rtn == 0)
					{
						// 빈 메세지가 오면 에러가 아니다
					}
					else if (rtn == 2)
					{
						rtn = HSMS.D_GetITEM_A(ref smsg, ref mdln);
						if (rtn >= 0)
						{
							rtn = HSMS.D_GetITEM_A(ref smsg, ref softrev);
						}
					}
					else
					{
						// A nested list of any size other than 0 or 2 fails.
						rtn = -1;
					}
				}				
			}
			if (rtn >= 0)
			{
				rtn = 0;
			}
			return rtn;
		}
	}
}
