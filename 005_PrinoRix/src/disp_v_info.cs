/*
 * Logs variable data: equipment constants, status and data variables, value lists and the S1F12
 * and S2F30 name lists. The four disp_class_* printers write name, format name, size, value,
 * nominal, max, min and units. For a list-format variable they then call disp_linked_var, which
 * builds a TV_INFO for each linked vid and recurses into nested lists. disp_TV_VALUE_LIST prints
 * received values and hands list items to disp_L_list_value, which walks each value's own
 * V_L_list.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_v_info
{

	
	/// <summary>
	/// Read only by disp_linked_var; at its initial 0, linked variables are expanded.
	/// </summary>
	static int SKIP_LIST_VID = 0;

	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
	public static void disp_class_EC(CYVADOR.TV_INFO info)
	{
		OutLog("----- class_EC Class Information -----");
		OutLog("    vname = " + info.name);
		// get_ic_name gives the format's name for display, while format itself decides how value,
		// nominal, max and min are decoded.
		OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format));
		OutLog("    size  = " + info.asize.ToString());

		string val = class_dsh_lib.
			ptr_to_string_by_format(info.value,info.format,info.asize);
		
		OutLog ("    value = " + val);

		// Nominal, max and min share the value's format and asize, so each raw field is decoded
		// the same way.
		val = class_dsh_lib.ptr_to_string_by_format(info.nominal,info.format,info.asize);
		OutLog ("    nominal " + val);
		
		val = class_dsh_lib.
			ptr_to_string_by_format(info.max,info.format,info.asize);
		OutLog ("    max   = " + val);
		
		val = class_dsh_lib.
			ptr_to_string_by_format(info.min,info.format,info.asize);
		OutLog("    min   = " + val);
		OutLog("    units = " + info.units);
		OutLog("");
		
		// Linked variables are printed after the blank line that ends the block, starting at the
		// level-0 indent.
		if(info.format == HSMS.ICODE_L)
		{
			disp_linked_var(info.link_v_count, info.link_vid_list, 0);
		}
	}

	/// <summary>
	/// Same steps and layout as disp_class_EC; only the header differs.
	/// </summary>
	public static void disp_class_SV(CYVADOR.TV_INFO info)
	{
		OutLog("----- class_SV Class Information -----");
		OutLog("    vname = " + info.name);
		OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format));
		OutLog("    size  = " + info.asize.ToString());

		string val = class_dsh_lib.
			ptr_to_string_by_format(info.value,info.format,info.asize);
		
		OutLog ("    value = " + val);
		
		val = class_dsh_lib.ptr_to_string_by_format(info.nominal,info.format,info.asize);
		OutLog ("    nominal " + val);
	
		val = class_dsh_lib.
			ptr_to_string_by_format(info.max,info.format,info.asize);
		OutLog ("    max   = " + val);
		
		val = class_dsh_lib.
			ptr_to_string_by_format(info.min,info.format,info.asize);
		OutLog("    min   = " + val);
		OutLog("    units = " + info.units);
		OutLog("");
		
		if(info.format == HSMS.ICODE_L)
		{
			disp_linked_var(info.link_v_count, info.link_vid_list, 0);
		}
	}
	public static void disp_class_DV(CYVADOR.TV_INFO info)
	{
		OutLog("----- class_DV Class Information -----");
		OutLog("    vname = " + info.name);
		OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format));
		OutLog("    size  = " + info.asize.ToString());

		string val = class_dsh_lib.
			ptr_to_string_by_format(info.value,info.format,info.asize);
		
		OutLog ("    value = " + val);
		
		val = class_dsh_lib.ptr_to_string_by_format(info.nominal,info.format,info.asize);
		OutLog ("    nominal " + val);

		val = class_dsh_lib.
			ptr_to_string_by_format(info.max,info.format,info.asize);
		OutLog ("    max   = " + val);
		
		val = class_dsh_lib.
			ptr_to_string_by_format(info.min,info.format,info.asize);
		OutLog("    min   = " + val);
		OutLog("    units = " + info.units);
		OutLog("");
		
		if(info.format == HSMS.ICODE_L)
		{
			disp_linked_var(info.link_v_count, info.link_vid_list, 0);
		}
	}

	public static void disp_class_V(CYVADOR.TV_INFO info)
	{
		OutLog("----- class_V Class Information -----");
		OutLog("    vname = " + info.name);
		OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format));
		OutLog("    size  = " + info.asize.ToString());

		string val = class_dsh_lib.
			ptr_to_string_by_format(info.value,info.format,info.asize);

		OutLog ("    value = " + val);

		val = class_dsh_lib.ptr_to_string_by_format(info.nominal,info.format,info.asize);
		OutLog ("    nominal " + val);

		val = class_dsh_lib.
			ptr_to_string_by_format(info.max,info.format,info.asize);
		OutLog ("    max   = " + val);
		
		val = class_dsh_lib.
			ptr_to_string_by_format(info.min,info.format,info.asize);
		OutLog("    min   = " + val);
		OutLog("    units = " + info.units);
		OutLog("");
		
		if(info.format == HSMS.ICODE_L)
		{
			disp_linked_var(info.link_v_count, info.link_vid_list, 0);
		}
	}

	/// <summary>
	/// Takes the list by ref but does not change it, and writes no closing blank line; each
	/// list-format entry is expanded one level deeper through disp_L_list_value.
	/// </summary>
	public static void disp_TV_VALUE_LIST(string title,
		ref TV_VALUE_LIST rsp_info)
	{
		OutLog(title);
		OutLog("    vid count = " + rsp_info.count.ToString());
		if(rsp_info.count > 0)
		{
			for(int i=0; i<rsp_info.count; i++)
			{
				OutLog("      " + i.ToString() + ". id = " + rsp_info.list[i].vid.ToString());
				OutLog("         format = " + rsp_info.list[i].format.ToString());
				OutLog("         size   = " + rsp_info.list[i].size.ToString());

				string val = class_dsh_lib.
					ptr_to_string_by_format(rsp_info.list[i].value,
				                        rsp_info.list[i].format,
				                        rsp_info.list[i].size);

				OutLog("         v value= " + val);

				// A list entry's value is still passed through ptr_to_string_by_format above
				// before its items are expanded at level 1.
				if(rsp_info.list[i].format == HSMS.ICODE_L)
				{
					disp_L_list_value(rsp_info.list[i], 1);
				}
			}
		}
	}

	/// <summary>
	/// The indent is six spaces plus two per level, so lvl 1 gives eight and lvl 2 gives ten. Items
	/// come from the received V_L_list, while names come from a TV_INFO built from each vid.
	/// </summary>
	public static void disp_L_list_value(TV_VALUE vinfo, int lvl)
	{
		string val;
		string prex = "      ";

		for(int i=lvl; i>0; i--)
			prex = prex + "  ";

		TV_VALUE_LIST v_list = vinfo.V_L_list;
		
		for(int i = 0; i < v_list.count; i++)
		{
			TV_VALUE tvv = new TV_VALUE();
			tvv = v_list.list[i];
			CYVADOR.TV_INFO var = new TV_INFO(tvv.vid);

			// For a nested list, the value shown is link_v_count from the variable's definition,
			// not the count in the received data.
			if(tvv.format == HSMS.ICODE_L)
				{val = var.link_v_count.ToString();}
			else
			{
				val = class_dsh_lib.ptr_to_string_by_format(tvv.value,
					tvv.format, tvv.size);
			}
			OutLog(prex + i.ToString() + ". vid = " + tvv.vid.ToString() +
			       "  " + var.name);
			OutLog(prex + "         value = " + val);
			// Recursion depth follows the nesting of the received lists, and each level disposes
			// its own TV_INFO after its children are printed.
			if(tvv.format == HSMS.ICODE_L)
				disp_L_list_value(tvv, lvl+1);

			var.Dispose();
		}
	}
	public static void disp_TV_VALUE(TV_VALUE info)
	{
		OutLog("----- TV_VALUE Class -----");
		OutLog("         id     = " + info.vid.ToString());
		OutLog("         format = " + info.format.ToString());
		OutLog("         size   = " + info.size.ToString());
		string val = class_dsh_lib.ptr_to_string_by_format(info.value,
		                                               info.format,
		                                               info.size);
		OutLog("         v value= " + val);
		OutLog("");
	}

	/// <summary>
	/// For each constant, min, max and nominal (printed as default) are decoded with that
	/// constant's format and asize.
	/// </summary>
	public static void disp_TEC_NAME_LIST(TEC_NAME_LIST rsp_info)
	{
		OutLog("----- S2F30 TEC_NAME_LIST -----");
		OutLog("    vid count = " + rsp_info.count.ToString());

		if(rsp_info.count > 0)
		{
			for(int i=0; i<rsp_info.count; i++)
			{
				OutLog("      " + i.ToString() + ". id     = " + rsp_info.name_list[i].ecid.ToString());
				OutLog("         name   = " + rsp_info.name_list[i].name);
				OutLog("         format = " + rsp_info.name_list[i].format.ToString());
				OutLog("         size   = " + rsp_info.name_list[i].asize.ToString());

				string val = class_dsh_lib.
					ptr_to_string_by_format(rsp_info.name_list[i].ecmin,
				                        rsp_info.name_list[i].format,
				                        rsp_info.name_list[i].asize);
				OutLog("         min_val= " + val);

				val = class_dsh_lib.
					ptr_to_string_by_format(rsp_info.name_list[i].ecmax,
				                        rsp_info.name_list[i].format,
				                        rsp_info.name_list[i].asize);
				OutLog("         max_val= " + val);

				val = class_dsh_lib.
					ptr_to_string_by_format(rsp_info.name_list[i].nominal,
				                        rsp_info.name_list[i].format,
				                        rsp_info.name_list[i].asize);
				OutLog("         default= " + val);
				OutLog("         units  = " + rsp_info.name_list[i].units);
			}
		}
	}
	
	/// <summary>
	/// Only id, name and units are printed for each status variable.
	/// </summary>
	public static void disp_TSV_NAME_LIST(TSV_NAME_LIST rsp_info)
	{
		OutLog("----- S1F12 TSV_NAME_LIST -----");
		OutLog("    vid count = " + rsp_info.count.ToString());

		if(rsp_info.count > 0)
		{
			for(int i=0; i<rsp_info.count; i++)
			{
				OutLog("      " + i.ToString() + ". id     = " + rsp_info.name_list[i].svid.ToString());
				OutLog("         name   = " + rsp_info.name_list[i].name);
				OutLog("         units  = " + rsp_info.name_list[i].units);
			}

		}
	}

	/// <summary>
	/// Follows variable definitions, not received values: each vid in v_list becomes a TV_INFO, and
	/// its link_vid_list is expanded one level deeper. v_count must not exceed v_list's length, and
	/// zero prints nothing.
	/// </summary>
	public static void disp_linked_var(int v_count, uint[] v_list, int lvl)
	{
		// SKIP_LIST_VID == 1 이면 V info get시 linked_v list는 출력하지 않음
		if(SKIP_LIST_VID == 1) return;
		string val;
		string prex = "      ";

		// lvl 0 keeps the six-space indent and each level adds two, so lvl 2 gives ten spaces.
		for(int i=lvl; i>0; i--)
			prex = prex + "  ";
		
		for(int i=0; i<v_count; i++)
		{
			TV_INFO var = new TV_INFO(v_list[i]);

			if(var.format == HSMS.ICODE_L)
			{
				val = var.link_v_count.ToString();
			}
			else
			{
				val = class_dsh_lib.
					ptr_to_string_by_format(var.value,var.format,var.asize);
			}
			OutLog(prex + i.ToString() + ". vid = " + var.vid.ToString() +
			"  " + var.name);
			OutLog(prex + "         value = " + val);
			
			if(var.format == HSMS.ICODE_L)
			{
				disp_linked_var(var.link_v_count, var.link_vid_list, lvl+1);
			}

			// Each TV_INFO is disposed after its nested list has been printed, so at most one per
			// level is alive at a time.
			var.Dispose();
		}
	}
}

}
