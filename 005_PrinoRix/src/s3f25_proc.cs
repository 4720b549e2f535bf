/*
 * Answers a port action request with S3F26, built only from the decode status and the acknowledge
 * set in formAckSet. The decoded port data is released without being used.
 */
using System;
using CYVADOR;

namespace PrinoRix
{
    class s3f25_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S3F25: Port  Action Send          	Received
        //------------------------------------------------------------------
        public static void s3f25(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S3F25 : Port  Action  Received");
            int aack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0; 

            TPORT_INFO port_info = new TPORT_INFO();
            TCACT_ERR_INFO cact_err_info = new TCACT_ERR_INFO();
            string error_obj = "";

            sts = class_S3F25.DecodeS3F25(ref smsg, ref port_info);   
            if (sts < 0)
            {
                // A decode failure always yields acknowledge 1 whatever formAckSet holds, because
                // that value is read only for a request that decoded.
                aack = 1;
                cact_err_info.caack = aack;
                error_obj = "Decode error";
            }
            else
            {
                //**** TEST Intensional Error *****
                aack = formAckSet.get_ack_data(formAckSet.ACK_S3F25);
                if (aack != 0)
                {
                    error_obj = "Intentional error";
                }
            }

            if (aack != 0)
            {
                cact_err_info.caack = aack;
                // One error entry with code 3 is added, carrying "Decode error" or "Intentional
                // error". An acknowledge of 0 adds no entry.
                for (int i = 0; i < 1; i++)
                {
                    cact_err_info.add_err(i + 3, error_obj);
                }
            }
            // The reply is encoded and sent before cact_err_info is disposed, because EncodeS3F26
            // reads from it.
            class_S3F25.EncodeS3F26(ref rmsg, cact_err_info);       //*** ENCODES S3F26 ***
            sts = EngAPI.SendResponse(ref rmsg, trid);

            port_info.Dispose();
            cact_err_info.Dispose();
        }
    }
}
