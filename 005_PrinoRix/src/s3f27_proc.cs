/*
 * Answers a port access change with S3F28, built from the decode status and the formAckSet
 * acknowledge; the request itself is not applied.
 */
using CYVADOR;

namespace PrinoRix
{
    class s3f27_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S3F27: Port  Access Change           	Received
        //------------------------------------------------------------------
        public static void s3f27(uint trid, ref DSHMSG smsg)
        {
            OutLog(" S3F27 : Port  Access Change  Received");
            int aack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TACCESS_INFO access_info = new TACCESS_INFO();
            TACCESS_ERR_INFO access_err_info = new TACCESS_ERR_INFO();
            string error_obj = "";

            // err_lcd is the first value of each error entry: 0 when decoding failed, and 1 once
            // the request decoded.
            int err_lcd = 0;

            sts = class_S3F27.DecodeS3F27(ref smsg, ref access_info);
            if (sts < 0)
            {
                aack = 1;
                access_err_info.caack = aack;
                error_obj = "Decode error";
            }
            else
            {
                // This is set before the acknowledge is read, so a formAckSet refusal reports 1
                // here while a decode failure reports 0.
                err_lcd = 1;
                //**** TEST Intensional Error *****
                aack = formAckSet.get_ack_data(formAckSet.ACK_S3F27);
                if (aack != 0)
                {
                    error_obj = "Intentional error";
                }
            }

            if (aack != 0)
            {
                access_err_info.caack = aack;
                for (int i = 0; i < 1; i++)
                {
                    // The single entry holds err_lcd, error code 3 and the text naming the
                    // failure.
                    access_err_info.add_err(err_lcd, i + 3, error_obj);
                }
                       
            }
            class_S3F27.EncodeS3F28(ref rmsg, access_err_info);

            sts = EngAPI.SendResponse(ref rmsg, trid);

            // The decoded request and the error info are cleared rather than disposed, after the
            // reply has been encoded and sent.
            access_info.clear();
            access_err_info.clear();   
         }
    }
}
