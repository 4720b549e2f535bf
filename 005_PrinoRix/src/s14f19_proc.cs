/*
 * Answers S14F19 generic service requests with S14F20, and S14F21 completions with S14F22. Each
 * reply is built item by item, with the ack byte taken from formAckSet and an error list filled by
 * s3f35_proc.put_err_list. Neither handler reads the incoming message body.
 */
using System.Windows.Forms;

using CYVADOR; 				// Engine Lir

namespace PrinoRix
{
	class s14f19_proc
	{
		private static void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}
		//------------------------------------------------------------------
		//-----　S14F19: Generic Service Request           Received (EQ)
		//------------------------------------------------------------------
		public static void s14f19(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S14F19 : Generic Service Request  Received");
			CYVADOR.DSHMSG rmsg = new CYVADOR.DSHMSG();
			// The ack is cast to byte because it is sent as a single U1 item.
			byte ack = (byte)formAckSet.get_ack_data(formAckSet.ACK_S14F19);

			// S14F20: L,2 <L,0 (no service parameters)> <L,2 <SVCACK> <L,n errors>>
			HSMS_LIB.setup_DSHMSG(ref rmsg, 14, 20, 0, 128);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, System.IntPtr.Zero, 2);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, System.IntPtr.Zero, 0);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, System.IntPtr.Zero, 2);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_U1, ref ack, 1);
			// put_err_list receives the ack, so the error list contents depend on the configured
			// value.
			s3f35_proc.put_err_list(ref rmsg, ack);
			EngAPI.SendResponse(ref rmsg, trid);
		}
		//------------------------------------------------------------------
		//-----　S14F21: Generic Service Completion        Received (HOST)
		//------------------------------------------------------------------
		public static void s14f21(uint trid, ref CYVADOR.DSHMSG smsg)
		{
			OutLog("  S14F21 : Generic Service Completion  Received");
			CYVADOR.DSHMSG rmsg = new CYVADOR.DSHMSG();
			// This works the same way as S14F20 but with a flatter reply: one two-item list
			// holding DATAACK and the error list.
			byte ack = (byte)formAckSet.get_ack_data(formAckSet.ACK_S14F21);

			// S14F22: L,2 <DATAACK> <L,n errors>
			HSMS_LIB.setup_DSHMSG(ref rmsg, 14, 22, 0, 128);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, System.IntPtr.Zero, 2);
			HSMS.D_PutItem(ref rmsg, HSMS.ICODE_U1, ref ack, 1);
			s3f35_proc.put_err_list(ref rmsg, ack);
			EngAPI.SendResponse(ref rmsg, trid);
		}
	}
}
