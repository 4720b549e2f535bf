namespace CYVADOR
{
    //TRACE ID 단위 모니터링 정보
    public class TTRACE_MON
    {
        //모니터링 플래그 1:ON, 0:OFF -1:다이렉트OFF
        public int flag;
        //TRACE DATA 공유 메모리 ON/OFF
        public int sv_area_flag;
        //모니터링 interval sec
        public int time_count;
        //interval에 모니터링 된 gpr count
        public int record_count;
        public int sample_no;
        //연속되는 GPR ID
        public string trid;
        //TRACE ID 갯수
        public int svid_count;
        //SV list
        public uint[] svid_list;
        //TR_SV 계층별 상세 형식
        public TTR_SVID_LIST[] tr_sv_list;
        //Sampling count
        public int totsmp;
        //Period
        public int dsper;
        //Report Size
        public int repgsz;
        public int total_count;
        public int total_r_count;
        public int curr_r_size;
        public int curr_gpr_count;
        public int last_r_count;
        public int last_flag;
        public int index;
        //[model id][data count]
        public TTRACE_DATA_SEND[,] data_ptr;
        //최초 gpr card data time stamp
        public DALRODEX_INFO.SystemTime t_start;
        public uint t_start_m;

        /// <summary>
        /// Clears the first svid_count entries of tr_sv_list and sets each slot to null. Does
        /// nothing when tr_sv_list is null, and assumes tr_sv_list has at least svid_count entries.
        /// </summary>
        public void clear()
        {
            int i;
            if (this.tr_sv_list == null)
                return;
            // svid_count is used as the bound rather than the array length, so slots past
            // svid_count are left untouched.
            for (i = 0; i < this.svid_count; i++)
            {
                if (this.tr_sv_list[i] != null)
                    this.tr_sv_list[i].clear();
                this.tr_sv_list[i] = null;
            }
        }
    }
}
