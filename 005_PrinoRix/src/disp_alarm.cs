/*
 * Writes alarm data to DshLog as indented text lines, either for one alarm together with its
 * on/off value or for a whole alarm list.
 */
namespace PrinoRix
{
    using CYVADOR;

    class disp_alarm
    {
        /// <summary>
        /// Adds a newline, so each call produces one log line.
        /// </summary>
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_S5F1(TAL_INFO info, int on_off)
        {
            OutLog("----- DshAlarm Class Information -----");
            OutLog("    alid  = " + info.alid.ToString() + "  " + info.name);
            OutLog("    on_off= " + on_off.ToString());
            // alcd is formatted as hex with at least two digits, so 5 is logged as "0x05".
            OutLog("    alcd  = 0x" + info.alcd.ToString("x2"));
            OutLog("    altx  = " + info.altx);
            OutLog("");
        }
        public static void disp_DshAlarmList(TAL_S5F6_LIST info)
        {
            OutLog("----- DshAlarmList Class Information -----");
            OutLog("    count  = " + info.count.ToString());
            // Loops up to info.count, which expects info.list to hold at least that many entries.
            for (int i = 0; i <info.count; i++)
            {
                OutLog("      " + i.ToString() + ". alcd = 0x" + info.list[i].alcd.ToString("x2"));
                OutLog("         alid = " + info.list[i].alid.ToString() + " ");
                OutLog("         altx = " + info.list[i].altx);
            }
            OutLog("");
        }
    }
}
