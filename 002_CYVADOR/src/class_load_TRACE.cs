/*
 * Parses a stream of trace records from ch_buf into a TTRACE_INFO named vname and registers it
 * with EngAPI.M_TRACE under its trid. ID and SVNA records carry a hex length followed by text.
 * DSPE, TOTS, REPG and COUN read 8-character decimal fields through get_decimanldata_from_str.
 * COUN sets how many SVNA records may follow and clears the variable list. Each SVNA record
 * resolves a status variable name to its id through EngAPI.M_SV and appends the id.
 */
using System;


using System.Windows.Forms;


namespace CYVADOR
{
	public class class_load_TRACE
	{

        /// <summary>
        /// Replaced on each load_trace call, so it holds the most recently parsed trace.
        /// </summary>
        private static TTRACE_INFO tr_info = null;

        public static int load_trace(int cmd, string vname, uint xid, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt)
        { 

            tr_info = new TTRACE_INFO();
            // The name comes from vname, and ID records set only trid.
            tr_info.name = vname;

            string sstr;

            int ret = 0;
            int hval = 0;
            int id = 0;


            int cmdn;

    
            while (true)
            {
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
                    err_cmt =  "command not found";
                    break;
                }

                cmdn = class_vconf.identify_sub_cmd(sstr);
                if (cmdn < 0)
                {
                    ret = -1;
                    err_cmt =  "command parameter name error";
                    break;
                }

                //----------
                IntPtr ptr = IntPtr.Zero;
                switch (cmdn)
                {
                    case class_vconf.SCMD_ID:
                        ret = class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref hval);
						if(ret < 0)
						{
							break;
						}
						sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
						if(sstr == "") 
						{
                            ret = -1;
							err_cmt =  "command not found";
                        }
                        else
                        {
                            tr_info.trid = sstr.Trim();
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
                            tr_info.format = HSMS.ICODE_A;
                        }
                        break;
                    // SIZE and MSIZ values are validated and consumed, then discarded.
                    case class_vconf.SCMD_SIZE://size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        break;
                    case class_vconf.SCMD_MSIZ://a_size
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        break;



                    // Two decimal fields are read and the second overwrites the first. The second
                    // field sets dsper_time and a zero-padded dsper string, so 150 becomes
                    // "00000150".
                    case class_vconf.SCMD_DSPE:
                        ret = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        tr_info.dsper_time = hval;
                        tr_info.dsper =  hval.ToString();
                        tr_info.dsper = tr_info.dsper.PadLeft(8, '0');
                        break;
                    // TOTS and REPG each store one decimal field as totsmp and repgsz.
                    case class_vconf.SCMD_TOTS:
                        ret = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        tr_info.totsmp = hval;
                        break;
                    case class_vconf.SCMD_REPG:
                        ret = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        tr_info.repgsz = hval;
                        break;


                    // COUN's decimal value is kept in id as the limit for the SVNA records that
                    // follow, and svid_count and svid_list are cleared.
                    case class_vconf.SCMD_COUN:
                        ret = class_str.get_decimanldata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }

                        tr_info.svid_count = 0;
                        tr_info.svid_list = null;

                        id = hval;

                        break;
                    case class_vconf.SCMD_SVNA:
                        // The SVNA record fails with -1 and no err_cmt when id is not greater than
                        // svid_count. With no earlier COUN record, id is 0.
                        if (id <= tr_info.svid_count)
                        {
                            ret =  -1;
                            break;
                        }
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
						if(ret < 0)
						{
							break;
						}
						sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
						if(sstr == "")      
						{
                            ret =  -1;
							err_cmt =  "command not found";
                        }
                        else
                        {
                            uint _sv = 0;
                            // A name that M_SV cannot resolve returns a negative result, which
                            // aborts the whole load.
                            ret = EngAPI.M_SV.get_id_by_name(sstr, ref _sv);
                            if (ret < 0)
                            {
                                break;
                            }
                            tr_info.add_svid(_sv);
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
                ret = EngAPI.M_TRACE.set(tr_info.trid, tr_info);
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
