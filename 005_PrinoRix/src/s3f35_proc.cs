using System;
using CYVADOR;

namespace PrinoRix
{
    class s3f35_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S3F35: Reticle Transfer Job Request       Received
        //------------------------------------------------------------------
        public static void s3f35(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S3F35 : Reticle Transfer Job Request  Received");
            DSHMSG rmsg = new DSHMSG();
            //**** TEST Intensional Error *****
            byte ack = (byte)formAckSet.get_ack_data(formAckSet.ACK_S3F35);

            // S3F36: L,2 <RPMACK> <L,n <L,2 ERRCODE ERRTEXT>>, one error entry (code 3) when refused
            HSMS_LIB.setup_DSHMSG(ref rmsg, 3, 36, 0, 128);
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, IntPtr.Zero, 2);
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_U1, ref ack, 1);
            put_err_list(ref rmsg, ack);
            EngAPI.SendResponse(ref rmsg, trid);
        }

        /// <summary>
        /// Error list of an acknowledge: empty for 0, otherwise one entry (ERRCODE 3, "Intentional
        /// error"), as the S3F24/S3F26/S3F28 replies carry it.
        /// </summary>
        public static void put_err_list(ref DSHMSG rmsg, byte ack)
        {
            uint errcode = 3;
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, IntPtr.Zero, ack == 0 ? 0 : 1);
            if (ack == 0) return;
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_L, IntPtr.Zero, 2);
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_U4, ref errcode, 1);
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_A, "Intentional error", 17);
        }
    }
}
