/*
 * Logs trace setup and the trace data reports it yields. disp_TTRACE_DATA looks the trace up
 * through EngAPI.M_TRACE.get, fetches each value's name through EngAPI.M_SV.get and hands the
 * value to disp_a_trace_data, which recurses into list items. The TV_INFO and TTRACE_INFO objects
 * it creates are disposed before it returns.
 */
using	System ;
using CYVADOR;

namespace PrinoRix
{
	
	
class disp_trace_info
{

	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
	public static void disp_TTRACE_INFO(TTRACE_INFO info)
	{
		OutLog("----- TTRACE_INFO Class Information -----");
		OutLog("    traceid      = " + info.trid);
		OutLog("    dsper        = " + info.dsper);
		OutLog("    total_sample = " + info.totsmp.ToString());
		OutLog("    group size   = " + info.repgsz.ToString());
		OutLog("    svid_count   = " + info.svid_count.ToString());
		if(info.svid_count > 0)
		{
			for(int i=0; i<info.svid_count; i++)
			{
				// A TV_INFO built from the svid supplies the vid and name shown and is disposed
				// right after the line is written.
				TV_INFO tsv = new TV_INFO(info.svid_list[i]);
				OutLog("      " + i.ToString() + ". " + 
				          tsv.vid.ToString().PadRight(5) + "  " + tsv.name);
				tsv.Dispose();
			}
		}
	}

	public static void disp_TTRACE_DATA(TTRACE_DATA info)
	{
		OutLog("----- TTRACE_DATAs Class Information -----");
		OutLog("    traceid   = " + info.trid);
		OutLog("    smpln     = " + info.smpln.ToString());
		OutLog("    stime     = " + info.stime);
		int count = info.count;
		OutLog("    count     = " + count.ToString());
		CYVADOR.TV_INFO var;

		CYVADOR.TTRACE_INFO for_repgsz = new TTRACE_INFO();
		int ret = CYVADOR.EngAPI.M_TRACE.get(info.trid, ref for_repgsz);
		// A negative return means the trace could not be read; the lookup object is disposed and
		// nothing more is logged.
		if(ret < 0)
		{
			OutLog("!!! this traceid not DllNotFoundException traceid = " + info.trid);
			for_repgsz.Dispose();
			return;
		}
		

		// sv_idx walks sv_list across both loops and stops both at count; the inner loop can take
		// count entries, so with count 3 group g-0 prints all three and the outer loop then
		// breaks.
		for(int sv_idx=0, lp=0; lp<count; lp++)
		{
			if(sv_idx >= count) break;
			OutLog("     g-" + lp.ToString());
			var = new TV_INFO();

			for(int tlp = 0; tlp < info.count; tlp++)
			{
				if(sv_idx >= count) break;
				ret = CYVADOR.EngAPI.M_SV.get(info.sv_list[sv_idx].svid,
					ref var);

				OutLog("        " + tlp.ToString() +
				          ". svid = " + var.vid.ToString() + 
				          "  " + var.name);
				
				var.clear();
				disp_a_trace_data(info, info.sv_list[sv_idx], 0);
				sv_idx++;
			}
			var.Dispose();
		}

		for_repgsz.Dispose();
	}

	/// <summary>
	/// Logs one trace value, indented two spaces per lvl; format 0 means a list, whose size and
	/// items come from the received value.
	/// </summary>
	public static void disp_a_trace_data(TTRACE_DATA info,
		TTRACE_SV tvinfo, int lvl)
	{
		CYVADOR.TV_INFO var = new TV_INFO(tvinfo.svid);
		string sav;

		if(tvinfo.format != HSMS.ICODE_L)
		{
			sav = class_dsh_lib.ptr_to_string_by_format(tvinfo.sv,
				tvinfo.format, tvinfo.asize);
			sav = "           sval = " + sav;
			// Each level adds two spaces in front, so at lvl 2 the line gains four spaces.
			for(int i=0; i<lvl; i++)
			{
				sav = "  " + sav;
			}
			OutLog(sav);
		}
		else
		{
			int cnt = tvinfo.link_count;
			sav = cnt.ToString();
			sav = "           L-size = " + sav;
			for(int i=0; i<lvl; i++)
			{
				sav = "  " + sav;
			}
			OutLog(sav);
			if(cnt > 0)
				for(int i=0; i<cnt; i++)
					disp_a_trace_data(info, tvinfo.link_list[i], lvl+1);
		}
		var.Dispose();
	}

}

}
