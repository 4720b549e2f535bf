/*
 * Stores a received process program under its ppid in EngAPI.M_PP and answers with S7F4 carrying
 * the result; the arrival is logged through EngAPI.OutLog.
 */
using CYVADOR;
namespace PrinoRix
{
    class s7f3_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S7F3: Process Program Send          	Received
        //------------------------------------------------------------------
        public static void s7f3(uint trid, ref DSHMSG smsg)
        {
            EngAPI.OutLog("received S7F3 : Process Program Send");
            int eack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TPP_INFO pp_info = new TPP_INFO();
            
            sts = class_S7F3.DecodeS7F3(ref smsg, ref pp_info); 			//*** Decode S7F3 ***
            // A decode failure skips both the display and the store.
            if (sts < 0)
            {
                eack = 1;
            }
            else
            { 
                disp_pp_info.disp_class_PP(pp_info);
                // A failed store gives 1. Only a program that was stored takes the formAckSet
                // value, so a nonzero setting can refuse a program that is already held in M_PP.
                sts = EngAPI.M_PP.set(pp_info.ppid, pp_info);
                if (sts < 0) eack = 1;
                if (eack == 0) eack = formAckSet.get_ack_data(formAckSet.ACK_S7F3); //** intentionary error
                if (eack != 0)
                {
                    OutLog(" Intentionary error ack send");
                }
            }
            class_S7F3.EncodeS7F4(ref rmsg, eack);
            EngAPI.SendResponse(ref rmsg, trid);

            pp_info.Dispose();
        }
    }
}
