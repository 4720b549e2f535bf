/*
 * Answers a process job command request with S16F6. The request is decoded, its process job ID is
 * looked up in EngAPI.M_PRJ, and that result together with the acknowledge set in formAckSet
 * decides the acknowledge flag and any error entry. The reply goes out on the request's
 * transaction ID, and the working objects are released afterwards.
 */
using CYVADOR;

namespace PrinoRix
{
    class s16f5_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S16F5:  Process Job Command Request	             Received
        //------------------------------------------------------------------
        public static void s16f5(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F5 : PRJob Command Requeset");

            bool rack = false;
            DSHMSG rmsg = new DSHMSG();
            TPRJ_CMD_INFO cmd_info = new TPRJ_CMD_INFO();
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();
            TPRJ_INFO prj_info;
            string erred_prjid = "";
            int errcode = 1;
            int sts = 0;

            sts = class_S16F5.DecodeS16F5(ref smsg, ref cmd_info);//*** Decode S16F5 ***
            // A failed decode reports error code 1 with an empty job ID, because no ID was read.
            if (sts < 0)
            {
                rack = false;
                err_info.add_err(errcode, erred_prjid);
            }
            else
            {
                erred_prjid = cmd_info.prjid;
                prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(cmd_info.prjid);
                if (prj_info == null)
                {
                    rack = false;
                    errcode = 1;
                    err_info.add_err(errcode, erred_prjid);
                }
                else
                {
                    rack = true;
                }
            }

            // A found job keeps acka true only when the formAckSet value for S16F5 is nonzero. A
            // failed decode or lookup stays false whatever that value is.
            if (rack) rack = formAckSet.get_ack_data(formAckSet.ACK_S16F5) != 0;
            err_info.acka = rack;
            err_info.prjid = erred_prjid;

            class_S16F5.EncodeS16F6(ref rmsg, err_info);    //*** Encode S16F6 ***

            sts = EngAPI.SendResponse(ref rmsg, trid);

            cmd_info.clear();
            err_info.Dispose();
        }

    }
}
