/*
 * Collects deep copies of TLIMIT_INFO records, one per variable, and can push the whole set into
 * the live TV_INFO entries. add stores a copy through TLIMIT_INFO.copy. set_limit_list_info then
 * walks the collected list and rebuilds each variable's limit object from it. clear and Dispose
 * release every entry's bound buffers.
 */
using System;

namespace CYVADOR
{
	public class	TLIMIT_LIST : IDisposable
	{
		public int		vid_count = 0;
		public TLIMIT_INFO[]	limit_list = null;
		
		bool isDisposed;

		public TLIMIT_LIST()
		{
		}
		~TLIMIT_LIST()
		{
			Dispose();
		}
		public void Dispose()
		{
			if(! isDisposed) {
				clear();
				GC.SuppressFinalize(this);
				isDisposed = true;
			}
		}
		public void	clear()
		{
            if (limit_list != null)
            {
                for (int i = 0; i < vid_count; ++i)
                {
                    if (limit_list[i] != null) {
                        limit_list[i].clear();
                    }
                }
            }
            limit_list = null;
    		vid_count = 0;
        }
		/// <summary>
		/// The array is grown before the copy is made. If the copy fails, the error is returned and
		/// vid_count is not advanced, so the extra slot is reused by the next add.
		/// </summary>
		public int	add(TLIMIT_INFO info)
		{
			if(vid_count == 0) {
				limit_list = new TLIMIT_INFO[1];
			}
			else {
				System.Array.Resize(ref limit_list, vid_count + 1);
			}
			limit_list[vid_count] = new TLIMIT_INFO();
			int err = TLIMIT_INFO.copy(ref limit_list[vid_count], info);
			if(err < 0) {
				return(err);
			}
			++vid_count;
			return(0);
		}
			
		/// <summary>
		/// For each entry, the variable's existing limit object is cleared or a new one is created.
		/// Its vid is then set and its bounds are filled slot by slot through set_limitid.
		/// Processing stops at the first vid with no TV_INFO, and the call returns -1. Variables
		/// handled before that point keep their new limits.
		/// </summary>
		public static int	set_limit_list_info(TLIMIT_LIST list)
		{
			int	err = 0;

			for(int i=0; i<list.vid_count; ++i) {
				uint vid = list.limit_list[i].vid;
				TV_INFO info = class_V.get_TV_INFO(vid);
				if(info == null) {
					err = -1;
					break;
				}
				if(info.limit != null) {
					info.limit.clear();
				}
				else {
					info.limit = new TLIMIT_INFO();
				}
				info.limit.set_vid(vid);
				info.limit.limitid_count = list.limit_list[i].limitid_count;
				int cnt = info.limit.limitid_count;
				if(cnt > 0) {
					// A fresh array of exactly cnt slots is allocated so that set_limitid, which
					// only fills existing slots, has a target for each index.
					info.limit.limitid_list = new TLIMIT_ID_INFO[cnt];
					for(int j=0; j<cnt; ++j) {
						info.limit.limitid_list[j] = new TLIMIT_ID_INFO();
						err = info.limit.set_limitid(j,
							list.limit_list[i].limitid_list[j].limit_id,
							list.limit_list[i].limitid_list[j].upperdb,
							list.limit_list[i].limitid_list[j].lowerdb);
						if(err < 0) {
							break;
						}
					}
				}
				if(err < 0) {
					break;
				}
			}
			return(err);
		}
	}
}
