/*
 * Answers an S7F25 request for a formatted process program with S7F26. If the id cannot be decoded
 * or M_FPP.get fails, a reply still goes out, carrying the requested id, an empty model and
 * revision, and no command codes. info is disposed once the reply has been sent.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F25_Proc
    {
        public static int S7F25_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG ret_smsg = new DSHMSG();
            int func = 0;
            string ppid = "";
            TFPP_INFO info = new TFPP_INFO();

            func = class_S7F25.DecodeS7F25(ref smsg, ref ppid);
            if (func == 0)
            {
                func = EngAPI.M_FPP.get(ppid, ref info);
                if (func < 0)
                {
                    info = new TFPP_INFO();
                    func = -1;
                }
            }

            if (func < 0)
            {
                info.fppid = ppid;
                info.mdln = "";
                info.softrev = "";
                info.ccode_count = 0;
            }

            class_S7F25.EncodeS7F26(ref ret_smsg, info);
            func = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            info.Dispose();
            
            return func;
        }

    }

}
