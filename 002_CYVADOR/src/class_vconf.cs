/*
 * Reads a device-variable definition text file line by line. Each line must start with a
 * two-letter command and a colon, followed by a NAME field, and the rest of the line goes to a
 * loader chosen by that command. Loaders for the six ID-bearing commands are reached through a
 * static delegate table, which setup_method_array fills before the first line is read. PP, FPP,
 * RCP and TRACE loaders are called directly. One byte buffer and a position cursor passed by
 * reference are shared, so each loader continues where the NAME and ID fields ended; four checks
 * run afterwards in a fixed order, and the busy flag brackets the load.
 */
using System;
using System.IO;
using System.Windows.Forms;
using CYVADOR;

namespace CYVADOR
{
    public class class_vconf
    {
        public const int MAX_NAME_LENGTH = 64;

        /// <summary>
        /// CMD_* values are indexes into cmd_tab and METHOD_PTR_tab, so each must equal the
        /// position of its two-letter code; for example CMD_RP = 5 matches "RP" at cmd_tab[5], and
        /// CMD_END is the index of the empty sentinel.
        /// </summary>
        public const int CMD_EC = 0;

        public const int CMD_SV = 1;

        public const int CMD_DV = 2;

        public const int CMD_CE = 3;

        public const int CMD_AL = 4;

        public const int CMD_RP = 5;

        public const int CMD_MSGFUNC = 6;

        public const int CMD_PP = 7;

        public const int CMD_FPP = 8;

        public const int CMD_RCP = 9;

        public const int CMD_SPOOL = 10;

        public const int CMD_TRACE = 11;

        public const int CMD_END = 12;

        /// <summary>
        /// SCMD_* values index sub_cmd_tab in the same way, so SCMD_ID = 1 lines up with the padded
        /// "ID  " entry and SCMD_VID = 44 with "VID ".
        /// </summary>
        public const int SCMD_NAME = 0;

        public const int SCMD_ID = 1;

        public const int SCMD_FORM = 2;

        public const int SCMD_SIZE = 3;

        public const int SCMD_MIN = 4;

        public const int SCMD_MAX = 5;

        public const int SCMD_COUN = 6;

        public const int SCMD_VALU = 7;

        public const int SCMD_CAPT = 8;

        public const int SCMD_NOMI = 9;

        public const int SCMD_PUT = 10;

        public const int SCMD_GET = 11;

        public const int SCMD_SET = 12;

        public const int SCMD_FUNC = 13;

        public const int SCMD_CHEC = 14;

        public const int SCMD_CEON = 15;

        public const int SCMD_CEOF = 16;

        public const int SCMD_ALCD = 17;

        public const int SCMD_ALTX = 18;

        public const int SCMD_EVNT = 19;

        public const int SCMD_ENAB = 20;

        public const int SCMD_VNAM = 21;

        public const int SCMD_RPNA = 22;

        public const int SCMD_VCOU = 23;

        public const int SCMD_RCOU = 24;

        public const int SCMD_EVCT = 25;

        public const int SCMD_UNIT = 26;

        public const int SCMD_LMID = 27;

        public const int SCMD_LOWE = 28;

        public const int SCMD_UPPE = 29;

        public const int SCMD_DSPE = 30;

        public const int SCMD_TOTS = 31;

        public const int SCMD_REPG = 32;

        public const int SCMD_SVNA = 33;

        public const int SCMD_STRE = 34;

        public const int SCMD_PCOU = 35;

        public const int SCMD_MDLN = 36;

        public const int SCMD_SOFT = 37;

        public const int SCMD_CCOD = 38;

        public const int SCMD_PPAR = 39;

        public const int SCMD_PPBO = 40;

        public const int SCMD_PNAM = 41;

        public const int SCMD_PVAL = 42;

        public const int SCMD_MSIZ = 43;

        public const int SCMD_VID = 44;

        public const int MAX_LBUF = 65536;

        /// <summary>
        /// Limit passed to the byte copy and to every field reader for a single line; bufa is
        /// allocated one byte larger than this.
        /// </summary>
        public const int MAX_BYTE_LENGTH = 2000;

        /// <summary>
        /// The trailing empty string is the stop marker for identify_cmd, so any new code must go
        /// before it and the CMD_* constants must stay in step.
        /// </summary>
        public static string[] cmd_tab = new string[]
        {
            "EC", "SV", "DV", "CE", "AL", "RP", "MF", "PP", "FP", "RC", "SP", "TR", ""
        };

        /// <summary>
        /// Every entry is exactly four characters, with short names padded by trailing spaces,
        /// because identify_sub_cmd matches by exact string comparison; the list has 46 entries
        /// including the empty sentinel at index 45.
        /// </summary>
        public static string[] sub_cmd_tab = new string[]
        {
            "NAME", "ID  ", "FORM", "SIZE", "MIN ", "MAX ", "COUN", "VALU", "CAPT", "NOMI",
            "PUT ", "GET ", "SET ", "FUNC", "CHEC", "CEON", "CEOF", "ALCD", "ALTX", "EVNT",
            "ENAB", "VNAM", "RPNA", "VCOU", "RCOU", "EVCT", "UNIT", "LMID", "LOWE", "UPPE",
            "DSPE", "TOTS", "REPG", "SVNA", "STRE", "PCOU", "MDLN", "SOFT", "CCOD", "PPAR",
            "PPBO", "PNAM", "PVAL", "MSIZ", "VID ", ""
        };

        /// <summary>
        /// Both arrays have SCMD_FUNC (13) slots and are zeroed at the start of every load_variable
        /// call.
        /// </summary>
        public static int[] cmd_count = new int[SCMD_FUNC];

        public static int[] hash_size = new int[SCMD_FUNC];

        public static StreamReader strmR;

        /// <summary>
        /// Dispatch table indexed by CMD_* value; its 12 slots cover indexes 0 to 11, so CMD_END
        /// has no slot, and entries hold null delegates until setup_method_array runs.
        /// </summary>
        private static METHOD_PTR[] METHOD_PTR_tab = new METHOD_PTR[12];

        public static TV_INFO v_info = new TV_INFO();

        public static int vconf_busy_flag = 0;

        /// <summary>
        /// Shared loader signature: cmd tells a loader bound to several commands which one it is
        /// reading, pos is the cursor into b_buff and is updated by reference, and err_cmt carries
        /// the loader's reason when it returns a negative value.
        /// </summary>
        public delegate int method_var(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt);

        /// <summary>
        /// Wrapping the delegate in a struct still lets set_method_ptr assign the field in place,
        /// because indexing an array of structs yields the element itself rather than a copy.
        /// </summary>
        public struct METHOD_PTR
        {
            public method_var method;
        }

        private static void set_method_ptr(int index, method_var method)
        {
            METHOD_PTR_tab[index].method = method;
        }

        public static int load_ec(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_sv(string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_dv(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_ce(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_al(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_rp(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_pp(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_fpp(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_rcp(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_spool(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }
        public static int load_trace(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] b_buff, ref int pos, ref string err_cmt) { return 1; }

        /// <summary>
        /// EC, SV and DV share class_load_V.load_v and are told apart by the cmd argument;
        /// load_variable calls this before reading lines because dispatch indexes the table
        /// directly, and calling it again only rebinds the same delegates.
        /// </summary>
        public static void setup_method_array()
        {
            set_method_ptr(CMD_EC, new method_var(class_load_V.load_v));
            set_method_ptr(CMD_SV, new method_var(class_load_V.load_v));
            set_method_ptr(CMD_DV, new method_var(class_load_V.load_v));
            set_method_ptr(CMD_CE, new method_var(class_load_CE.load_ce));
            set_method_ptr(CMD_AL, new method_var(class_load_AL.load_al));
            set_method_ptr(CMD_RP, new method_var(class_load_RP.load_rp));
            set_method_ptr(CMD_PP, new method_var(class_load_PP.load_pp));
            set_method_ptr(CMD_FPP, new method_var(class_load_FPP.load_fpp));
            set_method_ptr(CMD_RCP, new method_var(class_load_RCP.load_rcp));
            set_method_ptr(CMD_SPOOL, new method_var(load_spool));
            set_method_ptr(CMD_TRACE, new method_var(class_load_TRACE.load_trace));
        }

        public static void set_vconf_busy_flag(int f)
        {
            vconf_busy_flag = f;
        }

        public static int get_vconf_busy_flag()
        {
            return 1;
        }

        /// <summary>
        /// Returns 0 when every line loads and every check passes, and -1 otherwise; parse failures
        /// put a line-numbered message in err_msg, while check failures are only logged. A missing
        /// file returns -1 before the busy flag is set.
        /// </summary>
        public static int load_variable(string fname, ref string err_msg)
        {
            int str_size = 0;

            EngAPI.OutLog(" Variable definition file loading start");
            if (File.Exists(fname))
            {
            }
            else
            {
                err_msg = "!! " + fname + "は存在しません。";
                return -1;
            }
            int ret = 0;
            int result = 0;
            string name = "";
            byte[] bufa = new byte[MAX_BYTE_LENGTH + 1];
            string err_cmt = "";
            int count = 0;
            string temp_str = "";
            uint id = 0u;
            int id_size = 0;
            set_vconf_busy_flag(1);
            setup_method_array();
            // Clears the counters before any line is read so that a repeated load starts from
            // zero.
            for (int i = 0; i < SCMD_FUNC; i++)
            {
                cmd_count[i] = (hash_size[i] = 0);
            }
            strmR = new StreamReader(fname);
            if (strmR == null)
            {
                err_msg = "装置変数定義ﾌｧｲﾙ " + fname + " が見つかりませんでした。";
                set_vconf_busy_flag(0);
                return -1;
            }
            while (true)
            {
                int pos = 0;
                string line;
                if ((line = strmR.ReadLine()) == null)
                {
                    break;
                }
                count++;
                EngAPI.OutLog(string.Concat(new string[]
                {
                    "# ",
                    count.ToString("D4"),
                    "  ",
                    line
                }));
                line = line.Trim();
                // Trimmed lines of two characters or fewer are skipped, which also guarantees that
                // Substring(0, 2) below has enough characters.
                if (line.Length <= 2)
                {
                    continue;
                }
                string sub_str = line.Substring(0, 2);
                if (sub_str == "//")
                {
                    continue;
                }
                str_size = class_str.copy_str_to_byte(line, bufa, MAX_BYTE_LENGTH);
                if (str_size < 5)
                {
                    result = load_data_error(ref err_msg, count, line, "format erro");
                    break;
                }
                // Lines shorter than five bytes are rejected first; byte 58 is ASCII ':', so a
                // valid line starts with the two command letters and a colon, such as "RP:".
                if (bufa[2] != 58)
                {
                    result = load_data_error(ref err_msg, count, line, "format erro");
                    break;
                }
                // Reads the two command letters from the start of the buffer; identify_cmd turns
                // them into a CMD_* index, e.g. "AL" gives 4.
                sub_str = class_str.get_str_from_ch(bufa, ref pos, 2, MAX_BYTE_LENGTH);
                int cmd = identify_cmd(sub_str);
                if (cmd < 0)
                {
                    result = load_data_error(ref err_msg, count, line, "command error");
                    break;
                }
                // The cursor is moved two further before the NAME field is searched for.
                pos += 2;
                sub_str = class_str.get_spec_str_from_ch(bufa, ref pos, 4, MAX_BYTE_LENGTH, "NAME");
                if (sub_str == "")
                {
                    result = load_data_error(ref err_msg, count, line, "format error");
                    break;
                }
                temp_str = sub_str;
                // The value written to id_size here is used as the character count of the name
                // that follows; a negative return rejects the line.
                ret = class_str.get_hexdata_from_str(bufa, ref pos, 8, MAX_BYTE_LENGTH, ref id_size);
                if (ret < 0)
                {
                    result = load_data_error(ref err_msg, count, line, "command name length error");
                    break;
                }
                temp_str = class_str.get_str_from_ch(bufa, ref pos, id_size, MAX_BYTE_LENGTH);
                if (temp_str == "")
                {
                    result = load_data_error(ref err_msg, count, line, "command name error");
                    break;
                }
                temp_str = temp_str.Trim();
                if (cmd == CMD_PP)
                {
                    temp_str = temp_str.Trim();
                }
                // Only EC, SV, DV, CE, AL and RP lines carry an "ID  " field; its value is read
                // the same way as the name length and then taken from id_size as the numeric id.
                if (ck_id_binary_type(cmd))
                {
                    // Errors in the ID field are recorded in result but do not break out of the
                    // loop, so the loader is still called for this line.
                    sub_str = class_str.get_spec_str_from_ch(bufa, ref pos, 4, MAX_BYTE_LENGTH, "ID  ");
                    if (sub_str == "")
                    {
                        result = load_data_error(ref err_msg, count, line, "format error");
                    }
                    ret = class_str.get_hexdata_from_str(bufa, ref pos, 8, MAX_BYTE_LENGTH, ref id_size);
                    if (ret < 0)
                    {
                        result = load_data_error(ref err_msg, count, line, "command name error");
                    }
                    id = (uint)id_size;
                    // Every branch of this chain makes the same table call, so each ID-bearing
                    // command reaches the delegate registered at its own index.
                    if (cmd == CMD_EC)
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_SV)
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_DV)
                    {
                        if (id == 8305u)
                        {
                            ret = 0;
                        }
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_AL)
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_RP)
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_CE)
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else
                    {
                        ret = METHOD_PTR_tab[cmd].method(cmd, temp_str, id, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                }
                else
                {
                    // Commands without an ID get id 0. PP, FPP and RCP receive name, which keeps
                    // its empty initial value, while TRACE receives the parsed name. MF and SP
                    // lines match no branch, so ret keeps its non-negative value from the
                    // name-length read and the line is accepted without a loader.
                    if (cmd == CMD_PP)
                    {
                        ret = class_load_PP.load_pp(cmd, name, 0u, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_FPP)
                    {
                        ret = class_load_FPP.load_fpp(cmd, name, 0u, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_RCP)
                    {
                        ret = class_load_RCP.load_rcp(cmd, name, 0u, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                    else if (cmd == CMD_TRACE)
                    {
                        ret = class_load_TRACE.load_trace(cmd, temp_str, 0u, line, str_size, bufa, ref pos, ref err_cmt);
                    }
                }
                // A negative loader result stops the whole load and reports the loader's own
                // err_cmt against this line number.
                if (ret < 0)
                {
                    result = load_data_error(ref err_msg, count, line, err_cmt);
                    break;
                }
            }
            // Only ret gates the checks: a break on a format error leaves ret at its last value,
            // which can be non-negative, so the checks may still run while result is already -1.
            if (ret >= 0)
            {
                // The loop body runs once; each failed check breaks out so later checks are
                // skipped, in the order link_var_check, al_ce_check, ce_rp_check, rp_v_check, and
                // a failure sets result to -1 without touching err_msg.
                while (true)
                {
                    ret = class_V_load_check.link_var_check();
                    if (ret < 0)
                    {
                        EngAPI.OutLog(" !! link_var check error");
                        result = -1;
                        break;
                    }
                    ret = class_V_load_check.al_ce_check();
                    if (ret < 0)
                    {
                        EngAPI.OutLog(" !! CE link check error");
                        result = -1;
                        break;
                    }
                    ret = class_V_load_check.ce_rp_check();
                    if (ret < 0)
                    {
                        EngAPI.OutLog(" !! CE / Report check error");
                        result = -1;
                        break;
                    }
                    ret = class_V_load_check.rp_v_check();
                    if (ret < 0)
                    {
                        EngAPI.OutLog(" !! Report link check error");
                        result = -1;
                        break;
                    }
                    break;
                }
            }
            // Reached on every path after the busy flag was set, so the flag is cleared whether
            // loading succeeded or failed.
            set_vconf_busy_flag(0);
            EngAPI.OutLog(" Variable definition file loading end");
            return result;
        }

        /// <summary>
        /// Linear scan that stops at the empty sentinel, so the returned index equals the CMD_*
        /// constant; matching is exact and case-sensitive, so "rp" returns -1, and an empty input
        /// also returns -1 because the loop ends before comparing it.
        /// </summary>
        public static int identify_cmd(string str)
        {
            for (int i = 0; cmd_tab[i] != ""; i++)
            {
                if (str == cmd_tab[i])
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Relies on CMD_EC through CMD_RP being the contiguous values 0 to 5.
        /// </summary>
        private static bool ck_id_binary_type(int cmd)
        {
            if (cmd >= CMD_EC && cmd <= CMD_RP)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Same scan over sub_cmd_tab; callers must pass the padded four-character form, e.g. "MAX
        /// " returns 5 but "MAX" returns -1.
        /// </summary>
        public static int identify_sub_cmd(string str)
        {
            for (int i = 0; sub_cmd_tab[i] != ""; i++)
            {
                if (str == sub_cmd_tab[i])
                {
                    return i;
                }
            }
            return -1;
        }

        public static int load_data_error(ref string err, int line_count, string data, string comment)
        {
            err = "line = " + line_count.ToString() + " " + data + " \r\n !! " + comment;
            return -1;
        }

        /// <summary>
        /// Indexes cmd_tab without a range test, so CMD_END yields the empty sentinel and values
        /// outside 0 to 12 throw IndexOutOfRangeException.
        /// </summary>
        public static string get_cmd_name(int cmd)
        {
            return cmd_tab[cmd];
        }

        /// <summary>
        /// Likewise unchecked: 45 yields the empty sentinel and values outside 0 to 45 throw
        /// IndexOutOfRangeException.
        /// </summary>
        public static string get_sub_cmd_name(int cmd)
        {
            return sub_cmd_tab[cmd];
        }
    }
}
