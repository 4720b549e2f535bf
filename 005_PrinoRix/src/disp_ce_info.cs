/*
 * Writes collection-event content to DshLog: the ceid and its name, then each report with its
 * variables. Variables are printed recursively, so list items appear indented one level deeper.
 * Names come from TCE_INFO, TRP_INFO and TV_INFO objects built from the ids, and each of these is
 * disposed once printing is done. When the main form's S6F11 display mode is 0, only the ceid line
 * is written.
 */
namespace PrinoRix
{
    using System;

    using CYVADOR;

    class disp_ce_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_TCE_CONTENT(TCE_CONTENT info)
        {
            OutLog("----- TCE_CONTENT Class Information-----");
            // Built from the ceid to fetch its name. It is disposed on both the early return and
            // the normal exit.
            TCE_INFO ce_info = new TCE_INFO(info.ceid);
            OutLog("  ceid      = " + info.ceid.ToString() + "  " + ce_info.name);

            // Display mode 0 stops after the ceid line, so no reports are logged.
            if (0 == formMain.fm.get_s6f11_disp_mode())
            {
                ce_info.Dispose();
                return;
            }

            int rp_count = info.rp_count;
            OutLog("  rp count  = " + rp_count.ToString());
            if (0 < rp_count)
            {
                TRP_INFO rp_info;
                int i, k;
                for (i = 0; i < rp_count; i++)
                {
                    // A new TRP_INFO is made for each report and disposed at the end of that
                    // iteration.
                    rp_info = new TRP_INFO(info.rp_list[i].rpid);
                    OutLog("  " + i.ToString() + ". " + info.rp_list[i].rpid.ToString() + "  " + rp_info.name);
                    int v_count = info.rp_list[i].v_count;
                    OutLog("    v count = " + v_count.ToString());
                    if (0 < v_count)
                    {
                        for (k = 0; k < v_count; k++)
                        {
                            TV_CONTENT v_info = info.rp_list[i].v_list[k];
                            // Level 0 adds no extra indentation for variables at the top level.
                            disp_TV_CONTENT(v_info, k, 0);
                        }
                    }
                    rp_info.Dispose();
                }
            }
            ce_info.Dispose();
            return;
        }

        public static void disp_TRP_CONTENT(TRP_CONTENT info)
        {
            OutLog("----- TRP_CONTENT Class Information-----");

            int k;
            TRP_INFO rp_info = new TRP_INFO(info.rpid);

            OutLog("    rpid      = " + info.rpid.ToString() + "  " + rp_info.name);
            int v_count = info.v_count;
            OutLog("    v count   = " + v_count.ToString());
            if (0 < v_count)
            {
                for (k = 0; k < v_count; k++)
                {
                    TV_CONTENT v_info = info.v_list[k];
                    disp_TV_CONTENT(v_info, k, 0);
                }
            }
            rp_info.Dispose();
		    return;
        }

        /// <summary>
        /// Each level of lvl adds four spaces in front of the fixed indentation, so lvl 2 adds
        /// eight spaces.
        /// </summary>
        public static void disp_TV_CONTENT(TV_CONTENT info, int i, int lvl)
        {
            TV_INFO v_info = new TV_INFO(info.vid);
            string space = "";
            for (int j = 0; j < lvl; j++)
            {
                space = "    " + space;
            }

            OutLog(space + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + v_info.name);
            OutLog(space + "       format = " + info.format.ToString());
            OutLog(space + "       size   = " + info.size.ToString());

            // A list item prints its count children from link_list at lvl + 1, and the recursion
            // continues for as deep as the lists are nested.
            if (info.format == HSMS_LIB.ITEM_TYPE_LIST)
            {
                int count = info.count;
                for (int k = 0; k < count; k++)
                {
                    disp_TV_CONTENT(info.link_list[k], k, lvl+1);
                }
            }
            else
            {
                string value_str = "";

                IntPtr v_value = info.value;
                // Byte width of one element of this format, used to step the pointer from element
                // to element.
                int fmt_size = HSMS_LIB.get_data_fmt_size(info.format);
                // ASCII is converted in one call over the whole size.
                if (info.format == HSMS_LIB.ITEM_TYPE_ASCII)
                {
                    value_str = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.size);
                    OutLog(space + "       v value= " + value_str);
                }
                else
                {
                    // Makes info.size conversions, stepping the pointer by fmt_size after each.
                    // With fmt_size 4 and size 3 it reads at offsets 0, 4 and 8, and the text ends
                    // with a trailing ", ".
                    for (int k = 0; k < info.size; k++)
                    {
                        value_str += class_dsh_lib.ptr_to_string_by_format(v_value, info.format, info.size);
                        value_str += ", ";
                        v_value += fmt_size;
                    }
                    OutLog(space + "       v value= " + value_str);
                }
            }
            v_info.Dispose();
        }
    }
}
