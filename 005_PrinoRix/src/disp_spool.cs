/*
 * Logs spool stream settings and spool error replies, each stream as an S<n> line followed by its
 * S<n>F<m> function entries. disp_DshSpool scans a fixed 128 slots and takes the stream number
 * from each entry. disp_TSPOOL_INFO walks s_count entries and uses the index itself as the stream
 * number.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_spool
{
	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
	public static void disp_DshSpool(TSPOOL_INFO info)
	{
		OutLog("----- TSPOOL_INFO Class Information -----");
		
		// Null slots and streams with no functions are skipped, so only streams with functions
		// appear; stre_list must have at least 128 slots.
		for(int i=0; i<128; i++)
		{
			if(info.stre_list[i] == null) continue;
			if(info.stre_list[i].f_count == 0) continue;

			int sno = info.stre_list[i].stream;
			OutLog("      stream  = S" + sno.ToString());
			OutLog("      f count = " + info.stre_list[i].f_count.ToString());
			for(int k =0; k < info.stre_list[i].f_count; k++)
			{
				OutLog("      " + k.ToString() + 
				          ". S" + sno.ToString() + "F" + 
				          info.stre_list[i].func_list[k].ToString());
			}
			OutLog("");
		}
		OutLog("");
	}
	
	public static void disp_TSPOOL_INFO(TSPOOL_INFO info)
	{
		OutLog("----- TSPOOL_INFO  Class Information -----");
		
		// cnt numbers only the printed streams, starting at 1: if only streams 1 and 6 have
		// functions, they appear as 1 and 2.
		int cnt = 1;
		for(int i =0; i<info.s_count; i++)
		{
			if(info.stre_list[i].f_count == 0) continue;
			OutLog(" " + cnt.ToString() + " stream  = S" + i.ToString());
			cnt++;
			for(int k =0; k < info.stre_list[i].f_count; k++)
			{
				OutLog("      S" + i.ToString() + 
				          "F" + info.stre_list[i].func_list[k]);
			}
		}
		OutLog("");
	}
	
	public static void disp_TSPOOL_ERR_INFO(TSPOOL_ERR_INFO info)
	{
		OutLog("----- TSPOOL_ERR_INFO Class Information -----");
		OutLog("    rsack   = " + info.rsack.ToString());
		OutLog("    count   = " + info.err_count.ToString());
		for(int i =0; i < info.err_count; i++)
		{
			int sno = info.stre_list[i].stream;
			OutLog("      stream  = S" + sno.ToString());
			OutLog("      strack  = " + info.stre_list[i].strack.ToString());
			OutLog("      f count = " + info.stre_list[i].f_count.ToString());
			for(int k=0; k<info.stre_list[i].f_count; k++)
			{
				OutLog("      " + k.ToString() + 
				          "  S" + sno.ToString() + 
				          "F" + info.stre_list[i].func_list[k].ToString());
			}
		}
		OutLog("");
	}

}

}
