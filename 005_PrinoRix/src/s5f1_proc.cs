/*
 * Receives an alarm report. A decoded alarm is displayed, and when the monitor form is open its
 * text is sent to that window. S5F2 is sent only if the sender asked for a reply.
 */
using System;
using System.Collections.Generic;
using CYVADOR;

namespace PrinoRix
{
    class s5f1_proc
    {
        private const int WM_DSH_USER_NEW_ALARM = 3016;

        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //------------------------------------------------------------------
        //-----　S5F1: Alarm Report Send              	Received
        //------------------------------------------------------------------
        public static void s5f1(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S5F1 : Alarm Report");

            int aack = 0;
            DSHMSG rmsg = new DSHMSG();

            int sts;
            TAL_INFO al_info = new TAL_INFO();
            int alarm_number = 0;
            sts = class_S5F1.DecodeS5F1(ref smsg, ref al_info,ref alarm_number);
            if (sts < 0)
            {
                aack = 1;
            }
            else
            {
                disp_alarm.disp_S5F1(al_info, alarm_number);
                if (class_wp_ope.f_monitor != null)     //Disp WP Monitor List
                {
                    IntPtr hMonitor = class_wp_ope.h_monitor;
                    // The alarm text is copied to an ANSI buffer in unmanaged memory. SendMessage
                    // returns only after the window has handled the message, so the buffer can be
                    // freed right after the call.
                    IntPtr ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(al_info.altx);
                    WinAPI.SendMessage(hMonitor, WM_DSH_USER_NEW_ALARM, ptr, (IntPtr)0);
                    System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
                }
            }
            al_info.clear();
            // A nonzero wbit means a reply is expected. Otherwise nothing is sent, even when
            // decoding failed.
            if (smsg.wbit != 0)
            {
                class_S5F1.EncodeS5F2(ref rmsg, aack);	        //*** Encode S5F2 ***
                EngAPI.SendResponse(ref rmsg, trid);
            }
            al_info.Dispose();
        }

    }
}
