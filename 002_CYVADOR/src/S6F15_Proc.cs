/*
 * Answers an S6F15 event report request with an S6F16 for the decoded CEID; EncodeS6F16 falls back
 * to an empty report when the event can't be encoded.
 */
namespace CYVADOR
{
    using PRILAVEL_COM_LIB_HSMS;
    
    public class S6F15_Proc
    {
        public static int S6F15_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG new_smsg = new DSHMSG();
            int ret = 0;
            uint ceid = 0;
            ret = class_S6F15.DecodeS6F15(ref smsg, ref ceid);
            class_S6F15.EncodeS6F16(ref new_smsg, ceid);
            ret = EngAPI.SendResponse(ref new_smsg, (uint)trid);
            return ret;
        }
    }
}
