/*
 * Keeps a static table of project command names that maps a name to its slot and lets callers
 * rename a slot. InitPrjCmdTab must run first, and lookups and renames reach only the first six
 * slots.
 */
namespace CYVADOR
{
    public class class_PRJ_TAB
    {
        private static string[] prj_cmd_tab = new string[8];
	    private static int max_prj_cmd_tab = 6;
	    private static string[] prj_cmd_tab_org = {"ABORT","STOP","CANCEL","PAUSE","RESUME","START","","",""};

        public  static void InitPrjCmdTab()
        {
            for (int i = 0; i < 8; i++)
            {
                prj_cmd_tab[i] = prj_cmd_tab_org[i];
            }
        }
        public static int change_cmd_name(int index,string name)
        {
            if (index < 0 || index>=max_prj_cmd_tab ) return -1;
            prj_cmd_tab[index] = name;

            return 0;
        }
 
        public static int get_cmd_index(string name)
        {
            // Only the argument is uppercased, so "abort" finds the default "ABORT" at slot 0.
            string upname = name.ToUpper();
            for (int i = 0; i < max_prj_cmd_tab; i++)
            {
                if (upname == prj_cmd_tab[i])
                    return i;
            }

            return -1;
        }

    }
}
