/*
 * Answers an incoming S5F1 alarm report. The message is decoded by class_S5F1.DecodeS5F1, and an
 * S5F2 reply is sent whose single ack value is 0 when decoding succeeded and 1 when it failed.
 */
namespace CYVADOR
{
    public class S5F1_Proc
    {
        public static int S5F1_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = 0;                      //assume no error
            DSHMSG send_msg = new DSHMSG();
            int ret = 0;

            TAL_INFO alinfo = new TAL_INFO();
            alinfo = new TAL_INFO();
            int on_off = 0;
            ret = class_S5F1.DecodeS5F1(ref smsg, ref alinfo, ref on_off);
            if (ret < 0)
                error = 1;

            alinfo.clear();
            //--- create reponse message and check action ---
            class_S5F1.EncodeS5F2(ref send_msg, error);
            // The value returned to the caller is SendResponse's result, not the decode result.
            ret = EngAPI.SendResponse(ref send_msg, (uint)trid);

            alinfo.Dispose();
            return ret;
        }//end function
    }//end S5F1_Proc
}
