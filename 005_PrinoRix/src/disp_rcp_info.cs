/*
 * Logs recipe data as text blocks: recipe details with their attributes, name-space actions,
 * renames, retrieve requests and S15 replies. The S15 printers write their own header and extra
 * fields, then pass the shared error part to disp_S15_RSP_COMMON, which ends the block with a
 * blank line.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_rcp_info
{
	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
	public static void disp_TRCP_INFO(TRCP_INFO info)
	{
		OutLog("----- Class TRCP_INFO - recipe_info() -----");
		OutLog("    id        = " + info.rcpid);
		OutLog("    name      = " + info.name);
		OutLog("    rcpbody   = " + info.rcpbody);
		OutLog("    state     = " + info.state.ToString());
		OutLog("    attr_count= " + info.para_count.ToString());
		// The loop runs on para_count, not on the length of attr_list, so the count must not
		// exceed the array.
		for(int i=0;i<info.para_count;i++)
		{
			OutLog("     " + i.ToString() + ". attr name  = " + info.attr_list[i].attrid);
			string val = class_dsh_lib.ptr_to_string_by_format(
				info.attr_list[i].attrdata,
				info.attr_list[i].format,
				info.attr_list[i].asize);
			OutLog("        attr value = " + val);
		}
		OutLog("");
	}

	public static void disp_TRCP_ACT_INFO(TRCP_ACT_INFO info)
	{
		OutLog("----- Class TRCP_INFOnameAction -----");
		OutLog("    id        = " + info.rmnsspec);
		OutLog("    cmd       = " + info.rmnscmd.ToString() );
		OutLog("");
	}
	
	public static void disp_TRCP_RENAME_INFO(TRCP_RENAME_INFO info)
	{
		OutLog("----- Class TRCP_INFOnameAction -----");
		OutLog("    id        = " + info.rmnsspec);
		OutLog("    new id    = " + info.rmnewns);
		OutLog("");
	}

	public static void disp_TRCP_S15F4_INFO(TRCP_ERR_INFO info)
	{
		OutLog("----- S15F4  -----");
		disp_S15_RSP_COMMON(info);
	}

	public static void disp_TRCP_S15F6_INFO(TRCP_ERR_INFO info)
	{
		OutLog("----- S15F6  -----");
		disp_S15_RSP_COMMON(info);
	}

	/// <summary>
	/// rmspace is printed first, then the nested rcp_rsp goes to the common printer, so the order
	/// is header, rmspace, rmack, errors.
	/// </summary>
	public static void disp_TRCP_S15F8_INFO(TRCP_S15F8_INFO info)
	{
		OutLog("----- TRCP_S15F8_INFO  -----");
		OutLog("    rmspace   = " + info.rmspace.ToString() );
		
		disp_S15_RSP_COMMON(info.rcp_rsp);
	}

	public static void disp_TRCP_S15F10_INFO(TRCP_S15F10_INFO info)
	{
		OutLog("----- S15F10  -----");
		OutLog("    rcpstate  = " + info.rcpstat.ToString());
		OutLog("    rcpver    = " + info.rcpver);
		
		disp_S15_RSP_COMMON(info.rcp_rsp);
	}

	public static void disp_TRCP_S15F14_INFO(TRCP_ERR_INFO info)
	{
		OutLog("----- S15F14  -----");
		disp_S15_RSP_COMMON(info);
	}

	
	/// <summary>
	/// Shared tail of every S15 reply block: rmack, the error count, then each error code and text.
	/// With err_count zero or below, only those two lines and the closing blank line are written.
	/// </summary>
	public static void disp_S15_RSP_COMMON(TRCP_ERR_INFO info)
	{
		OutLog("    rmack     = " + info.rmack.ToString());
		OutLog("    err_count = " + info.err_count.ToString());
		int err_count = info.err_count;
		if(err_count > 0)
		{
			for(int i=0; i<err_count; i++)
			{
				OutLog("      " + i.ToString() + 
				          ". errcode = " + info.err_list[i].errcode.ToString());
				OutLog("         errtext = " + info.err_list[i].errtext);
			}
		}
		OutLog("");
	}

	public static void disp_TRCP_RETRIEVE_INFO(TRCP_RETRIEVE_INFO info)
	{
		OutLog("----- class_RCPRetrieve Class Information -----");
		OutLog("    id      = " + info.rcpid);
		OutLog("    seccode = " + info.seccode.ToString());
		OutLog("");
	}

	public static void disp_TRCP_S15F18_INFO(ref TRCP_S15F18_INFO info)
	{
	}

	/// <summary>
	/// Writes no header and no closing blank line, so it can sit inside another block; a count of
	/// zero logs only the count line.
	/// </summary>
	public static void disp_attr_list(int count, TOBJ_PARA[] list)
	{
		OutLog("        attr count = " + count.ToString());
		if(count == 0) return;
		for(int i=0; i<count; i++)
		{
			OutLog("          " + i.ToString() + ". attr name  = " + list[i].name);
			string val = class_dsh_lib.ptr_to_string_by_format(
				list[i].val_data.value,
				list[i].val_data.format,
				list[i].val_data.size);
			OutLog("             attr value = " + val);
		}
	}
}
}
