/*
 * Answers a host's establish-communication request. If the GEM state is not yet COMMUNICATING, the
 * request is either refused with ack 1 or accepted. It is accepted only when the enable busy flag
 * is set and a callback is registered; then the engine is switched to COMMUNICATING and the
 * callback is called with 0. One of the two local encoders builds the reply, chosen by the request
 * length, and the reply is sent under the caller's transaction id.
 */
namespace CYVADOR
{
    public class S1F13_Proc
    {
        // RCD_COM_ES
        public static int S1F13_r_proc(ref DSHMSG smsg, int trid)
        {
            int rtn = 0;
            int ack01 = 0;      // 기본 0 으로 Reply

            DSHMSG rsp_msg = new DSHMSG();

            // TCP자동복구에서 S1F13/14 를 통해서 통신을 복구한다.
            int gem_state = EngAPI.get_GEM_comm_state();
            if (gem_state != (int)GEM_comm_state.COMMUNICATING)
            {
                // When the busy flag reads 0 or callback_x is null, the reply carries ack 1. The
                // null check also keeps the call below from throwing.
                if (class_EnableComm.get_enable_busy_flag() == 0 || class_EnableComm.callback_x == null)
                {
                    ack01 = 1;
                }
                else
                {
                    // The engine state is set before the callback runs, so the engine already
                    // reports COMMUNICATING while the callback executes.
                    EngAPI.set_engine_comm_state((int)GEM_comm_state.COMMUNICATING);
                    class_EnableComm.callback_x(0, class_EnableComm.upara_x);
                }
            }

            // Encoded after ack01 is settled, so a refusal reaches the reply. A body shorter than
            // 13 bytes gets the reply with model name and revision; a longer one an empty list.
            if (smsg.length < 13)
            {
                rtn = EncodeS1F14_EQ(ref rsp_msg, ack01);
            }
            else
            {
                rtn = EncodeS1F14_HOST(ref rsp_msg, ack01);
            }

            // S1F14(확립요구응답) 송신
            rtn = EngAPI.SendResponse(ref rsp_msg, (uint)trid);

            return rtn;
        }

		static int BUFF_SIZE = 256;

		/// <summary>
		/// Builds a list of two: the ack as one binary byte, then a nested list of the model name
		/// and the software revision. Each string is written with the length EngAPI reports for it.
		/// </summary>
		public static int EncodeS1F14_EQ(ref DSHMSG smsg, int ack01)
		{
			int rtn = 0;
			string mdln = EngAPI.get_mdln();
			int len1 = EngAPI.get_mdln_size();
			string softrev = EngAPI.get_softrev();
			int len2 = EngAPI.get_softrev_size();

            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 14, 0, BUFF_SIZE);

            // The put results are OR-ed together. A negative result keeps its sign bit, so one
            // failure leaves rtn negative, but every later put still runs.
            rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, (int)Data_format.BIN, ref ack01, 1);
			rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, (int)Data_format.STR, mdln, len1);
			rtn |= HSMS.D_PutItem(ref smsg, (int)Data_format.STR, softrev, len2);
			return rtn;
		}

		/// <summary>
		/// Builds the same ack byte as EncodeS1F14_EQ, but follows it with an empty list instead of
		/// the model and revision pair.
		/// </summary>
		public static int EncodeS1F14_HOST(ref DSHMSG smsg, int ack01)
		{
			int rtn = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 14, 0, BUFF_SIZE);

            rtn |= HSMS.D_PutITEM_L(ref smsg, 2);
			rtn |= HSMS.D_PutItem(ref smsg, (int)Data_format.BIN, ref ack01, 1);
			rtn |= HSMS.D_PutITEM_L(ref smsg, 0);
			return rtn;
		}
	}
}
