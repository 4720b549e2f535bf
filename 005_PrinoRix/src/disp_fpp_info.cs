/*
 * Dumps an FPP record: its id, model, software revision and state, then each ccode with its
 * parameters. Every ccode and parameter is decoded from a pointer by format and size. Unlike the
 * other dump classes, OutLog here writes to formMain.fm.OutLog rather than DshLog.log.
 */
namespace PrinoRix
{
    class disp_fpp_info
    {

        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
            return;
        }

        public static void disp_class_FPP(CYVADOR.TFPP_INFO info)
        {
            OutLog("----- Class class_FPP - FPP_info() -----");
            OutLog("    id         = " + info.fppid);
            OutLog("    mdln       = " + info.mdln);
            OutLog("    softrev    = " + info.softrev);
            OutLog("    state      = " + info.state.ToString());
            OutLog("    ccode_count= " + info.ccode_count.ToString());
            for (int x = 0; x < info.ccode_count; x++)
            {
                OutLog("     " + x.ToString() + ". ccode  = " + class_dsh_lib.ptr_to_string_by_format(info.ccode_list[x].ccode, info.ccode_list[x].ccode_fmt, info.ccode_list[x].ccode_size));
                OutLog("      para_count = " + info.ccode_list[x].para_count.ToString());
                // Parameter numbering starts at 0 again for each ccode, and each ccode's own
                // para_count bounds the loop.
                for (int i = 0; i < info.ccode_list[x].para_count; i++)
                {
                    OutLog("        " + i.ToString() + ". para = " + class_dsh_lib.ptr_to_string_by_format(info.ccode_list[x].para_list[i].para, info.ccode_list[x].para_list[i].para_fmt, info.ccode_list[x].para_list[i].para_size));
                }
            }
            // A trailing blank line separates this dump from whatever is logged next.
            OutLog("");
        }
    }
}
