/*
 * Writes the variable tables held by EngAPI.M_EC, EngAPI.M_SV and EngAPI.M_DV to the engine log,
 * with one method per table and the same layout in each. Each method logs a header line. If the
 * manager or its table is missing, it logs a message instead of throwing; otherwise it walks the
 * table and prints each entry's id, name, format, size, nominal value, linked variables and limit
 * ranges. Every line goes through OutLog, which forwards to EngAPI.OutLog, so log output is the
 * only effect. The methods share no state and can be called in any order.
 */
using BelviRen;

namespace CYVADOR
{
    public class class_disp_v
    {
        /// <summary>
        /// Both null checks run before any indexing, so a missing manager or table produces one
        /// message line rather than a NullReferenceException.
        /// </summary>
        public static void disp_EC()
        {
            OutLog("----- EC ----------------------------------------");
            if (EngAPI.M_EC == null)
            {
                OutLog(" ??? 情報がありません");
            }
            else if (EngAPI.M_EC.v_info_tab == null)
            {
                OutLog(" ??? 情報Tableがありません");
            }
            else
            {
                // max_count bounds the walk, but the loop also stops at the first null slot, so
                // entries after a gap are never printed. For example, with three filled slots and
                // a max_count of 10, indices 0 to 2 are logged and the loop exits at index 3.
                var count = EngAPI.M_EC.max_count;
                for (var i = 0; i < count; i++)
                {
                    var vInfo = EngAPI.M_EC.v_info_tab[i];
                    if (vInfo == null) break;
                    OutLog(i + ". \tid\t= " + vInfo.vid);
                    OutLog("\tname\t= " + vInfo.name);
                    // The format is shown twice: first as a hexadecimal code, so a value of 26
                    // prints as 1A, then as the readable name that HSMS_LIB.get_fmt_name returns
                    // for that code.
                    OutLog("\tformat\t= " + vInfo.format.ToString("X") + " (" + HSMS_LIB.get_fmt_name(vInfo.format) + ")");
                    OutLog("\tsize\t= " + vInfo.asize);

                    // The nominal value is raw data, so ptr_to_string_by_format turns it into text
                    // using this entry's format code. The same code is reused for the limit bounds
                    // below.
                    var strstr = class_data_lib.ptr_to_string_by_format(vInfo.nominal, vInfo.format);
                    OutLog("\tnominal\t= " + strstr);

                    OutLog("\tlink vn\t= " + vInfo.link_v_count);
                    // link_v_count drives indexing into both link_vname_list and link_vid_list, so
                    // the two lists are read in parallel and each must hold at least that many
                    // items.
                    if (vInfo.link_v_count > 0)
                    {
                        for (int k = 0; k < vInfo.link_v_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tname\t = " + vInfo.link_vname_list[k]);
                            OutLog("\t\t\tid\t = " + vInfo.link_vid_list[k]);
                        }
                    }

                    // Limits are optional, and entries without a limit object skip this block
                    // entirely.
                    if (vInfo.limit != null)
                    {
                        OutLog("\tlimit id count = " + vInfo.limit.limitid_count);
                        // The lower and upper bounds are decoded with the owning entry's format
                        // rather than a per-limit one, so each limit's stored values must be laid
                        // out in that format.
                        for (int k = 0; k < vInfo.limit.limitid_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tlimitid\t= " + vInfo.limit.limitid_list[k].limit_id);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].lowerdb, vInfo.format);
                            OutLog("\t\t\tlower\t= " + strstr);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].upperdb, vInfo.format);
                            OutLog("\t\t\tupper\t= " + strstr);
                        }
                    }
                }

                // This blank line separates this table's dump from whatever is logged next. It is
                // written only when the table was actually walked, not after the missing-data
                // messages.
                OutLog("\n");
            }
        }

        /// <summary>
        /// Uses the same layout, null handling and stop-at-first-null rule as disp_EC, but reads
        /// EngAPI.M_SV.
        /// </summary>
        public static void disp_SV()
        {
            OutLog("----- SV ----------------------------------------");
            if (EngAPI.M_SV == null)
            {
                OutLog(" ??? 情報がありません");
            }
            else if (EngAPI.M_SV.v_info_tab == null)
            {
                OutLog(" ??? 情報Tableがありません");
            }
            else
            {
                var count = EngAPI.M_SV.max_count;
                for (var i = 0; i < count; i++)
                {
                    var vInfo = EngAPI.M_SV.v_info_tab[i];
                    if (vInfo == null) break;
                    OutLog(i + ". \tid\t= " + vInfo.vid);
                    OutLog("\tname\t= " + vInfo.name);
                    OutLog("\tformat\t= " + vInfo.format.ToString("X") + " (" + HSMS_LIB.get_fmt_name(vInfo.format) + ")");
                    OutLog("\tsize\t= " + vInfo.asize);

                    var strstr = class_data_lib.ptr_to_string_by_format(vInfo.nominal, vInfo.format);
                    OutLog("\tnominal\t= " + strstr);

                    OutLog("\tlink vn\t= " + vInfo.link_v_count);
                    if (vInfo.link_v_count > 0)
                    {
                        for (int k = 0; k < vInfo.link_v_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tname\t = " + vInfo.link_vname_list[k]);
                            OutLog("\t\t\tid\t = " + vInfo.link_vid_list[k]);
                        }
                    }

                    if (vInfo.limit != null)
                    {
                        OutLog("\tlimit id count = " + vInfo.limit.limitid_count);
                        for (int k = 0; k < vInfo.limit.limitid_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tlimitid\t= " + vInfo.limit.limitid_list[k].limit_id);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].lowerdb, vInfo.format);
                            OutLog("\t\t\tlower\t= " + strstr);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].upperdb, vInfo.format);
                            OutLog("\t\t\tupper\t= " + strstr);
                        }
                    }
                }

                OutLog("\n");
            }
        }

        /// <summary>
        /// Uses the same layout, null handling and stop-at-first-null rule as disp_EC, but reads
        /// EngAPI.M_DV.
        /// </summary>
        public static void disp_DV()
        {
            OutLog("----- DV ----------------------------------------");
            if (EngAPI.M_DV == null)
            {
                OutLog(" ??? 情報がありません");
            }
            else if (EngAPI.M_DV.v_info_tab == null)
            {
                OutLog(" ??? 情報Tableがありません");
            }
            else
            {
                var count = EngAPI.M_DV.max_count;
                for (var i = 0; i < count; i++)
                {
                    var vInfo = EngAPI.M_DV.v_info_tab[i];
                    if (vInfo == null) break;
                    OutLog(i + ". \tid\t= " + vInfo.vid);
                    OutLog("\tname\t= " + vInfo.name);
                    OutLog("\tformat\t= " + vInfo.format.ToString("X") + " (" + HSMS_LIB.get_fmt_name(vInfo.format) + ")");
                    OutLog("\tsize\t= " + vInfo.asize);

                    var strstr = class_data_lib.ptr_to_string_by_format(vInfo.nominal, vInfo.format);
                    OutLog("\tnominal\t= " + strstr);

                    OutLog("\tlink vn\t= " + vInfo.link_v_count);
                    if (vInfo.link_v_count > 0)
                    {
                        for (int k = 0; k < vInfo.link_v_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tname\t = " + vInfo.link_vname_list[k]);
                            OutLog("\t\t\tid\t = " + vInfo.link_vid_list[k]);
                        }
                    }

                    if (vInfo.limit != null)
                    {
                        OutLog("\tlimit id count = " + vInfo.limit.limitid_count);
                        for (int k = 0; k < vInfo.limit.limitid_count; k++)
                        {
                            OutLog("\t\t" + k + ".\tlimitid\t= " + vInfo.limit.limitid_list[k].limit_id);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].lowerdb, vInfo.format);
                            OutLog("\t\t\tlower\t= " + strstr);
                            strstr = class_data_lib.ptr_to_string_by_format(vInfo.limit.limitid_list[k].upperdb, vInfo.format);
                            OutLog("\t\t\tupper\t= " + strstr);
                        }
                    }
                }

                OutLog("\n");
            }
        }

        /// <summary>
        /// All output from this class passes through this method, so sending the dumps somewhere
        /// other than EngAPI.OutLog means changing only this method.
        /// </summary>
        static void OutLog(string str)
        {
            EngAPI.OutLog(str);
        }
    }
}
