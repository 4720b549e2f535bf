/*
 * Parses one entry from a tagged byte buffer into a new TPP_INFO and registers it with EngAPI.M_PP
 * under its ppid string rather than a numeric id. Each field is a 4-character tag mapped by
 * identify_sub_cmd, followed by a number that get_hexdata_from_str places in buf_len. For PPID and
 * PPBD that number is the length of a text read right after it. The result is -1 on any failed
 * field, otherwise whatever M_PP.set returns.
 */
using System;

namespace CYVADOR
{
    class class_load_PP
    {
        private const Int32 SEARCH_PPID = 1;
        private const Int32 SEARCH_FMTVL = 2;
        private const Int32 SEARCH_PPSIZ = 3;
        private const Int32 SEARCH_PPBD = 40;
        private const Int32 SEARCH_PPSIZE = 43;
        private const Int32 DATAFMT_ASCII = 16;

        /// <summary>
        /// Replaced on every call; holds the last entry built.
        /// </summary>
        static TPP_INFO pp_info;

        public static Int32 load_pp(
            Int32 cmd,
            string vname,
            string cmd_buff,
            Int32 str_size,
            byte[] ch_buf,
            ref Int32 pos,
            ref string err_cmt)
        {
            string ret_str = "";
            IntPtr memptr = IntPtr.Zero;
            Int32[] err = new Int32[1];
            Int32 buf_len = 0;
            Int32 ix;
            Int32 sub_cmd;

            pp_info = new TPP_INFO();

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
                    case SEARCH_PPID:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // Reads buf_len characters. An empty result counts as a missing value
                            // and ends the parse.
                            ret_str = class_str.get_str_from_ch(ch_buf, ref pos, buf_len, str_size);
                            if (ret_str == "")
                            {
                                err[0] = -1;
                                err_cmt = "command not found";
                            }
                            else
                            {
                                pp_info.ppid = ret_str.Trim();
                                // name is a copy of the trimmed ppid.
                                pp_info.name = pp_info.ppid;
                            }
                        }
                        break;

                    case SEARCH_FMTVL:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // The number read is not used; format becomes DATAFMT_ASCII whatever
                            // it holds.
                            pp_info.format = DATAFMT_ASCII;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_PPSIZ:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // asize takes the number itself, and a later PPBD replaces it.
                            pp_info.asize = buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_PPSIZE:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        // The number is read only so that it is consumed; nothing is stored.
                        if (err[0] < 0)
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_PPBD:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            ret_str = class_str.get_str_from_ch(ch_buf, ref pos, buf_len, str_size);
                            if (ret_str == "")
                            {
                                err[0] = -1;
                                err_cmt = "command not found";
                            }
                            else
                            {
                                pp_info.ppbody = ret_str.Trim();
                                // asize is recomputed from the byte length of the trimmed body.
                                // With PPSIZ before PPBD the body length wins, and with PPSIZ
                                // after PPBD the PPSIZ number wins.
                                pp_info.asize = class_str.get_str_byte_length(pp_info.ppbody);
                            }
                        }
                        break;
                }
                // Any negative err ends the loop, and the fields read so far are not registered.
                if (err[0] < 0) break;
            }

            if (err[0] == 0)
            {
                // Registration runs only if no field failed.
                err [0] = EngAPI.M_PP.set(pp_info.ppid, pp_info);
            }
            return (err[0]);
        }
        public static void OutLine(byte[] buff, Int32 pos, Int32 len)
        {
        }
    }
}
