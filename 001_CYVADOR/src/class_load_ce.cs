/*
 * Parses one entry from a tagged byte buffer into a new TCE_INFO and registers it with
 * EngAPI.M_CE. Fields are read as in the other loaders: a 4-character tag is mapped by
 * identify_sub_cmd, then get_hexdata_from_str puts a number in buf_len. CEST sets the enabled
 * flag, and each CERPT adds one name to a growing list. Once the buffer is read to its end, the
 * names are copied into an exactly sized rpname_list before alloc_and_set and set.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    class class_load_CE
    {
        private const Int32 SEARCH_CEST = 20;
        private const Int32 SEARCH_CERPT = 22;

        /// <summary>
        /// Replaced on every call, so it holds the last entry built.
        /// </summary>
        static TCE_INFO ce_info;

        public static Int32 load_ce(
            Int32 cmd,
            string rpname,
            UInt32 id,
            string cmd_buff,
            Int32 str_size,
            byte[] ch_buf,
            ref Int32 pos,
            ref string err_cmt)
        {
            string ret_str = "";
            Int32 ret_int = 0;
            IntPtr memptr = IntPtr.Zero;
            // One-element array used as a plain error holder.
            Int32[] err = new Int32[1];
            Int32 buf_len = 0;
            Int32 ix;
            Int32 sub_cmd;
            // Scratch list of names. It starts with 1024 slots and doubles when full, so the
            // 1025th name grows it to 2048.
            string[] rp_buf = new string[1024];
            Int32 rpname_count = 0;
            string rp_str;

            ce_info = new TCE_INFO(id);

            ce_info.ceid = id;
            ce_info.name = rpname;

            err[0] = 0;

            for (; ; )
            {
                if (pos >= str_size)
                {
                    err[0] = 0;
                    break;
                }
                OutLine(ch_buf, pos, str_size);

                ret_str = class_str.get_str_from_ch(ch_buf, ref pos, 4, str_size);
                if (ret_str == "")
                {
                    err[0] = -1;
                    err_cmt = "command not found";
                    break;
                }
                sub_cmd = class_vconf.identify_sub_cmd(ret_str);
                if (sub_cmd < 0)
                {
                    err[0] = -1;
                    err_cmt = "command parameter name error";
                    break;
                }
                switch (sub_cmd)
                {
                    case SEARCH_CEST:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            ret_int = class_data_lib.make_byte_array_to_int(ch_buf, ref pos, str_size, buf_len);

                            if (ret_int >= 0)
                            {
                                // Only the value 1 enables. 0 or any other non-negative value
                                // disables, and a negative value leaves enabled as it was.
                                if (ret_int == 1)
                                {
                                    ce_info.enabled = true;
                                }
                                else
                                {
                                    ce_info.enabled = false;
                                }
                            }
                        }
                        else
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_CERPT:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            rp_str = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            if (rpname_count >= rp_buf.Length)
                            {
                                Array.Resize(ref rp_buf, rp_buf.Length * 2);
                            }
                            rp_buf[rpname_count++] = rp_str;
                            // pos moves past the buf_len bytes of the name.
                            pos += buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;
                }
                if (err[0] < 0)
                {
                    break;
                }
            }
            if (err[0] == 0)
            {
                // With no CERPT fields, rp_count is 0 and rpname_list is left as the TCE_INFO
                // constructor set it.
                ce_info.rp_count = rpname_count;
                if (rpname_count > 0)
                {
                    ce_info.rpname_list = new string[rpname_count];
                    for (ix = 0; ix < rpname_count; ix++)
                    {
                        ce_info.rpname_list[ix] = rp_buf[ix];
                    }
                }
                // set runs only when alloc_and_set succeeded for id.
                err[0] = EngAPI.M_CE.alloc_and_set(id, ce_info);
                if (err[0] >= 0)
                {
                    err[0] = EngAPI.M_CE.set(id, ce_info);
                }
            }

            return (0);
        }

        public static void OutLine(byte[] buff, Int32 pos, Int32 len)
        {
        }
    }
}
