/*
 * Parses a stream of formatted process program records from ch_buf into a TFPP_INFO and registers
 * it with EngAPI.M_FPP under its fppid. Each record's 4-character name is mapped by
 * class_vconf.identify_sub_cmd to a sub-command, followed by an 8-digit hex field. CCOD records
 * append command codes and PPAR records append parameters to the latest code. FORM and SIZE
 * records are routed through current_cmd to whichever of those two was read last. Registration
 * happens only when the stream is consumed without a negative result.
 */
using System;

using System.Runtime.InteropServices;

using System.Windows.Forms;


namespace CYVADOR
{
    public class class_load_FPP
    {

        /// <summary>
        /// Replaced by a new record at the start of each load_fpp call, so it holds the most
        /// recently parsed program.
        /// </summary>
        private static TFPP_INFO pp_info = null;

        /// <summary>
        /// Each record is a 4-character sub-command name followed by an 8-digit hex field, usually
        /// a length and then that many characters. pos advances past everything consumed and is
        /// left at the failing record on error, which returns a negative value and sets err_cmt.
        /// </summary>
        public static int load_fpp(int cmd, string vname, uint xid, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt)
        {
            
            pp_info = new TFPP_INFO();

            string sstr;

            int ret = 0;
            int hval = 0;
            int tmp_vid = 0;
            int current_cmd = 0;
            int para_pos = 0;
            int body_size = 0;
            int para_num = 0;

            int cmdn;

            while (true)
            {
                // Reaching str_size ends the loop with success, so an empty stream still registers
                // a record with default fields.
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
                    // The hex field is a length and the next hval characters are the name, trimmed
                    // of surrounding whitespace.
                    case class_vconf.SCMD_NAME:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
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
                            pp_info.name = sstr.Trim();
                        }
                        break;
                    // An ID record also overwrites name, so NAME only survives if it comes after
                    // the ID.
                    case class_vconf.SCMD_ID:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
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
                            pp_info.fppid = sstr.Trim();
                            pp_info.name = pp_info.fppid;
                        }
                        break;
                    // The hex value goes to the latest command code when current_cmd is SCMD_CCOD,
                    // or to the latest parameter when it is SCMD_PPAR. Before any CCOD record
                    // current_cmd is 0 and the value is discarded.
                    case class_vconf.SCMD_FORM://format
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                            break;
                        }
                        switch (current_cmd)
                        {
                            case class_vconf.SCMD_ID:
                                break;
                            case class_vconf.SCMD_CCOD:
                                pp_info.ccode_list[tmp_vid].ccode_fmt = hval;
                                break;
                            case class_vconf.SCMD_PPAR:
                                pp_info.ccode_list[tmp_vid].para_list[para_pos].para_fmt = hval;
                                break;
                        }
                        break;
                    // Routed the same way as FORM, but it sets ccode_size or para_size.
                    case class_vconf.SCMD_SIZE://size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                            break;
                        }
                        switch (current_cmd)
                        {
                            case class_vconf.SCMD_ID:
                                break;
                            case class_vconf.SCMD_CCOD:
                                pp_info.ccode_list[tmp_vid].ccode_size = hval;
                                break;
                            case class_vconf.SCMD_PPAR:
                                pp_info.ccode_list[tmp_vid].para_list[para_pos].para_size = hval;
                                break;
                        }
                        break;
                    // The hex field is validated and consumed, and every branch discards it.
                    case class_vconf.SCMD_MSIZ://a_size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                            break;
                        }
                        switch (current_cmd)
                        {
                            case class_vconf.SCMD_ID:
                                break;
                            case class_vconf.SCMD_CCOD:
                                break;
                            case class_vconf.SCMD_PPAR:
                                break;
                        }
                        break;
                    // A failed length read aborts the parse here but leaves err_cmt as it was.
                    case class_vconf.SCMD_MDLN:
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
                            pp_info.mdln = sstr.Trim();
                        }
                        break;
                    case class_vconf.SCMD_SOFT:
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
                            pp_info.softrev = sstr.Trim();
                        }
                        break;
                    // COUN resets tmp_vid to -1, so the next CCOD record lands at index 0 of a
                    // newly created list.
                    case class_vconf.SCMD_COUN://体構造
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        //PPBODYに必要なバッファサイズ
                        body_size = hval;
                        tmp_vid = -1;
                        para_num = 0;
                        break;
                    // Example: COUN followed by two CCOD records gives tmp_vid values 0 and 1 and
                    // ccode_count 2. The list grows by one slot per record through Array.Resize.
                    case class_vconf.SCMD_CCOD:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                            break;
                        }
                        tmp_vid++;
                        if (tmp_vid == 0)
                        {
                            pp_info.ccode_list = new TFPP_CCODE[0];
                        }
                        Array.Resize(ref pp_info.ccode_list, pp_info.ccode_count + 1);
                        sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
                        if (sstr == "")
                        {
                            ret = -1;
                            err_cmt = "command not found";
                        }
                        else
                        {
                            pp_info.ccode_list[tmp_vid] = new TFPP_CCODE();
                            // The code text is copied into unmanaged memory with
                            // StringToCoTaskMemAnsi, which must be released with
                            // Marshal.FreeCoTaskMem.
                            pp_info.ccode_list[tmp_vid].ccode = Marshal.StringToCoTaskMemAnsi(sstr);
                            pp_info.ccode_count++;


                            // current_cmd changes only after a successful read, so later FORM and
                            // SIZE records target this code.
                            current_cmd = cmdn;
                        }
                        break;
                    // para_pos is set to -1 so that the next PPAR record fills index 0 of the
                    // latest command code's parameter list.
                    case class_vconf.SCMD_PCOU://ccode内のparaの個数 
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        para_num = hval;
                        para_pos = -1;
                        break;
                    // Parameters are appended to ccode_list[tmp_vid], so they need a preceding
                    // CCOD record to attach to.
                    case class_vconf.SCMD_PPAR:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                            break;
                        }
                        para_pos++;
                        if (para_pos == 0)
                        {
                            pp_info.ccode_list[tmp_vid].para_list = new TFPP_PARA[0];
                        }

                        Array.Resize(ref pp_info.ccode_list[tmp_vid].para_list, pp_info.ccode_list[tmp_vid].para_count + 1);
                        sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
                        if (sstr == "")
                        {
                            ret = -1;
                            err_cmt = "command not found";
                        }
                        else
                        {
                            pp_info.ccode_list[tmp_vid].para_list[para_pos] = new TFPP_PARA();
                            // Like the command code text, the parameter text is held in CoTaskMem
                            // memory.
                            pp_info.ccode_list[tmp_vid].para_list[para_pos].para = Marshal.StringToCoTaskMemAnsi(sstr);
                            pp_info.ccode_list[tmp_vid].para_count++;
                            current_cmd = cmdn;
                        }
                        break;
                    default:
                        break;
                }
                // Any negative result stops the parse at once, and no registration follows.
                if (ret < 0)
                {
                    break;
                }
            }
            // When set fails, its negative value is returned and err_cmt reports the registration
            // error.
            if (ret == 0)
            {
                ret = EngAPI.M_FPP.set(pp_info.fppid, pp_info);
                if (ret < 0)
                {
                    err_cmt = "fpp registration error";
                }
            }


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
