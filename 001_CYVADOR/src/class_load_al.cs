/*
 * Parses one entry from a byte buffer of tagged fields into a fresh TAL_INFO and registers it with
 * EngAPI.M_AL. load_al walks the buffer from pos. Each field starts with a 4-character tag that
 * class_vconf.identify_sub_cmd maps to a number, and get_hexdata_from_str then reads an
 * 8-character number into buf_len that gives the size or value of what follows. The loop ends at
 * str_size or on the first failed field. Only a buffer read to its end leads to alloc_and_set
 * followed by set.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    class class_load_AL
    {
        /// <summary>
        /// Numbers identify_sub_cmd returns for the tags this loader handles; any other
        /// non-negative number is passed over.
        /// </summary>
        private const Int32 SEARCH_ALNAM = 0;
        private const Int32 SEARCH_ALONCE = 15;
        private const Int32 SEARCH_ALOFFCE = 16;
        private const Int32 SEARCH_ALCD = 17;
        private const Int32 SEARCH_ALTX = 18;
        private const Int32 SEARCH_ALSTAT = 20;

        /// <summary>
        /// Shared by all calls. Each load_al replaces it, so it holds the last entry built.
        /// </summary>
        static TAL_INFO al_info;

        public static Int32 load_al(
            Int32 cmd,
            string vname,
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
            Int32 buf_len = 0;
            Int32 sub_cmd;

            // The name comes from vname and both other names start empty, so fields absent from
            // the buffer still have defined values.
            al_info = new TAL_INFO(id);

            al_info.alid = id;
            al_info.name = vname;
            al_info.ceoff_name = "";
            al_info.ceon_name = "";

            Int32 err = 0;

            for (; ; )
            {
                // Reaching str_size is the only normal end and the only path that sets err to 0
                // before registration.
                if (pos >= str_size)
                {
                    err = 0;
                    break;
                }
                OutLine(ch_buf, pos, str_size);

                // Reads the 4-character tag at pos; an empty result means no tag is there, and the
                // parse stops with err_cmt set.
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
                    err_cmt = "command parameter name error";
                    break;
                }
                // A tag number that no case matches reads nothing else, so the next pass takes the
                // following bytes as the next tag.
                switch (sub_cmd)
                {
                    case SEARCH_ALNAM:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            al_info.name = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            // pos is moved past the buf_len bytes of the string.
                            pos += buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;

                    case SEARCH_ALCD:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            ret_int = class_data_lib.make_byte_array_to_int(ch_buf, ref pos, str_size, buf_len);
                            // A negative result leaves alcd at its earlier value and does not stop
                            // the parse.
                            if (ret_int >= 0)
                            {
                                al_info.alcd = (uint)ret_int;
                            }
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;

                    case SEARCH_ALTX:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            al_info.altx = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            pos += buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;

                    case SEARCH_ALONCE:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            al_info.ceon_name = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            pos += buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;

                    case SEARCH_ALOFFCE:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            al_info.ceoff_name = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            pos += buf_len;
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;

                    case SEARCH_ALSTAT:
                        err = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err >= 0)
                        {
                            ret_int = class_data_lib.make_byte_array_to_int(ch_buf, ref pos, str_size, buf_len);
                            if (ret_int >= 0)
                            {
                                // enabled takes the value as read; a negative result leaves it
                                // unchanged.
                                al_info.enabled = ret_int;
                            }
                        }
                        else
                        {
                            err_cmt = "command form length error"; err = -1;
                        }
                        break;
                }
                // Any negative err from a case ends the loop, with err_cmt already set by that
                // case.
                if (err < 0)
                {
                    break;
                }
            }
            if (err == 0)
            {
                // set runs only after alloc_and_set returns a non-negative result for id.
                err = EngAPI.M_AL.alloc_and_set(id, al_info);
                if (err >= 0)
                {
                    err = EngAPI.M_AL.set(id, al_info);
                }
            }

            return (0);
        }

        public static void OutLine(byte[] buff, Int32 pos, Int32 len)
        {
        }
    }
}
