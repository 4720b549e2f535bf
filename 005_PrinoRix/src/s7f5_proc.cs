/*
 * Answers an S7F5 process program request with an S7F6 reply. The ppid is decoded from the
 * incoming message, and a reply holding that ppid and a body is encoded and sent back under the
 * same transaction id. The decoded program object is then disposed. While DEBUG is true, the body
 * is a generated test string instead of the stored program.
 */
using System;


namespace PrinoRix
{
    class s7f5_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        //
        // s7f5 handler
        //
        private static bool DEBUG = true;
        /// <summary>
        /// The DEBUG body gets one "1" per loop pass, so it is 10000 characters long.
        /// </summary>
        private static int BULK_S7F6_TEST = 10000;

        public static void s7f5(UInt32 trid, ref CYVADOR.DSHMSG smsg)
        {
            OutLog(" S7F5 : Process Program Rcvd ");

            /* decoding */
            CYVADOR.TPP_INFO pp = new CYVADOR.TPP_INFO();
            // Empty strings here let the reply still carry a body string when the decode or the
            // lookup finds nothing.
            pp.ppid = "";
            pp.ppbody = "";

            // cc is the decode result; only the non-DEBUG branch looks at it, and only 0 counts as
            // success.
            int cc = CYVADOR.class_S7F5.DecodeS7F5(ref smsg, ref pp.ppid);

            if (DEBUG)
            {
                CYVADOR.TPP_INFO prog = new CYVADOR.TPP_INFO();
                prog.ppid = pp.ppid;
                prog.ppbody = "";

                for (int i = 0; i < BULK_S7F6_TEST; i++)
                {
                    prog.ppbody += "1";
                }

                CYVADOR.DSHMSG tmsg = new CYVADOR.DSHMSG();
                /* encode S7F6 */
                CYVADOR.class_S7F5.EncodeS7F6(ref tmsg, prog);
                /* send S7F5 Reply */
                CYVADOR.EngAPI.SendResponse(ref tmsg, trid);
                /* free	 */
                pp.Dispose();
            }
            else
            {
                CYVADOR.TPP_INFO pp_find = new CYVADOR.TPP_INFO(pp.ppid);

                // Only a decode result of 0 copies the found body; otherwise the S7F6 goes out
                // with the empty body, so the host still gets a reply.
                if ((cc == 0) && (pp_find != null))
                {
                    pp.ppbody = pp_find.ppbody;

                    OutLog("----- S7F5 Information -----");
                    OutLog("    ppid   = " + pp.ppid);
                }
                else
                {
                    OutLog("  decode_S7F5() error || ppid not exists");
                }

                CYVADOR.DSHMSG tmsg = new CYVADOR.DSHMSG();
                /* encode S7F6 */
                CYVADOR.class_S7F5.EncodeS7F6(ref tmsg, pp);
                /* send S7F5 Reply */
                CYVADOR.EngAPI.SendResponse(ref tmsg, trid);
                /* free	 */
                pp.Dispose();
            }

            return;
        }
    }
}
