/*
 * Writes the EC, SV and DV variable tables held by EngAPI to the engine log for inspection.
 * disp_EC, disp_SV and disp_DV follow the same steps on their own table. Each checks that the
 * table object and its v_info_tab exist, then prints every TV_INFO entry with its id, name,
 * format, size, nominal value, linked variables and limit ranges. Values stored behind pointers
 * are turned into text by class_data_lib.ptr_to_string_by_format using the entry's format code,
 * and all output goes through the private OutLog wrapper.
 */
namespace CYVADOR {
public class class_disp_v
{
    /// <summary>
    /// Walks the table until max_count or the first null slot, whichever comes first, so entries
    /// after a gap are not printed. A missing table object or table logs a notice and returns
    /// without the closing blank line.
    /// </summary>
    public static void disp_EC()
    {
        OutLog("----- EC ----------------------------------------");
        if (EngAPI.M_EC == null) {
            OutLog(" ??? 情報がありません");
            return;
        }
        if (EngAPI.M_EC.v_info_tab == null) {
            OutLog(" ??? 情報Tableがありません");
            return;
        }

        for (int ix = 0; ix < EngAPI.M_EC.max_count; ix++)
        {
            TV_INFO v_inf = EngAPI.M_EC.v_info_tab[ix];
            if (v_inf == null)
            {
                break;
            }
            OutLog(ix.ToString() + ". \tid\t= "+v_inf.vid.ToString());
            OutLog("\tname\t= "+v_inf.name);
            // The format code is printed in hex next to its name from HSMS_LIB.get_fmt_name; for
            // example, a code of 32 prints as 20.
            OutLog("\tformat\t= "+v_inf.format.ToString("X")+ " (" + HSMS_LIB.get_fmt_name(v_inf.format) + ")");
            OutLog("\tsize\t= "+v_inf.asize.ToString());
            string sval = class_data_lib.ptr_to_string_by_format(v_inf.nominal, v_inf.format);
            OutLog("\tnominal\t= " + sval);
            OutLog("\tlink vn\t= " + v_inf.link_v_count.ToString());
            if (v_inf.link_v_count > 0)
            {
                // link_vname_list and link_vid_list are read with the same index, so both must
                // hold at least link_v_count entries.
                for (int ix2 = 0; ix2 < v_inf.link_v_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tname\t = " + v_inf.link_vname_list[ix2]);
                    OutLog("\t\t\tid\t = " + v_inf.link_vid_list[ix2].ToString());
                }
            }
            if (v_inf.limit != null)
            {
                OutLog("\tlimit id count = " + v_inf.limit.limitid_count.ToString());
                // Lower and upper bounds are decoded with the variable's own format code,
                // v_inf.format.
                for (int ix2 = 0; ix2 < v_inf.limit.limitid_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tlimitid\t= " + v_inf.limit.limitid_list[ix2].limit_id.ToString());
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].lowerdb, v_inf.format);
                    OutLog("\t\t\tlower\t= "+sval);
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].upperdb, v_inf.format);
                    OutLog("\t\t\tupper\t= "+sval);
                }
            }
        }
        // The trailing blank line separates this dump from the next one in the log.
        OutLog("\n");
    }

    /// <summary>
    /// Same steps as disp_EC, applied to EngAPI.M_SV. A change to the entry layout has to be made
    /// in all three methods to keep their output alike.
    /// </summary>
    public static void disp_SV()
    {
        OutLog("----- SV ----------------------------------------");
        if (EngAPI.M_SV == null)
        {
            OutLog(" ??? 情報がありません");
            return;
        }
        if (EngAPI.M_SV.v_info_tab == null)
        {
            OutLog(" ??? 情報Tableがありません");
            return;
        }

        for (int ix = 0; ix < EngAPI.M_SV.max_count; ix++)
        {
            TV_INFO v_inf = EngAPI.M_SV.v_info_tab[ix];
            if (v_inf == null)
                break;

            OutLog(ix.ToString() + ". \tid\t= " + v_inf.vid.ToString());
            OutLog("\tname\t= " + v_inf.name);
            OutLog("\tformat\t= " + v_inf.format.ToString("X") + " (" + HSMS_LIB.get_fmt_name(v_inf.format) + ")");
            OutLog("\tsize\t= " + v_inf.asize.ToString());
            string sval = class_data_lib.ptr_to_string_by_format(v_inf.nominal, v_inf.format);
            OutLog("\tnominal\t= " + sval);
            OutLog("\tlink vn\t= " + v_inf.link_v_count.ToString());
            if (v_inf.link_v_count > 0)
            {
                for (int ix2 = 0; ix2 < v_inf.link_v_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tname\t = " + v_inf.link_vname_list[ix2]);
                    OutLog("\t\t\tid\t = " + v_inf.link_vid_list[ix2].ToString());
                }
            }
            if (v_inf.limit != null)
            {
                OutLog("\tlimit id count = " + v_inf.limit.limitid_count.ToString());
                for (int ix2 = 0; ix2 < v_inf.limit.limitid_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tlimitid\t= " + v_inf.limit.limitid_list[ix2].limit_id.ToString());
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].lowerdb, v_inf.format);
                    OutLog("\t\t\tlower\t= " + sval);
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].upperdb, v_inf.format);
                    OutLog("\t\t\tupper\t= " + sval);
                }
            }
        }
        OutLog("\n");
    }

    /// <summary>
    /// Same steps as disp_EC, applied to EngAPI.M_DV.
    /// </summary>
    public static void disp_DV()
    {
        OutLog("----- DV ----------------------------------------");
        if (EngAPI.M_DV == null)
        {
            OutLog(" ??? 情報がありません");
            return;
        }
        if (EngAPI.M_DV.v_info_tab == null)
        {
            OutLog(" ??? 情報Tableがありません");
            return;
        }

        for (int ix = 0; ix < EngAPI.M_DV.max_count; ix++)
        {
            TV_INFO v_inf = EngAPI.M_DV.v_info_tab[ix];
            if (v_inf == null)
                break;

            OutLog(ix.ToString() + ". \tid\t= " + v_inf.vid.ToString());
            OutLog("\tname\t= " + v_inf.name);
            OutLog("\tformat\t= " + v_inf.format.ToString("X") + " (" + HSMS_LIB.get_fmt_name(v_inf.format) + ")");
            OutLog("\tsize\t= " + v_inf.asize.ToString());
            string sval = class_data_lib.ptr_to_string_by_format(v_inf.nominal, v_inf.format);
            OutLog("\tnominal\t= " + sval);
            OutLog("\tlink vn\t= " + v_inf.link_v_count.ToString());
            if (v_inf.link_v_count > 0)
            {
                for (int ix2 = 0; ix2 < v_inf.link_v_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tname\t = " + v_inf.link_vname_list[ix2]);
                    OutLog("\t\t\tid\t = " + v_inf.link_vid_list[ix2].ToString());
                }
            }
            if (v_inf.limit != null)
            {
                OutLog("\tlimit id count = " + v_inf.limit.limitid_count.ToString());
                for (int ix2 = 0; ix2 < v_inf.limit.limitid_count; ix2++)
                {
                    OutLog("\t\t" + ix2.ToString() + ".\tlimitid\t= " + v_inf.limit.limitid_list[ix2].limit_id.ToString());
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].lowerdb, v_inf.format);
                    OutLog("\t\t\tlower\t= " + sval);
                    sval = class_data_lib.ptr_to_string_by_format(v_inf.limit.limitid_list[ix2].upperdb, v_inf.format);
                    OutLog("\t\t\tupper\t= " + sval);
                }
            }
        }
        OutLog("\n");
    }

    /// <summary>
    /// Routes all output of this class to EngAPI.OutLog, so the dumps land in the engine log.
    /// </summary>
    private static void OutLog(string str)
    {
        EngAPI.OutLog(str);
    }
}
}
