/*
 * Logs a command record: its objspec, its command name and each parameter's name and value. The
 * shape of each value is chosen by link_case. A 0 prints a single decoded value, a 1 prints every
 * entry of link_list, and a 2 prints only a marker line. Values are decoded from unmanaged
 * pointers through disp_TDATA_ITEM.
 */
using System;


namespace PrinoRix
{
    class disp_erc_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
            return;
        }

        public static void disp_TERCMD_INFO(CYVADOR.TERCMD_INFO info)
        {
            OutLog("----- TERCMD_INFO Class Information -----");    
            OutLog("    objspec    = " + info.objspec);
            OutLog("    command    = " + info.rcmd);
            OutLog("    para count = " + info.count.ToString());
            for(int x = 0; x < info.count; x++ )
            {
                // para is copied out but the name below is read from info.list[x] directly, so
                // both refer to the same element.
                CYVADOR.TOBJ_PARA para = info.list[x];
                OutLog("      " + x.ToString() + ". cpname = " + info.list[x].name );

                CYVADOR.TDATA_ITEM item = para.val_data;

                // A link_case outside 0 to 2 prints nothing beyond the cpname line. The CASE_n
                // labels in the output are one higher than the link_case value, so link_case 0
                // prints CASE_1.
                switch (item.link_case)
                {
                    case 0: //--- list이 없고 size만 있는 경우 ----
                    {
                        OutLog("   ----- " + x.ToString() + " CASE_1 -----");
                        disp_TDATA_ITEM(x, "        ", item.format, item.size, item.value);
                    }
                    break;

                    case 1: //--- list 경우 ----
                    {
                        OutLog("   ----- " + x.ToString() + " CASE_2 -----");
                        int jj = 0;
                        // Entries are numbered by jj, which starts at 0 again for each parameter,
                        // and link_size bounds the loop.
                        for (; jj < item.link_size; jj++)
                        {
                            disp_TDATA_ITEM(jj, "        ", item.link_list[jj].format, item.link_list[jj].size, item.link_list[jj].value);
                        }
                    }
                    break;

                    case 2:
                    {
                        OutLog("   ----- " + x.ToString() + " CASE_3 -----");
                    }
                    break;
               }//----- switch (item.link_case) ------------

            } //---------- for(int x = 0; x < info.count ...... -----------
        } //---------- public static void disp_TERCMD_INFO...... -----------

        /// <summary>
        /// The pointer is decoded using both format and size, and x is printed only as the line's
        /// number.
        /// </summary>
        public static void disp_TDATA_ITEM(int x, string space, int format, int size, IntPtr val)
        {
            string str_val = class_dsh_lib.ptr_to_string_by_format(val, format, size);
            OutLog(space + x.ToString() + ". " + str_val);
        }
    }
}
