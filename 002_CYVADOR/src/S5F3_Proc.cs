/*
 * Handles a received S5F3 by decoding the alarm ids and enable flag, applying the flag to each
 * alarm through M_AL.set_enabled, and answering with S5F4 carrying 0, or 1 when decoding or any
 * update fails.
 */
namespace CYVADOR
{
    using PRILAVEL_COM_LIB_HSMS;
    
    public class S5F3_Proc
    {
        public static int S5F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int end_status = 0;
            DSHMSG rsp_msg = new DSHMSG();
            int ret = 0;
            TAL_S5F3_INFO info = new TAL_S5F3_INFO();
            ret = class_S5F3.DecodeS5F3(ref smsg, ref info);
            if (ret < 0)
            {
                end_status = 1;
            }
            else
            {
                // Stops at the first failure, and alarms before it stay changed; e.g. ids 10, 20,
                // 30 with 20 failing leaves 10 updated and 30 untouched, and sends ack 1.
                for (int i = 0; i < info.count; i++)
                {
                    ret = EngAPI.M_AL.set_enabled(info.alid_list[i], info.enabled);
                    if (ret < 0)
                    {
                        end_status = 1;
                        break;
                    }
                }
            }
            class_S5F3.EncodeS5F4(ref rsp_msg, end_status);
            ret = EngAPI.SendResponse(ref rsp_msg, (uint)trid);
            return ret;
        }
    }
}
