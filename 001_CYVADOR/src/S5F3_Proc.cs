namespace CYVADOR
{
    public class S5F3_Proc
    {
        public static int S5F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = 0;          //assume no error
            DSHMSG send_msg = new DSHMSG();
            int ret = 0;

            TAL_S5F3_INFO info = new TAL_S5F3_INFO();
            ret = class_S5F3.DecodeS5F3(ref smsg, ref info);
            if (ret < 0)
                error = 1;
            else
            {        //A2.2000.0105 - size limit set in TAL_S5F3_INFO
                for (int i = 0; i < info.count; ++i)
                {
                    ret = EngAPI.M_AL.set_enabled(info.alid_list[i], info.enabled);
                    //A2.4.5 - check alarm
                    if (ret < 0)
                    {
                        error = 1;
                        break;
                    }
                }
            }//end else if (ret < 0) Then
            //--- create reponse message and check action ---
            class_S5F3.EncodeS5F4(ref send_msg, error);
            ret = EngAPI.SendResponse(ref send_msg, (uint)trid);
            return ret;
        }//end function
    }//end S5F3_Proc
}
