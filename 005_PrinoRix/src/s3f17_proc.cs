/*
 * Answers a carrier action request with S3F18. Decoding and the formAckSet value decide the
 * acknowledge, and a refusal adds one error entry. After the reply is sent, an accepted request
 * goes to DshWpInfo as an S3F17 message when wp_load is set and its load state is
 * STATE_JOB_EXECUTION or STATE_JOB_PAUSED. With no wp_load, the request is displayed instead.
 */
using System;
using CYVADOR;

namespace PrinoRix
{
    class s3f17_proc
    {
        /// <summary>
        /// These are the load states from DshWpInfo.get_load_state in which an accepted carrier
        /// action is forwarded; in any other state nothing is forwarded.
        /// </summary>
        private const int STATE_JOB_EXECUTION = 4;
        private const int STATE_JOB_PAUSED = 8;

        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S3F17: Carrier Action Send          	Received
        //------------------------------------------------------------------
        public static void s3f17(uint trid, ref DSHMSG smsg)
        {
            int aack = 0;
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;
            TCACT_INFO cact_info = new TCACT_INFO();
            TCACT_ERR_INFO cact_err_info = new TCACT_ERR_INFO();
            string error_obj = "";
            
            sts = class_S3F17.DecodeS3F17(ref smsg, ref cact_info);
            if (sts < 0)
            {
                aack = 1;
                cact_err_info.caack = aack;
                error_obj = "Decode error";
            }
            else
            {
                //**** TEST Intensional Error *****
                aack = formAckSet.get_ack_data(formAckSet.ACK_S3F17);
                if (aack != 0)
                {
                    error_obj = "Intentional error";
                }
            }

            if (aack != 0)
            {
                cact_err_info.caack = aack;
                // The loop runs once and adds error code 3, with "Decode error" or "Intentional
                // error" as its text.
                for (int i = 0;i<1;i++)
                {
                    cact_err_info.add_err(i + 3, error_obj);
                }
            }

            class_S3F17.EncodeS3F18(ref rmsg, cact_err_info);
            sts = EngAPI.SendResponse(ref rmsg, trid);

            // This happens after SendResponse, so the reply leaves before the request is passed on
            // or displayed.
            if (aack == 0)
            {               
                if (DshWpInfo.wp_load != null)
                {
                    int w_state = DshWpInfo.get_load_state();
                    if (w_state == STATE_JOB_EXECUTION || w_state == STATE_JOB_PAUSED)
                    {
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_MSG_S3F17, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }
                else
                {
                    disp_car_act_info.disp_class_CARdAction(cact_info);
                }
            }
            cact_info.Dispose();
            cact_err_info.Dispose();
        }

    }
}
