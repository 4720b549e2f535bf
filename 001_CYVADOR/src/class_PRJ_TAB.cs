/*
 * Holds a table of process-job command names and maps a name to its index. InitPrjCmdTab must run
 * first to copy the defaults; lookups compare upper-cased input against the first max_prj_cmd_tab
 * entries.
 */
namespace CYVADOR
{
    using System;

    public class class_PRJ_TAB
    {
        private static string[] prj_cmd_tab = new string[8];
        private static int max_prj_cmd_tab = 6;
        private static string[] prj_cmd_tab_org = new string[] { "ABORT", "STOP", "CANCEL", "PAUSE", "RESUME", "START", "", "", "" };

        /// <summary>
        /// A replacement name is compared against upper-cased input, so it only matches when stored
        /// in upper case.
        /// </summary>
        public static int change_cmd_name(int index, string name)
        {
            if (index >= max_prj_cmd_tab)
            {
                return -1;
            }
            prj_cmd_tab[index] = name;
            return 0;
        }

        public static int get_cmd_index(string name)
        {
            string str = name.ToUpper();
            for (int i = 0; i < max_prj_cmd_tab; i++)
            {
                if (str == prj_cmd_tab[i])
                {
                    return i;
                }
            }
            return -1;
        }

        public static void InitPrjCmdTab()
        {
            for (int i = 0; i < 8; i++)
            {
                prj_cmd_tab[i] = prj_cmd_tab_org[i];
            }
        }
    }
}
