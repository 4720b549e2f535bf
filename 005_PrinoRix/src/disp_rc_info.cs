/*
 * Writes remote-command parameter sets and their error replies to DshLog as indented text, one
 * OutLog call per line. List-format values print their link count and then each linked item, and
 * every value is turned into text from its raw data, format and size by
 * class_dsh_lib.ptr_to_string_by_format.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_rc_info
{
	
	
	/// <summary>
	/// Every line goes through here, so each log entry ends in a newline.
	/// </summary>
	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
	public static void disp_TRCMD_INFO(TRCMD_INFO info)
	{
		string val;
		OutLog("----- TRCMD_INFO Class Information -----");
		OutLog("    rcmd       = " + info.cmd);
		OutLog("    para count = " + info.count.ToString());
		for(int i=0; i<info.count; i++)
		{
			OutLog("      " + i.ToString() + 
			            ". cp name = " + info.list[i].name);
			// For a list, the cp val line shows the number of linked items instead of a value, and
			// the items follow below.
			if(info.list[i].val_data.format == HSMS.ICODE_L)
			{
				val = info.list[i].val_data.link_count.ToString();
			}
			else
			{
				val = class_dsh_lib.ptr_to_string_by_format(
					info.list[i].val_data.value,
					info.list[i].val_data.format,
					info.list[i].val_data.size);
			}
			OutLog("         cp val  = " + val);
			if (info.list[i].val_data.format == HSMS.ICODE_L)
			{
				for(int k=0; k<info.list[i].val_data.link_size; k++)
				{
					val = class_dsh_lib.ptr_to_string_by_format(
						info.list[i].val_data.link_list[k].value,
						info.list[i].val_data.link_list[k].format,
						info.list[i].val_data.link_list[k].size);
					OutLog("        " + k.ToString() + ". value = " + val);
				}
			}
		}
		OutLog("");
	}

	public static void disp_TRCMD_ERR_INFO(TRCMD_ERR_INFO info)
	{
		OutLog("----- TRCMD_ERR_INFO Class Information -----");
		OutLog("    hcack  = " + info.hc_ack.ToString());
		OutLog("    count  = " + info.err_count.ToString());
		for(int i=0; i<info.err_count; i++)
		{
			OutLog("      " + i.ToString() + 
			          ". cp_name = " + info.err_list[i].cp_name);
			OutLog("         cp_ack   = " + info.err_list[i].cp_ack.ToString());
		}
		OutLog("");
	}
}

}
