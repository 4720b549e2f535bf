/*
 * Parses a stream of process program records from ch_buf into a TPP_INFO and registers it with
 * EngAPI.M_PP under its ppid. Each record is a 4-character sub-command name followed by an 8-digit
 * hex field, which for ID and PPBO is a length followed by that many characters. FORM always fixes
 * the format to ASCII, while SIZE and PPBO both set asize. The result is the first negative parse
 * result, or otherwise the value returned by set.
 */
using System;


using System.Windows.Forms;


namespace CYVADOR
{
    class class_load_PP
    {

        /// <summary>
        /// Replaced on each load_pp call, so it holds the most recently parsed program.
        /// </summary>
        private static TPP_INFO pp_info = null;

        public static int load_pp(int cmd, string vname, uint xid, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt)
        {
            pp_info = new TPP_INFO();

            string sstr;

            int ret = 0, hval = 0;
            int cmdn;

            while (true)
            {
                // Reaching str_size ends the parse with success; an empty stream still registers a
                // default record.
                if (pos >= str_size)
                {
                    ret = 0;
                    break;
                }
                OutLine(ch_buf, pos, str_size);

                sstr = class_str.get_str_from_ch(ch_buf, ref pos, 4, str_size);
                if (sstr == "")
                {
                    ret = -1;
                    err_cmt = "command not found";
                    break;
                }

                cmdn = class_vconf.identify_sub_cmd(sstr);
                if (cmdn < 0)
                {
                    ret = -1;
                    err_cmt = "command parameter name error";
                    break;
                }

                //----------
                IntPtr ptr = IntPtr.Zero;

                switch (cmdn)
                {
                    // ppid and name both take the trimmed id text. A failed length read aborts the
                    // parse without setting err_cmt.
                    case class_vconf.SCMD_ID:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        // Names and bodies are read with str_size as the limit.
                        sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
                        if (sstr == "")
                        {
                            ret = -1;
                            err_cmt = "command not found";
                        }
                        else
                        {
                            pp_info.ppid = sstr.Trim();
                            pp_info.name = pp_info.ppid;
                        }
                        break;
                    // The hex value is only validated; the format is always set to ICODE_A.
                    case class_vconf.SCMD_FORM://format
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        else
                        {
                            pp_info.format = HSMS.ICODE_A;
                        }
                        break;
                    // asize is overwritten by any later PPBO record, so the value that counts
                    // depends on which of the two comes last.
                    case class_vconf.SCMD_SIZE://size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        else
                        {
                            pp_info.asize = hval;
                        }
                        break;
                    case class_vconf.SCMD_MSIZ://a_size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        else
                        {
                            
                        }
                        break;
                    
                    // The body is trimmed and asize becomes its length in bytes as computed by
                    // class_str.get_str_byte_length, replacing any earlier SIZE value.
                    case class_vconf.SCMD_PPBO:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
                        if (sstr == "")
                        {
                            ret = -1;
                            err_cmt = "command not found";

                        }
                        else
                        {
                            pp_info.ppbody = sstr.Trim();
                            //文字列として登録する場合使用
                            pp_info.asize = class_str.get_str_byte_length(pp_info.ppbody);
                        }
                        break;
                    default:
                        break;
                }
                if (ret < 0)
                {
                    break;
                }

            }
            // Registration only runs when the whole stream parsed without a negative result.
            if (ret == 0)
            {
                ret = EngAPI.M_PP.set(pp_info.ppid, pp_info);
            }





            // Returns the parse or registration result.
            return ret;
        }

        /// <summary>
        /// Called before every record but has an empty body, so it has no effect.
        /// </summary>
        public static void OutLine(byte[] buff, int pos, int len)
        {


        }
    }
}
