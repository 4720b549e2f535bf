/*
 * Holds the limit setup for one variable: its vid, the element format and size taken from the
 * variable's TV_INFO, and a list of TLIMIT_ID_INFO entries whose bound buffers this object owns.
 * set_vid must succeed before limit ids are added, so that format and asize are right when bounds
 * are copied. lmt_state, c_limitid and lmt_dir carry run-time limit state that the limit checker
 * updates. copy rebuilds the list through add_limitid, so every copy owns separate bound buffers.
 */
using System;

namespace CYVADOR
{
	public class TLIMIT_INFO:IDisposable
	{
		public uint		vid=0;
		public int	format=0;
		public int	asize=0;
		public int	lmt_state=0;
		public int	c_limitid=0;
		public int	lmt_dir=0;
		public int	limitid_count=0;
		public TLIMIT_ID_INFO[]	limitid_list=null;
		public bool	id_flag=true;

		bool isDisposed;

		// ----------------
		public TLIMIT_INFO()
		{
            clear();
		}
		//-----------------
		~TLIMIT_INFO()
		{
			Dispose();
		}
		//------------------
		public TLIMIT_INFO(uint vid)
		{
			set_vid(vid);
		}

		//--------------------
		public void Dispose()
		{
			if(! isDisposed) {
				clear();
				GC.SuppressFinalize(this);
				isDisposed = true;
			}
		}

		//--------------------	
		public void clear()
		{
			vid = 0;
            if (limitid_list != null)
            {
                for (int i = 0; i < limitid_count; ++i)
                {
                    if (limitid_list[i] != null)
                    {
                        limitid_list[i].clear();
                    }
                }

            }
            limitid_count = 0;
            limitid_list = null;

			return;
		}
		/// <summary>
		/// Returns -1 when class_V has no TV_INFO for vid. In that case vid is already stored, but
		/// format and asize keep their previous values.
		/// </summary>
		public int	set_vid(uint vid)
		{
			this.vid = vid;
			TV_INFO info = class_V.get_TV_INFO(vid);
			if(info == null) {
				return -1;
			}
			id_flag = true;
			format = info.format;
			asize = info.asize;
		    return 0;
        }
		/// <summary>
		/// Appends one entry and copies asize elements of each bound in this object's format.
		/// Example: with asize 2, two values are copied from upperdb and two from lowerdb. The call
		/// is refused with -1 while id_flag is false.
		/// </summary>
		public int	add_limitid(int limit_id, IntPtr upperdb, IntPtr lowerdb)
		{
			int	i;

			if(! id_flag) {
				return(-1);
			}
			if(limitid_list == null) {
				limitid_list = new TLIMIT_ID_INFO[0];
			}
			System.Array.Resize(ref limitid_list, limitid_count + 1);
			i = limitid_count;
			limitid_list[i] = new TLIMIT_ID_INFO();

			limitid_list[i].limit_id = limit_id;
			limitid_list[i].upperdb = class_data_lib.PtrToFormatData(upperdb, format,  asize, 5527);
			limitid_list[i].lowerdb = class_data_lib.PtrToFormatData(lowerdb, format,  asize, 5528);

			++limitid_count;
			return(0);
		}

		/// <summary>
		/// Only overwrites a slot that already exists. pos must lie within limitid_list, and the
		/// slot must hold an object whose bounds are not yet allocated, because old buffers are not
		/// released.
		/// </summary>
		public int	set_limitid(int pos, int limit_id, IntPtr upperdb, IntPtr lowerdb)
		{
		    if (limitid_list == null)
			{
				return(-1);
			}
			if(limitid_list[pos] == null) {
				return(-1);
			}
			limitid_list[pos].limit_id = limit_id;
			limitid_list[pos].upperdb = class_data_lib.PtrToFormatData(upperdb, format,  asize, 5521);
			limitid_list[pos].lowerdb = class_data_lib.PtrToFormatData(lowerdb, format,  asize, 5522);
			return(0);
		}

		/// <summary>
		/// The lmt_state, c_limitid and lmt_dir fields are not copied, so dst keeps its own values
		/// for them (zero for a newly created object).
		/// </summary>
		public static int	copy(ref TLIMIT_INFO dst, TLIMIT_INFO src)
		{
			if(src == null) {
				return(-1);
			}
			if(dst == null) {
				dst = new TLIMIT_INFO();
			}
			else {
				dst.clear();
			}
			dst.vid = src.vid;
			dst.id_flag = src.id_flag;
			dst.format = src.format;
			dst.asize = src.asize;

			if(src.limitid_count > 0) {
				for(int i=0; i<src.limitid_count; ++i) {
					dst.add_limitid(src.limitid_list[i].limit_id,
						src.limitid_list[i].upperdb, 
						src.limitid_list[i].lowerdb);
				}
			}
			return 0;
		}
	}
}
