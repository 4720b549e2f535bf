/*
 * Answers a formatted process program request. The fppid is decoded and the program is looked up
 * in EngAPI.M_FPP. S7F26 carries that program, or, when it can't be found, an empty program naming
 * only the requested fppid.
 */
using CYVADOR;

namespace PrinoRix
{
    class s7f25_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        //------------------------------------------------------------------
        //-----　S7F25: Formatted Process Program Send          	Received
        //------------------------------------------------------------------
        public static void s7f25(uint trid, ref DSHMSG smsg)
        {
            OutLog(" S7F25 : Formatted Process Program Rcvd ");
            DSHMSG rmsg = new DSHMSG();
            int sts = 0;

            string fppid = "";
            TFPP_INFO fpp_info = new TFPP_INFO();

            sts = class_S7F25.DecodeS7F25(ref smsg, ref fppid);
            if (sts == 0)
            {
                OutLog("----- S7F25 Information -----");
                OutLog("    fppid   = " + fppid);
                sts = EngAPI.M_FPP.get(fppid, ref fpp_info);
                if (sts < 0)
                {
                    // The object that the failed get wrote into is discarded, so the reply is
                    // built from a fresh one.
                    fpp_info.Dispose();
                    fpp_info = new TFPP_INFO();
                    sts = -1;
                }
            }
            if (sts < 0)
            {
                // On a decode or lookup failure the reply keeps the fppid, with blank mdln and
                // softrev and no ccode entries. After a decode failure the fppid is still "".
                fpp_info.fppid = fppid;
                fpp_info.mdln = "";
                fpp_info.softrev = "";
                fpp_info.ccode_count = 0;
            }
            //*** Encode S7F26 ***
            class_S7F25.EncodeS7F26(ref rmsg, fpp_info);
            EngAPI.SendResponse(ref rmsg, trid);

            fpp_info.Dispose();
        }
    }
}
