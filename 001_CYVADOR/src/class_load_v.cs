/*
 * Parses one entry from a tagged byte buffer into a new TV_INFO and registers it with EngAPI.M_EC,
 * M_SV or M_DV, as cmd selects, once the whole buffer has been read. load_v reads a 4-character
 * tag and maps it through identify_sub_cmd. It then reads a number into buf_len with
 * get_hexdata_from_str and handles the value by tag, decoding typed values through class_data_lib
 * by the format read so far. The loop stops at str_size, on a negative err, or when data_short
 * marks a value past the buffer or a full list. Registration calls alloc_and_set, then
 * init_val_data_area to settle value against nominal, min and max, then set.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    class class_load_V
    {
        /// <summary>
        /// Values of cmd: they choose the category and which of M_EC, M_SV or M_DV receives the
        /// entry.
        /// </summary>
        private const int SEARCH_S2F29 = 0;
        private const int SEARCH_S1F4 = 1;
        private const int SEARCH_DV = 2;

        /// <summary>
        /// Category values stored in v_info.categ.
        /// </summary>
        private const int CATEG_EC = 0;
        private const int CATEG_SV = 1;
        private const int CATEG_DV = 2;

        /// <summary>
        /// Numbers identify_sub_cmd returns for the tags handled below.
        /// </summary>
        private const int SEARCH_N2VNAM = 0;
        private const int SEARCH_N2FMT = 2;
        private const int SEARCH_N2ASZ = 3;
        private const int SEARCH_MIN = 4;
        private const int SEARCH_MAX = 5;
        private const int SEARCH_NOM = 9;
        private const int SEARCH_CENAM = 19;
        private const int SEARCH_UNITS = 26;
        private const int SEARCH_LMTID = 27;
        private const int SEARCH_LMTLO = 28;
        private const int SEARCH_LMTUP = 29;
        private const int SEARCH_MAXASZ = 43;
        private const int SEARCH_LNKVN = 44;

        /// <summary>
        /// Cap on CENAM names per entry; the 65th name fails the parse.
        /// </summary>
        private const int SEARCH_MAX_CENAM_COUNT = 64;

        /// <summary>
        /// Values of v_info.format that NOM and init_val_data_area treat specially.
        /// </summary>
        private const int DATAFMT_ARRAY = 0;
        private const int DATAFMT_ASCII = 16;
        private const int DATAFMT_JIS8 = 17;

        /// <summary>
        /// Code types passed to DSH_Malloc.StrToTasmMem when a NOM text value is stored.
        /// </summary>
        private const int CODE_TYPE_EUC = 9302;
        private const int CODE_TYPE_SJIS = 9303;

        /// <summary>
        /// Replaced on every call and disposed before load_v returns.
        /// </summary>
        static TV_INFO v_info;

        public class_load_V()
        {

        }

        public static Int32 load_v(
            Int32 cmd,
            string vname,
            uint id,
            string cmd_buff,
            Int32 str_size,
            byte[] ch_buf,
            ref Int32 pos,
            ref string err_cmt)
        {
            v_info = new TV_INFO(id);

            v_info.vid = id;
            v_info.name = vname;
            // A cmd matching neither constant gets CATEG_DV here. The registration switch below
            // handles only the three constants, so such a cmd registers nothing.
            if (cmd == SEARCH_S2F29)
            {
                v_info.categ = CATEG_EC;
            }
            else if (cmd == SEARCH_S1F4)
            {
                v_info.categ = CATEG_SV;
            }
            else
            {
                v_info.categ = CATEG_DV;
            }

            OutLog("v name = " + vname);

            string ret_str = "";
            byte[] reply = new byte[256];
            // Starts negative; only reaching str_size sets it to 0.
            int err = -1;

            int[] ret_int = new int[1];
            int buf_len = 0;
            int list_counter = 0;
            int sub_cmd;
            // Index of the limit slot added by the latest LMTID.
            int lmt_idx = 0;
            // Set when a value would run past the buffer or a list is full. It, or a negative err,
            // ends the loop.
            bool data_short = false;

            for (; ; )
            {
                if (pos >= str_size)
                {
                    err = 0;
                    break;
                }
                OutLine(ch_buf, pos, str_size);

                // Reads the 4-character tag at pos; an empty result ends the parse.
                ret_str = class_str.get_str_from_ch(ch_buf, ref pos, 4, str_size);
                if (ret_str == "")
                {
                    err = -1;
                    err_cmt = "command not found";
                    break;
                }
                sub_cmd = class_vconf.identify_sub_cmd(ret_str);
                if (sub_cmd < 0)
                {
                    err = -1;
                    err_cmt = "sub command parameter name error";
                    OutLog(err_cmt);
                    break;
                }

                OutLog("   str0=" + ret_str);

                IntPtr memptr = IntPtr.Zero;
                int i;

                switch (sub_cmd)
                {
                    // The name read from the buffer replaces vname.
                    case SEARCH_N2VNAM:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            v_info.name = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;
                    // The number read becomes the format. MIN, MAX, LMTLO, LMTUP and NOM use it to
                    // decode their values, so N2FMT has to come before them. An LMTID also copies
                    // the format when it first creates v_info.limit.
                    case SEARCH_N2FMT:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            v_info.format = buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;
                    // N2ASZ sets all three sizes, while MAXASZ changes only max_asize. N2ASZ 4
                    // then MAXASZ 10 leaves asize 4 and max_asize 10, while the reverse order ends
                    // with max_asize 4.
                    case SEARCH_N2ASZ:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            v_info.asize = buf_len;
                            v_info.max_asize = buf_len;
                            v_info.min_asize = buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;
                    case SEARCH_MAXASZ:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            v_info.max_asize = buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;
                    case SEARCH_UNITS:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            // A zero length leaves units unchanged. A failure here sets err_cmt
                            // and ends the parse like any other negative err.
                            if (buf_len > 0)
                            {
                                v_info.units = class_str.get_str_from_ch(ch_buf, ref pos, buf_len, str_size);
                            }
                        }
                        else
                        {
                            err_cmt = "command form length error";
                        }
                        break;
                    // Needs link_vname_list, which only an ARRAY NOM with a positive count
                    // creates, plus a free slot in it. After NOM 3, a fourth LNKVN fails with
                    // data_short set.
                    case SEARCH_LNKVN:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (v_info.link_vname_list == null ||
                            v_info.link_v_count >= v_info.link_vname_list.Length)
                        {
                            err = -1;
                            err_cmt = "command form length error";
                            data_short = true;
                        }
                        else
                        {
                            v_info.link_vname_list[v_info.link_v_count++] = class_str.get_str_from_ch(ch_buf, ref pos, buf_len, str_size);
                        }
                        break;
                    // Creates v_info.limit on first use, taking vid and format as they are now.
                    // Each LMTID then adds one slot without raising limitid_count. The count rises
                    // only in LMTUP, so each limit is given as LMTID, then LMTLO, then LMTUP.
                    case SEARCH_LMTID:
                        if (v_info.limit == null)
                        {
                            v_info.limit = new TLIMIT_INFO();
                            v_info.limit.limitid_count = 0;
                            v_info.limit.limitid_list = new TLIMIT_ID_INFO[0];
                            v_info.limit.vid = v_info.vid;
                            v_info.limit.format = v_info.format;
                        }
                        lmt_idx = v_info.limit.limitid_count;
                        Array.Resize(ref v_info.limit.limitid_list, lmt_idx + 1);
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            v_info.limit.limitid_list[lmt_idx] = new TLIMIT_ID_INFO();
                            v_info.limit.limitid_list[lmt_idx].limit_id = class_data_lib.make_int_by_bytearray(ch_buf, ref pos, buf_len);
                        }
                        break;
                    case SEARCH_LMTLO:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        // The slot at limitid_count must exist, meaning an LMTID has added it and
                        // no LMTUP has closed it. After one LMTID the count is 0 and the length 1,
                        // so LMTLO writes slot 0. After the LMTUP the count is 1, and another
                        // LMTLO without a new LMTID fails.
                        if (err >= 0 && (v_info.limit == null ||
                            v_info.limit.limitid_count >= v_info.limit.limitid_list.Length))
                        {
                            err = -1;
                            err_cmt = "command form length error";
                            data_short = true;
                        }
                        if (err >= 0)
                        {
                            // Decodes buf_len bytes by format into memory that memptr then points
                            // to.
                            err = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, buf_len, v_info.format, ref memptr);
                            if (err >= 0)
                            {
                                v_info.limit.limitid_list[v_info.limit.limitid_count].lowerdb = memptr;
                            }
                        }
                        break;
                    case SEARCH_LMTUP:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0 && (v_info.limit == null ||
                            v_info.limit.limitid_count >= v_info.limit.limitid_list.Length))
                        {
                            err = -1;
                            err_cmt = "command form length error";
                            data_short = true;
                        }
                        if (err >= 0)
                        {
                            err = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, buf_len, v_info.format, ref memptr);
                            if (err >= 0)
                            {
                                v_info.limit.limitid_list[v_info.limit.limitid_count].upperdb = memptr;
                                // This completes the slot, so the next LMTLO or LMTUP needs a new
                                // LMTID.
                                v_info.limit.limitid_count++;
                            }
                        }
                        break;
                    case SEARCH_NOM:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        // The value must lie inside both str_size and the array before its bytes
                        // are copied.
                        if (err >= 0 && !in_buffer(ch_buf, pos, buf_len, str_size))
                        {
                            err = -1;
                            err_cmt = "command form length error";
                            data_short = true;
                        }
                        if (err >= 0)
                        {
                            i = v_info.format;
                            OutLine(ch_buf, pos, str_size);
                            char[] r_buf = new char[buf_len];
                            for (int x = 0; x < buf_len; x++)
                            {
                                // Each byte becomes one char with the same code.
                                r_buf[x] = (char)ch_buf[pos + x];
                            }
                            pos += buf_len;
                            string str2 = new string(r_buf);
                            if (i == DATAFMT_ASCII || 
                                i == DATAFMT_JIS8)
                            {
                                // nominal and value each get their own memory, built from the same
                                // text with different code types.
                                v_info.nominal = DSH_Malloc.StrToTasmMem(str2, CODE_TYPE_EUC);
                                v_info.value = DSH_Malloc.StrToTasmMem(str2, CODE_TYPE_SJIS);
                            }
                            else if (i == DATAFMT_ARRAY)
                            {
                                // For ARRAY the text is a decimal element count, and
                                // non-numeric text ends the parse. A
                                // count of 3 gives asize 3 and room for 3 LNKVN names; zero or
                                // less sets asize 0 and allocates no link lists.
                                if (!int.TryParse(str2, out i))
                                {
                                    err = -1;
                                    err_cmt = "nominal value format error";
                                    data_short = true;
                                    // This break leaves only the switch; data_short then ends the
                                    // loop.
                                    break;
                                }
                                // nominal and value each get their own pointer from
                                // set_value_to_ptr with the count.
                                v_info.nominal = class_data_lib.set_value_to_ptr(i);
                                v_info.value = class_data_lib.set_value_to_ptr(i);
                                if (i > 0)
                                {
                                    v_info.asize = i;
                                    v_info.link_v_size = i;
                                    v_info.link_v_count = 0;
                                    v_info.link_vid_list = new uint[i];
                                    v_info.link_vname_list = new string[i];
                                }
                                else
                                {
                                    v_info.asize = 0;
                                }
                            }
                            else
                            {
                                // Any other format turns the text into data of that format, once
                                // for nominal and once for value.
                                v_info.nominal = class_data_lib.StringToFormatData(str2, v_info.format);
                                v_info.value = class_data_lib.StringToFormatData(str2, v_info.format);;
                            }
                        }
                        break;
                    case SEARCH_MIN:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            // Decoded with the format in force now, so a later N2FMT does not
                            // change it.
                            err = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, buf_len, v_info.format, ref memptr);
                            if (err >= 0)
                            {
                                v_info.min = memptr;
                                list_counter++;
                            }
                        }
                        break;
                    case SEARCH_MAX:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            err = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, buf_len, v_info.format, ref memptr);
                            if (err >= 0)
                            {
                                v_info.max = memptr;
                                list_counter++;
                            }
                        }
                        break;
                    case SEARCH_CENAM:
                        // Both lists are created on the first CENAM, with SEARCH_MAX_CENAM_COUNT
                        // slots each.
                        if (v_info.ce_count == 0)
                        {
                            v_info.ce_name_list = new string[SEARCH_MAX_CENAM_COUNT];
                            v_info.ceid_list = new uint[SEARCH_MAX_CENAM_COUNT];
                        }
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        // The name bytes must lie inside the buffer and a slot must be free;
                        // otherwise the parse stops.
                        if (err >= 0 &&
                            (!in_buffer(ch_buf, pos, buf_len, str_size) ||
                             v_info.ce_count >= v_info.ce_name_list.Length))
                        {
                            err = -1;
                            err_cmt = "command form length error";
                            data_short = true;
                        }
                        if (err >= 0)
                        {
                            byte[] reply2 = new byte[buf_len];
                            for (int x = 0; x < buf_len; x++)
                            {
                                reply2[x] = ch_buf[pos++];
                            }
                            // The bytes are decoded as Shift_JIS text.
                            v_info.ce_name_list[v_info.ce_count++] = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(reply2);
                        }
                        break;

                    // Tags with no case read nothing more, so the next pass takes the bytes after
                    // the tag as the next tag.
                    default:
                        break;
                }
                if (data_short || err < 0)
                {
                    break;
                }
            }

            // err is 0 here only when the whole buffer was read; a failed field or a full list
            // leads to -1.
            if (err >= 0)
            {
                switch (cmd)
                {
                    case SEARCH_S2F29:
                        v_info.categ = CATEG_EC;
                        // alloc_and_set comes first, then init_val_data_area adjusts value in
                        // v_info, and set stores the result. A failure in alloc_and_set skips both
                        // and returns -1.
                        err = EngAPI.M_EC.alloc_and_set(id, v_info);
                        if (err >= 0)
                        {
                            init_val_data_area(ref v_info);
                            err = EngAPI.M_EC.set(id, v_info);
                        }
                        else
                        {
                            err = -1;
                        }
                        break;
                    case SEARCH_S1F4:
                        v_info.categ = CATEG_SV;
                        err = EngAPI.M_SV.alloc_and_set(id, v_info  );
                        if (err >= 0)
                        {
                            init_val_data_area(ref v_info);
                            err = EngAPI.M_SV.set(id, v_info);
                        }
                        else
                        {
                            err = -1;
                        }
                        break;
                    case SEARCH_DV:
                        v_info.categ = CATEG_DV;
                        err = EngAPI.M_DV.alloc_and_set(id, v_info);
                        if (err >= 0)
                        {
                            init_val_data_area(ref v_info);
                            err = EngAPI.M_DV.set(id, v_info);
                        }
                        else
                        {
                            err = -1;
                        }
                        break;
                    default:
                        break;
                }
            }
            else
            {
                err = -1;
            }
            // v_info is disposed whether registration succeeded or not.
            v_info.Dispose();
            return (err);
        }

        //----------------------------------------------
        // data valiable init to load by var definition
        //----------------------------------------------
        public static void init_val_data_area(ref TV_INFO v_info)
        {
            // Gives v_info.value a starting value inside min and max where possible. An empty
            // value is filled from nominal or with zeros. A value outside the range is replaced by
            // nominal when nominal is inside it, else by min.
            int chk = 0;
            Int32 value_len = 0;

            // ASCII values are left as NOM stored them, with no size or range work.
            if (v_info.format == DATAFMT_ASCII)
            {
                return;
            }

            if (v_info.value == IntPtr.Zero)
            {
                // The buffer size is element size times max_asize, so an element size of 4 and
                // max_asize 3 give 12 bytes. A result of 0 leaves value empty.
                value_len = HSMS_LIB.get_data_fmt_size(v_info.format) * v_info.max_asize;
                if (value_len == 0)
                {
                    return;
                }
                if (v_info.nominal != IntPtr.Zero)
                {
                    // Copies one element of nominal into value.
                    class_data_lib.CopyPtrToFormatData(ref v_info.value, v_info.nominal, v_info.format, 1);
                }
                else
                {
                    // Marshal.AllocCoTaskMem does not clear memory, so the zero array is copied
                    // in.
                    byte[] data = new byte[value_len];

                    v_info.value = Marshal.AllocCoTaskMem(value_len);
                    Marshal.Copy(data, 0, v_info.value, value_len);
                }
            }

            // Without both min and max there is no range to check.
            if (v_info.min == IntPtr.Zero)
            {
                return;
            }
            if (v_info.max == IntPtr.Zero)
            {
                return;
            }

            chk = class_data_lib.prilavel_check_min_max(v_info.format, v_info.value, v_info.min, v_info.max, 1);
            // Either -2 or -3 counts as out of range; any other result keeps value as it is.
            if (chk == -3 || chk == -2)
            {
                if (v_info.nominal != IntPtr.Zero)
                {
                    chk = class_data_lib.prilavel_check_min_max(v_info.format, v_info.nominal, v_info.min, v_info.max, 1);
                    if (chk == -3 || chk == -2)
                    {
                        // nominal is also out of range, so min is used.
                        class_data_lib.CopyPtrToFormatData(ref v_info.value, v_info.min, v_info.format, 1);
                    }
                    else
                    {
                        class_data_lib.CopyPtrToFormatData(ref v_info.value, v_info.nominal, v_info.format, 1);
                    }
                }
                else
                {
                    class_data_lib.CopyPtrToFormatData(ref v_info.value, v_info.min, v_info.format, 1);
                }
            }

        }

        public static void OutLine(byte[] buff, int pos, int len)
        {
        }

        /// <summary>
        /// True when the len bytes from pos lie within both size and the array. Writing the sums as
        /// subtractions keeps pos + len from overflowing. With size 100 and pos 95, a len of 8
        /// fails since 8 &gt; 5.
        /// </summary>
        private static bool in_buffer(byte[] buff, int pos, int len, int size)
        {
            return (len >= 0 && pos >= 0 &&
                    len <= size - pos && len <= buff.Length - pos);
        }

        private static void OutLog(string str)
        {
        }
    }
}
