/*
 * Logs substrate tracking data: the identification, location, batch and state fields of a
 * TSUBST_INFO, then its location history, each entry with location, time in and time out.
 * disp_TSUBST_LOC_HIST writes only the history part, under its own header.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_substrate_info
{
	private static void OutLog(string str)
		{DshLog.log(str + "\n");}

	/// <summary>
	/// Number and state fields go through ToString and strings are printed as they are; unlike most
	/// printers here, no closing blank line is written.
	/// </summary>
	public static void disp_TSUBST_INFO(TSUBST_INFO info)
	{
		OutLog("----- TSUBST_INFO Class Information ----");
		OutLog("   state           = " + info.state.ToString());
		OutLog("   acquired_id     = " + info.acquired_id);
		OutLog("   lot_id          = " + info.lotid);
		OutLog("   location        = " + info.location);
		OutLog("   source          = " + info.source);
		OutLog("   destination     = " + info.destination);		
		OutLog("   batch_location  = " + info.batch_location);
		OutLog("   pos_in_batch    = " + info.pos_in_batch);
		
		OutLog("   id_status       = " + info.id_status.ToString());		
		OutLog("   material_status = " + info.material_status.ToString());		
		OutLog("   proc_state      = " + info.proc_state.ToString());		
		OutLog("   loc_state       = " + info.loc_state.ToString());		
		OutLog("   usage           = " + info.usage.ToString());		
		OutLog("   type            = " + info.type.ToString());		
		
		OutLog("   hist_count      = " + info.hist_count.ToString());

		// Entries are read from hist_list at 0 to hist_count - 1, so hist_count must not exceed
		// the list's length; zero prints only the count line.
		for(int i=0; i<info.hist_count; i++)
		{
			OutLog("    " + i.ToString() + ".");
			OutLog("      location : " + info.hist_list[i].location);
			OutLog("      time_in  : " + info.hist_list[i].time_in);
			OutLog("      time_out : " + info.hist_list[i].time_out);
		}
			
	}	
	public static void disp_TSUBST_LOC_HIST(TSUBST_INFO info)
	{
		OutLog("----- TSUBST_INFO - LocHist information -----");
		OutLog("  hist count = " + info.hist_count.ToString());
		if(info.hist_count > 0)
		{
			for(int i=0; i<info.hist_count; i++)
			{
				OutLog("    " + i.ToString() + 
				  ". Location = " + info.hist_list[i].location);
				OutLog("       TimeIn     = " + info.hist_list[i].time_in);
				OutLog("       TimeOut    = " + info.hist_list[i].time_out);
			}
		}
	}
	
}

}
