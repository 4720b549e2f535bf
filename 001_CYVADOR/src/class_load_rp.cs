/*
 * Parses one entry from a tagged byte buffer into a new TRP_INFO and registers it with
 * EngAPI.M_RP. Each RPCNT field adds one name to a list. Once the buffer is read to its end, the
 * names go into an exactly sized vname_list before alloc_and_set and set. Other known tags are
 * passed over without reading their values.
 */
using System;
using System.Windows.Forms;
namespace CYVADOR
{
    class class_load_RP
    {
        private const Int32 SEARCH_RPCNT = 21;

        /// <summary>
        /// Replaced on every call; holds the last entry built.
        /// </summary>
        static TRP_INFO rp_info;

        public static Int32 load_rp(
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
            IntPtr memptr = IntPtr.Zero;
            Int32[] err = new Int32[1];
            Int32 buf_len = 0;
            Int32 ix;
            Int32 sub_cmd;
            // Starts with 2048 slots and doubles when full, so the 2049th name grows it to 4096.
            string[] vname_buf = new string[2048];
            Int32 v_size = 0;
            string v_name;

            rp_info = new TRP_INFO(id);
            rp_info.rpid = id;
            rp_info.name = vname;

            err[0] = 0;

            for (; ; )
            {
                if (pos >= str_size)
                {
                    err[0] = 0;
                    break;
                }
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
                    case SEARCH_RPCNT:
                        err[0] = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref buf_len);
                        if (err[0] >= 0)
                        {
                            v_name = class_data_lib.byte_array_to_string(ch_buf, ref pos, str_size, buf_len);
                            if (v_size >= vname_buf.Length)
                            {
                                Array.Resize(ref vname_buf, vname_buf.Length * 2);
                            }
                            vname_buf[v_size++] = v_name;
                            // pos moves past the buf_len bytes of the name just read.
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
                // With no RPCNT fields, v_count is 0 and vname_list keeps the value the TRP_INFO
                // constructor gave it.
                rp_info.v_count = v_size;
                if (v_size > 0)
                {
                    rp_info.vname_list = new string[v_size];
                    for (ix = 0; ix < v_size; ix++)
                    {
                        rp_info.vname_list[ix] = vname_buf[ix];
                    }
                }
                // set runs only after alloc_and_set succeeds for id.
                err[0] = EngAPI.M_RP.alloc_and_set(id, rp_info);
                if (err[0] >= 0)
                {
                    err[0] = EngAPI.M_RP.set(id, rp_info);
                }
            }

            return (0);
        }
        public static void OutLine(byte[] buff, Int32 pos, Int32 len)
        {
        }
    }
}
