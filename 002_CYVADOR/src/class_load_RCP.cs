/*
 * Parses a stream of recipe records from ch_buf into a TRCP_INFO with a list of attributes and
 * registers it with EngAPI.M_RCP under its rcpid. PNAM appends an attribute, and PVAL keeps its
 * raw text in bin_data. FORM then sets that attribute's format, and SIZE sets asize and converts
 * bin_data with StringToFormatData using the format already set. The expected order is PNAM, PVAL,
 * FORM, SIZE, because a SIZE record read before FORM converts the data with the previous format
 * value. Negative results are returned, and any other result becomes 0.
 */
using System;

using System.Windows.Forms;


namespace CYVADOR
{
    public class class_load_RCP
    {

        /// <summary>
        /// Replaced on each load_rcp call, so it holds the most recently parsed recipe.
        /// </summary>
        private static TRCP_INFO rcp_info = null;

        public static int load_rcp(int cmd, string vname, uint xid, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt)
        {
            rcp_info = new TRCP_INFO();

            string sstr;

            int ret = 0, hval = 0;
            // current_cmd is never reset. Once any PVAL record has been read, FORM and SIZE
            // records apply to whichever attribute tmp_vid points at, using the latest bin_data.
            int current_cmd = 0;
            int tmp_vid = 0;
            int tmp_size = 0;
            int cmdn;
            string bin_data = "";
            while (true)
            {
                if (pos >= str_size)
                {
                    ret = 0;
                    break;
                }
                OutLine(ch_buf, pos, str_size);

				sstr = class_str.get_str_from_ch(ch_buf, ref pos, 4, str_size);
				if(sstr == "") 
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
                    // A failed length read aborts the parse without setting err_cmt, as in ID,
                    // PPBO, COUN, PNAM and PVAL.
                    case class_vconf.SCMD_NAME:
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
							rcp_info.name = sstr.Trim();
						}
						break;
                    // An ID record also overwrites name, so NAME only survives if it comes after
                    // the ID.
                    case class_vconf.SCMD_ID:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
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
                            rcp_info.rcpid = sstr.Trim();
                            rcp_info.name = rcp_info.rcpid;
                        }
						break;
                    case class_vconf.SCMD_FORM://format
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        else
                        {
                            // Format and size apply only after a parameter-data record has set
                            // current_cmd to SCMD_PVAL. They go to the most recent attribute, tmp_vid.
                            if (current_cmd == class_vconf.SCMD_PVAL)
                                rcp_info.attr_list[tmp_vid].format = hval;
                        }
						break;
                    // Example: PNAM "TEMP", PVAL "100", FORM f, SIZE 1 gives attr_list[0] with
                    // format f, asize 1, and attrdata converted from "100" in format f.
                    case class_vconf.SCMD_SIZE://size
						ret = class_str.get_hexdata_from_str( ch_buf, ref pos, 8, str_size, ref hval);
						if(ret < 0)
						{
                            err_cmt = "command form length error";
                            ret = -1;
                        }
                        else
                        {
                            if (current_cmd == class_vconf.SCMD_PVAL) { 
                                rcp_info.attr_list[tmp_vid].asize = hval;
                                rcp_info.attr_list[tmp_vid].attrdata = class_data_lib.StringToFormatData(bin_data, rcp_info.attr_list[tmp_vid].format);
                            }
                        }
                        break;
                    // The trimmed text becomes the recipe body.
                    case class_vconf.SCMD_PPBO:
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        else
                        {

                            sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);

                            if (sstr == "")
                            {
                                ret = -1;
                                err_cmt = "command not found";

                            }
                            else
                            {
                                rcp_info.rcpbody = sstr.Trim();
                            }
                        }
                        break;

                    // tmp_size records the declared count, and tmp_vid is reset to -1 so the next
                    // PNAM record fills index 0.
                    case class_vconf.SCMD_COUN://入力status 体構造判定

                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
						if(ret < 0)
						{
							break;
                        }
						tmp_size = hval;
                        tmp_vid = -1;
                        break;
                    // Each PNAM record grows attr_list by one slot. When tmp_vid reaches 0 the
                    // list is recreated empty first.
                    case class_vconf.SCMD_PNAM://parameter
                        ret = class_str.get_hexdata_from_str(ch_buf, ref pos, 8, str_size, ref hval);
                        if (ret < 0)
                        {
                            break;
                        }
                        tmp_vid++;

                        if (tmp_vid == 0)
                        {
                            rcp_info.attr_list = new TRCP_ATTR[0];
                        }
                        Array.Resize(ref rcp_info.attr_list, rcp_info.para_count + 1);
                        sstr = class_str.get_str_from_ch(ch_buf, ref pos, hval, str_size);
                        if (sstr == "")
                        {
                            ret = -1;
                            err_cmt = "command not found";
                        }
                        else
                        {
                            rcp_info.attr_list[tmp_vid] = new TRCP_ATTR();
                            // The attribute id is stored without trimming, unlike the recipe name
                            // and id.
                            rcp_info.attr_list[tmp_vid].attrid = sstr;
                            
                            rcp_info.para_count++;

                        }

                        break;
                    // The raw value text is held in bin_data until a SIZE record converts it.
                    case class_vconf.SCMD_PVAL://parameter data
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
                            bin_data = sstr;
                            current_cmd = cmdn;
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
                ret = EngAPI.M_RCP.set(rcp_info.rcpid, rcp_info);
            }





            // Negative results pass through unchanged, and any positive value from set is reported
            // as 0.
            return ret < 0 ? ret : 0;
        }

        /// <summary>
        /// Called before every record but has an empty body, so it has no effect.
        /// </summary>
        public static void OutLine(byte[] buff, int pos, int len)
        {


        }
    }
}
