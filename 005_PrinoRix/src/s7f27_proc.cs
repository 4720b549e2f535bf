/*
 * Receives a process program send carrying a TPP_PVS_LIST. The decoded list is displayed and
 * nothing is stored, and S7F28 acknowledges with 0, or with 1 after a decode failure.
 */
using CYVADOR;

namespace PrinoRix
{
    class s7f27_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S7F27: Process Program Send  
        //------------------------------------------------------------------
        public static void s7f27(uint trid, ref DSHMSG smsg)
        {
            OutLog(" S7F27 : Process Program Send ");
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TPP_PVS_LIST pvs = new TPP_PVS_LIST();
           
            sts = class_S7F27.DecodeS7F27(ref smsg, ref pvs);	//*** Decode S7F27 ***
            if (sts < 0)
            {
                OutLog(" S7F27 decode error");
                ack = 1;
            }
            else
            {
                disp_pp_info.disp_TPP_PVS_LIST(pvs);
            }

            // The reply goes out whether or not decoding worked, and pvs is disposed only after it
            // is sent.
            sts = class_S7F27.EncodeS7F28(ref rmsg, ack);       //*** Encode S7F28 ***  
            EngAPI.SendResponse(ref rmsg, trid);
            pvs.Dispose();
        }
    }
}
