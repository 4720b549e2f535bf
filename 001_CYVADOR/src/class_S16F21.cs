/*
 * Encodes and decodes the free job space exchange. The reply is a single U2 item giving the number
 * of free job slots, and the request has no body.
 */
namespace CYVADOR
{
	public class class_S16F21
	{
		static int BUFF_SIZE = 10;

		// MF_TPRJ_SUPP
		public static int EncodeS16F22(ref DSHMSG smsg)
		{
			int prj_space = 0;
			int max_count = EngAPI.M_PRJ.max_count;		// Prmary MAX_PRJ_COUNT
			int curr_count = EngAPI.M_PRJ.id_count;
			// Free space is max_count minus id_count; for example, 10 slots with 7 ids registered
			// gives 3.
			prj_space = max_count - curr_count;
			HSMS_LIB.setup_DSHMSG(ref smsg, 16, 22, 0, BUFF_SIZE);

			HSMS.D_PutItem(ref smsg, Data_format.U2, ref prj_space, 1);

			return 0;
		}

		public static int EncodeS16F21(ref DSHMSG smsg)
		{
			// This local zero shadows the class BUFF_SIZE, because the request carries no body.
			int BUFF_SIZE = 0;
			HSMS_LIB.setup_DSHMSG(ref smsg, 16, 21, 1, BUFF_SIZE);
			return 0;
		}

		public static int DecodeS16F22(ref DSHMSG smsg, ref int prj_space)
		{
			prj_space = 0;
			HSMS.D_InitItemGet(ref smsg);

			int rtn = HSMS.D_GetItem(ref smsg, Data_format.U2, ref prj_space, 1);
			if (rtn < 0)
			{
				return -1;
			}
			else
			{
				return 0;
			}
		}
	}
}
