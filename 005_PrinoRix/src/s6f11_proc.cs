/*
 * Handles event reports. A decoded event is either displayed in full or looked up by CEID in
 * EngAPI.M_CE and logged by name, depending on the main form's display mode. CEID 2 also sends
 * S2F31 with the current time. S6F12 is returned when a reply is requested, and the event is then
 * passed to CE_proc, whose nonzero result is forwarded through DshWpInfo. S6F13 reports are only
 * acknowledged.
 */
using System;
using CYVADOR;
using System.Windows.Forms;

namespace PrinoRix
{
    class s6f11_proc
    {
        private const int SHIFT_CE = 1;

        static formMain fm;

        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S6F11:Event Report Send          	Received
        //------------------------------------------------------------------
        public static void s6f11(uint trid, ref DSHMSG smsg)
        {
            int sts = 0;
            fm = formMain.fm;
            int ack = 0;
            DSHMSG rmsg = new DSHMSG();
            TCE_CONTENT ce = new TCE_CONTENT();
            TCE_INFO ceinfo = new TCE_INFO();

            sts = class_S6F11.DecodeS6F11(ref smsg, ref ce);
            
            if (sts == 0)
            {
                // In SHIFT_CE mode the event is displayed and no CEID lookup is done, so an
                // unknown CEID is not refused.
                if(formMain.fm.get_ce_disp_mode() == SHIFT_CE)
                {
                    disp_ce_info.disp_TCE_CONTENT(ce);
                }
                else
                {
                    sts = EngAPI.M_CE.get(ce.ceid, ref ceinfo);
                    if (sts < 0)
                    {
                        ack = 1;
                    }
                    else
                    {
                        OutLog("S6F11 received ceid=" + ce.ceid.ToString() + " name = " + ceinfo.name);
                    }
                }
            }

            // Any nonzero status, whether from a decode failure or a failed CEID lookup, sets the
            // acknowledge to 1.
            if (sts != 0)
            {
                OutLog("  !! S6F11 decode error");
                ack = 1;
            }
            if (ce.ceid == 2)
            {
                send_s2f31();
            }
            if (smsg.wbit != 0)
            {
                sts = class_S6F11.EncodeS6F12(ref rmsg, ack);  	//*** Encode S6F12 ***
                sts = EngAPI.SendResponse(ref rmsg, trid);
            }

            // CE_proc runs after the reply has been sent, and it runs even when decoding or the
            // CEID lookup failed.
            int wp_msg =  CE_proc.S6F11_Process(ref ce);
            if(wp_msg != 0)
            {
                DshWpInfo.send_wp_msg(wp_msg,DshWpInfo.REQ_MSG_S6F11,0,0,IntPtr.Zero,IntPtr.Zero);
            }
            ce.Dispose();
            ceinfo.Dispose();
        }

        //------------------------------------------------------------------
        //-----　S6F13:Annotated Event Report Send   Received
        //------------------------------------------------------------------
        public static void s6f13(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S6F13 : Annotated Event Report  Received");
            // Without wbit no reply is built. When wbit is set, S6F14 carries ACKC6 0 as a single
            // binary byte.
            if (smsg.wbit == 0) return;
            DSHMSG rmsg = new DSHMSG();
            byte ack = 0;
            HSMS_LIB.setup_DSHMSG(ref rmsg, 6, 14, 0, 16);
            HSMS.D_PutItem(ref rmsg, HSMS.ICODE_B, ref ack, 1);       // S6F14 <ACKC6>
            EngAPI.SendResponse(ref rmsg, trid);
        }

        private static void send_s2f31()
        {
            DateTime dt = System.DateTime.Now;
            // Milliseconds become two-digit hundredths: 457 ms gives "45" and 5 ms gives "00".
            // Those digits join the format string as literals, which yields a 16-character time
            // string.
            string ms0 = (dt.Millisecond / 10).ToString("d2");
            string strtoday = dt.ToString("yyyyMMddHHmmss" + ms0);

            // Set the TOD (date and time)
            CYVADOR.class_SendS2F31 cs2f31 = new CYVADOR.class_SendS2F31();
            cs2f31.SendS2F31(strtoday, cback_s2f31, 231);
        }

        /// <summary>
        /// The delegate is held in a static field so that the instance handed to SendS2F31 stays
        /// referenced after send_s2f31 returns.
        /// </summary>
        static CYVADOR.class_CALLBACK.callback_S2F32 cback_s2f31 = new CYVADOR.class_CALLBACK.callback_S2F32(callback_s2f31);
        private static int callback_s2f31(int end_status, int tiack, uint upara)
        {
            DshLog.log("  ! SendS2F31Callback() end_status = " + end_status.ToString() + "\r\n");
            DshLog.log("    tiack = " + tiack.ToString() + "\r\n");
               
            return 0;
        }
    }
}
