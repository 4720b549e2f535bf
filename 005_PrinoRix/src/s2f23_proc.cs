/*
 * Decodes a trace definition, stores it in EngAPI.M_TRACE under its trace ID and enables it, then
 * replies with S2F24 carrying the acknowledge from formAckSet.
 */
using CYVADOR;

namespace PrinoRix
{
    class s2f23_proc
    {
        public static void s2f23(uint trid, ref DSHMSG smsg)
        {
            DshLog.log(" S2F23 : Trace Condition Received***\n");

            int sts = 0;
            int ack = formAckSet.get_ack_data(formAckSet.ACK_S2F23);
            DSHMSG rmsg = new DSHMSG();
            TTRACE_INFO tr_info = new TTRACE_INFO();

            sts = class_S2F23.DecodeS2F23(ref smsg, ref tr_info);
            if (sts == 0)
            {
                sts = EngAPI.M_TRACE.set(tr_info.trid, tr_info);
                if (sts == 0)
                {
                    sts = EngAPI.M_TRACE.enable(tr_info.trid);
                }
            }

            // A negative status from the decode, the store or the enable step replaces that
            // acknowledge with 1.
            if (sts < 0) ack = 1;
            class_S2F23.EncodeS2F24(ref rmsg, ack);
            sts = EngAPI.SendResponse(ref rmsg, trid);
            tr_info.clear();
        }

    }
}
