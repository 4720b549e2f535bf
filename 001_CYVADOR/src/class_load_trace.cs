/*
 * Parses one entry from a tagged byte buffer into a new TTRACE_INFO and registers it with
 * EngAPI.M_TRACE under its trid string. Each field is a 4-character tag mapped by
 * identify_sub_cmd. Most tags then read a number into buf_len, through either get_hexdata_from_str
 * or get_decimanldata_from_str. TRSC and TRSV work as a pair: TRSC sets how many TRSV names may
 * follow, and EngAPI.M_SV.get_id_by_name turns each TRSV name into an id, so each named entry must
 * already be known to M_SV. The first failed field ends the parse, and a negative value is
 * returned.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    class class_load_TRACE
    {
        /// <summary>
        /// Numbers identify_sub_cmd returns for the tags handled below.
        /// </summary>
        private const int SEARCH_TRID = 1;
        private const int SEARCH_TRFMT = 2;
        private const int SEARCH_TRTXT = 3;
        private const int SEARCH_TRAOV = 4;
        private const int SEARCH_TRASV = 5;
        private const int SEARCH_TRSC = 6;
        private const int SEARCH_TRPFAT = 30;
        private const int SEARCH_TRTSP = 31;
        private const int SEARCH_TRRSP = 32;
        private const int SEARCH_TRSV = 33;
        private const int SEARCH_TRSIZE = 43;
        private const int DATAFMT_ASCII = 16;

        /// <summary>
        /// Replaced on every call; holds the last entry built.
        /// </summary>
        static TTRACE_INFO tr_info;
        public static Int32 load_trace(
            Int32 cmd,
            string vname,
            string cmd_buff,
            Int32 str_size,
            byte[] ch_buf,
            ref Int32 pos,
            ref string err_cmt)
        {
            string ret_str = "";
            int[] err = new int[1];
            int buf_len = 0;
            // Capacity for TRSV names, set by the latest TRSC; it is 0 until one is read.
            int sv_max = 0;
            int sub_cmd;
            uint _vid;

            tr_info = new TTRACE_INFO();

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
                    case SEARCH_TRID:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // Reads buf_len characters; empty text ends the parse.
                            ret_str = class_str.get_str_from_ch(ch_buf, ref pos, buf_len, str_size);
                            if (ret_str == "")
                            {
                                err[0] = -1;
                                err_cmt = "command not found";
                            }
                            else
                            {
                                tr_info.trid = ret_str.Trim();
                            }
                        }
                        break;

                    case SEARCH_TRFMT:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // The number read is not used; format is always set to DATAFMT_ASCII.
                            tr_info.format = DATAFMT_ASCII;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_TRTXT:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        // TRTXT and TRSIZE read their number only so that it is consumed; nothing
                        // is kept.
                        if (err[0] < 0)
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_TRSIZE:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] < 0)
                        {
                            err_cmt = "command form length error"; err[0] = -1;
                        }
                        break;

                    case SEARCH_TRPFAT:
                        // Two numbers are read in a row and only the second is kept. If the second
                        // reads 100, dsper_time is 100 and dsper is the text "100".
                        err[0] = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            err[0] = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                            if (err[0] >= 0)
                            {
                                tr_info.dsper_time = buf_len;
                                tr_info.dsper = buf_len.ToString();
                            }
                        }
                        break;

                    case SEARCH_TRTSP:
                        err[0] = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            tr_info.totsmp = buf_len;
                        }
                        break;

                    case SEARCH_TRRSP:
                        err[0] = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            tr_info.repgsz = buf_len;
                        }
                        break;

                    case SEARCH_TRSC:
                        err[0] = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            // Starts a new list: earlier TRSV ids are dropped, svid_count is 0 and
                            // sv_max becomes the count read. TRSC therefore has to come before its
                            // TRSV fields.
                            tr_info.svid_count = 0;
                            tr_info.svid_list = null;
                            sv_max = buf_len;
                        }
                        break;

                    case SEARCH_TRSV:
                        // A TRSV beyond the count set by TRSC fails with err -1 and ends the
                        // parse.
                        if (sv_max <= tr_info.svid_count)
                        {
                            err[0] = -1;
                        }
                        else
                        {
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
                                    _vid = 0;
                                    // The name must resolve to an id known to M_SV; a negative
                                    // result ends the parse.
                                    err[0] = EngAPI.M_SV.get_id_by_name(ret_str, ref _vid);
                                    if (err[0] >= 0)
                                    {
                                        tr_info.add_svid(_vid);
                                    }
                                }
                            }
                        }
                        break;

                    // TRAOV and TRASV read nothing further, so the next pass starts right after
                    // the tag.
                    case SEARCH_TRAOV:
                        break;

                    case SEARCH_TRASV:
                        break;
                }
                // Any negative err ends the loop, and the fields read so far are not registered.
                if (err[0] < 0) break;
            }
            if (err[0] == 0)
            {
                // Registration runs only when no field failed; a failed field or registration is
                // returned as -1.
                err[0] = EngAPI.M_TRACE.set(tr_info.trid, tr_info);
            }
            return (err[0]);
        }
        public static void OutLine(byte[] buff, Int32 pos, Int32 len)
        {
        }
    }
}
