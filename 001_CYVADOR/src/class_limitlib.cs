/*
 * Checks a variable's new value against its limit bands and reports crossings. do_v_limit_check
 * keeps a running minimum and maximum (old_min and old_max) since the last report. A crossing is
 * found when that range was on one side of a band and the new value is past the other bound. A
 * crossing resets the range to the current value, calls limit_send_s6f11 and queues an event for
 * class_LimitMonitor. It also sends the collection event when a reserved CEID exists.
 */
using System;


namespace CYVADOR
{
    public class class_LimitLib
    {
        /// <summary>
        /// Held in a static field so the delegate passed to SendS6F11 stays referenced for the life
        /// of the class.
        /// </summary>
        private static class_CALLBACK.callback_S6F12	cback = new class_CALLBACK.callback_S6F12(callback);

	    /// <summary>
	    /// Up to 8 limit entries are checked, and the scan stops at the first null entry. While in
	    /// the INIT state, the first call only seeds old_min and old_max with the current value.
	    /// After that, an unchanged value returns early, and comparisons go through
	    /// TV_INFO.compare_vdval using the variable's format and asize.
	    /// </summary>
	    public static void	do_v_limit_check(uint vid, TV_INFO info, IntPtr	old_value)
	    {
		    TLIMIT_ID_INFO	lmt = null;
		    int lhflag = 0;
		    int	dir = 0;
		    int	ln=info.format;
		    // Holds one mark per limit entry: -1 for no crossing, 0 for crossing upward, 1 for
		    // crossing downward.
		    int[] lmtflag = new int[8];
		    int i,j;
		    int upcnt, lowcnt;

		    for(i=0;i<8;++i) {
			    lmtflag[i] = -1;
		    }
		    if(old_value == IntPtr.Zero) {
			    return;
		    }
		    if(info.limit == null) {
			    return;
		    }

		    EngAPI.UpLog_ptr_to_str_by_format("      old_value =", old_value, info.format);


		    if(info.limit.lmt_state == (int)class_HSMS.STATE_LIMIT.STN_LMT_INIT) {
			    info.limit.lmt_state = (int)class_HSMS.STATE_LIMIT.STN_LMT_ACTIVE;
			    put_old_min_val(info, info.value);
			    put_old_max_val(info, info.value);
			    EngAPI.UpLog(" 初期状態");
			    EngAPI.OutLog("----- limit init vale -----");
                EngAPI.UpLog_ptr_to_str_by_format("init old_min_val =", info.old_min, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("init old_max_val =", info.old_max, info.format);
    	        return;
		    }
		    if(TV_INFO.compare_vdval(old_value, info.value, ln, info.asize) == 0) {
			    EngAPI.UpLog(" value not changed");
			    return;
		    }
		    EngAPI.UpLog(" value changed");

		    info.limit.lmt_state = (int)class_HSMS.STATE_LIMIT.STN_LMT_ACTIVE;

		    j=upcnt=lowcnt=0;

		    for(lhflag=0, i=0; i<info.limit.limitid_count &&
			    i < 8; i++)  {
			    lmt = info.limit.limitid_list[i];
			    if(lmt == null) {
				    break;
			    }
			    EngAPI.UpLog(" 上方向 check");
   	            EngAPI.UpLog_ptr_to_str_by_format("value       =", info.value, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("old_min_val =", info.old_min, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("old_max_val =", info.old_max, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("lowerdb     =", lmt.lowerdb, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("upperdb     =", lmt.upperdb, info.format);
			    // Upward test: the range started at or below lowerdb and the value is now at or
			    // above upperdb. Reading a negative compare result as less than, a band of 10 to
			    // 20 with old_min 5 and value 22 is marked 0.
			    if((dir = TV_INFO.compare_vdval(
				    info.old_min, lmt.lowerdb, 
				    ln, info.asize)) <= 0) {
				    EngAPI.UpLog("old_min <= lowerdb ");
				    if((dir = TV_INFO.compare_vdval(
					    info.value, lmt.upperdb, ln, info.asize)) >= 0) {
					    lmtflag[i] = 0;
					    upcnt++;
				    }
			    }

			    // Downward test: the range reached upperdb or above and the value is now at or
			    // below lowerdb. When both tests pass for one entry, this later mark is the one
			    // stored.
			    if((dir = TV_INFO.compare_vdval(
				    info.old_max, lmt.upperdb,
				    ln, info.asize)) >= 0) {
				    EngAPI.UpLog("old_max <= upperdb - 上、 val <= upper");
				    if((dir = TV_INFO.compare_vdval(
					    info.value, lmt.lowerdb,
					    ln, info.asize)) <= 0) {
					    lmtflag[i] = 1;
					    lowcnt++;
				    }
			    }
		    }
//  
// lmtflag[i] == 0  上方向に抜けた方向
// lmtflag[i] == 1  下方向に抜けた方向
//

		    if(upcnt>0) {
			    for(i=0;i<8;++i) {
				    if(lmtflag[i] == 0) {
					    j=i;
					    break;
				    }
			    }
			    for(i=j+1; i<8; ++i) {
				    if(lmtflag[i] == 0 &&
					    TV_INFO.compare_vdval(info.limit.limitid_list[j].upperdb, info.limit.limitid_list[i].upperdb,
					    ln, info.asize) < 0) {
					    // 現在のlimitの上判定値がクリアしている場合は、j=i;
					    j=i;
				    }
			    }
			    lhflag = 1;
			    dir = 0;
			    info.limit.c_limitid = info.limit.limitid_list[j].limit_id;
		    }
		    else if(lowcnt>0) {
			    for(i=0;i<8;++i) {
				    if(lmtflag[i] == 1) {
					    j=i;
					    break;
				    }
			    }
			    for(i=j+1; i<8; ++i) {
				    if(lmtflag[i] == 1 &&
					    TV_INFO.compare_vdval(info.limit.limitid_list[j].lowerdb, info.limit.limitid_list[i].lowerdb,
					    ln, info.asize) > 0) {
					    // 現在のlimitの下判定値がクリアしている場合は、j=i;
					    j=i;
				    }
			    }
			    lhflag = 1;
			    dir = 1;
			    info.limit.c_limitid = info.limit.limitid_list[j].limit_id;
		    }

		    // After a report the tracked range collapses to the current value, so the same band is
		    // not reported again until the value travels back across it.
		    if(lhflag != 0) {
			    info.limit.lmt_state = (int)class_HSMS.STATE_LIMIT.STN_LMT_UPP;
			    put_old_min_val(info, info.value);
			    put_old_max_val(info, info.value);

			    limit_send_s6f11(info, dir, info.limit.c_limitid);
			    return;
		    }
		    else {
			    // With no crossing, the range only widens to include the new value, so a band
			    // passed gradually over many changes is still detected.
			    if((dir = TV_INFO.compare_vdval(info.value,
				    info.old_max, ln, info.asize)) > 0) {
				    put_old_max_val(info, info.value);
			    }
			    if((dir = TV_INFO.compare_vdval(info.value,
				    info.old_min, ln, info.asize)) < 0) {
				    put_old_min_val(info, info.value);
			    }

		    }
	    }
	    //--------------------------------------------
	    public static void	put_old_min_val(TV_INFO info, IntPtr val)
	    {
		    if(info.old_min != IntPtr.Zero) {
			    DSH_Malloc.FreeMemory(info.old_min);
		    }
		    int size = HSMS_LIB.get_data_fmt_size(info.format);
		    info.old_min = class_data_lib.PtrToFormatData(val, info.format,1, 5568);
	    }
	    //--------------------------------------------
	    public static void	put_old_max_val(TV_INFO info, IntPtr val)
	    {
		    if(info.old_max != IntPtr.Zero) {
			    DSH_Malloc.FreeMemory(info.old_max);
		    }
		    int size = HSMS_LIB.get_data_fmt_size(info.format);
		    info.old_max = class_data_lib.PtrToFormatData(val, info.format,1, 5569);
	    }
	    //--------------------------------------------
	    public static void	limit_send_s6f11(TV_INFO info, int dir, int limitid)
	    {
		    uint	ceid=0;
		    int	need_event=0;
		    uint	id7=0,id8=0,id9=0;
            uint id10=0;

		    IntPtr ptr = IntPtr.Zero;
		    class_SendS6F11	cs6f11;
		    TVLIMIT_EVENT_INFO	vlim = new TVLIMIT_EVENT_INFO();

            int err = class_Reserved_V.get_reserved_CEID((int)(class_HSMS.R_CEID.STNC_VLIMIT), ref ceid);
		    if(err == 0) {
			    need_event = 1;
		    }
            err = class_Reserved_V.get_reserved_SVID((int)(class_HSMS.R_SVID.STNV_VLIMIT_VID), ref id7);
		    if(err == 0) {
                EngAPI.M_SV.set_value(id7, info.vid);
		    }
            err = class_Reserved_V.get_reserved_SVID((int)(class_HSMS.R_SVID.STNV_VLIMIT_DIR), ref id9);
		    if(err == 0) {
			    EngAPI.M_SV.set_value(id9, (byte)dir);
		    }
            err = class_Reserved_V.get_reserved_SVID((int)(class_HSMS.R_SVID.STNV_VLIMIT_VAL), ref id8);
		    if(err == 0) {
                string tag = class_data_lib.ptr_to_string_by_format(info.value , info.format,info.asize);
                EngAPI.M_SV.set_value(id8,tag );
		    }
            err = class_Reserved_V.get_reserved_SVID((int)(class_HSMS.R_SVID.STNV_VLIMIT_LIMITID), ref id10);
		    if(err == 0) {
                EngAPI.M_SV.set_value(id10, (byte)limitid);
		    }
	
		    vlim.vid = info.vid;
		    vlim.format = info.format;
		    vlim.asize = info.asize;
		    vlim.value = class_data_lib.ptr_to_string_by_format(info.value,info.format,info.asize);
		    vlim.limitid = limitid;
		    vlim.dir = dir;

		    class_LimitMonitor.put_req_queue(vlim);

		    if(need_event == 1) {
			    cs6f11 = new class_SendS6F11();
			    cs6f11.SendS6F11(ceid, cback, 50611);
		    }
	    }
	    /// <summary>
	    /// The send result is not acted on: any status is accepted and 0 is returned.
	    /// </summary>
	    private static int	callback(int end_status, int ack6, uint ceid, uint upara)
	    {
		    return(0);
	    }
        public static void OutLog_ptr_to_str_by_format(string name, IntPtr ptr, int format)
        {
            string val = class_data_lib.ptr_to_string_by_format(ptr, format);
            EngAPI.OutLog(" data :  " + name + " 値 =" + val);

        }
    }
}
