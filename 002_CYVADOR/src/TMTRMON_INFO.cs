/*
 * Plain holder for trace monitor entries, their count, a stop flag and a mutex handle.
 */
using System;

namespace CYVADOR
{
    public class TMTRMON_INFO
    {
        public int tr_mon_stop_flag;
        public int tr_mon_count;
        public TTRACE_MON[] tr_mon_tab;
        public IntPtr trid_mutex;
    }
}
