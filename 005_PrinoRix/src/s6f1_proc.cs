/*
 * Receives trace data. A decoded report is displayed, and S6F2 is always sent, with acknowledge 1
 * only when decoding fails.
 */
using CYVADOR;

namespace PrinoRix
{
    public class s6f1_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S6F1:TraceData Received
        //------------------------------------------------------------------
        public static void s6f1(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S6F1 : Trace Data");
            TTRACE_DATA wafer = new TTRACE_DATA();			//*** S6F1 Parameter ***
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            // trinfo receives the decoded data. It is cleared before the reply and disposed after
            // it, since S6F2 carries only the acknowledge.
            TTRACE_DATA trinfo = new TTRACE_DATA();
            
            sts = class_S6F1.DecodeS6F1(ref smsg, ref trinfo);		//*** Decode S6F1 ***
            if (sts < 0)
            {
                // Trace data that fails to decode is not displayed, but the reply still goes out
                // on trid.
                ack = 1;
            }
            else
            {
                disp_trace_info.disp_TTRACE_DATA(trinfo);
            }
            trinfo.clear();

            sts = class_S6F1.EncodeS6F2(ref rmsg, ack);				//*** Encode S6F2 ***
            sts = EngAPI.SendResponse(ref rmsg, trid);
            trinfo.Dispose();
            wafer.Dispose();
        }

    }
}
