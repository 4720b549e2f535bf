/*
 * Describes the limits set on one variable id. set_vid looks up the variable's format and asize
 * through class_V.get_TV_INFO, and add_limitid and set_limitid then convert each limit's upper and
 * lower bound pointers into that format. id_flag records that the lookup succeeded, and
 * add_limitid refuses to run until it has, so set_vid must be called first. copy rebuilds a
 * destination from a source by replaying add_limitid for each source entry.
 */
using System;

namespace CYVADOR
{
	// Limit targeting information (TLIMIT_INFO)
	public class TLIMIT_INFO:IDisposable
	{
		/* --------------------------------------------------------------------- */
		/* VARIABLES & CONSTANTS                                                 */
		/* --------------------------------------------------------------------- */
		public uint   vid;
		public bool   id_flag = false;  // flag that vid and format status were set

		public int    format;
		public int    asize;

		public int    lmt_state;
		public int    c_limitid;
		public int    lmt_dir;

		/// <summary>
		/// Number of filled slots in limitid_list; add_limitid keeps the array exactly this long.
		/// </summary>
		public int    limitid_count;
		public TLIMIT_ID_INFO[] limitid_list;


		private bool disposed = false;


		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TLIMIT_INFO()
		{
		}

		public TLIMIT_INFO(uint vid)
		{
			set_vid(vid);			
		}	
		

		~TLIMIT_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if ( !disposed )
			{
				clear();
				// Keeps the finalizer from running again after an explicit Dispose.
				GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/* --------------------------------------------------------------------- */
		/* INNER FUNCTIONS                                                       */
		/* --------------------------------------------------------------------- */
		public void clear()
		{
			vid = 0;
			id_flag = false;

			if (limitid_list != null)
			{
				// Only the first limitid_count slots are visited, and each entry's clear frees its
				// bound buffers before the array is dropped.
				for (int i=0;i<limitid_count;i++)
				{
					if (limitid_list[i] != null)
					{
						limitid_list[i].clear();
					}
				}
			}
			limitid_count = 0;
			limitid_list  = null;
		}

		public int set_vid(uint vid)
		{
            TV_INFO tvi;

            this.vid = vid;

            tvi = class_V.get_TV_INFO(vid);
            // An unknown vid still overwrites this.vid, but format, asize and id_flag keep their
            // earlier values and -1 is returned.
            if (tvi == null) return -1;
            
            id_flag     = true;

            format = tvi.format;
            asize  = tvi.asize;

			return 0;
		}

		public int add_limitid(int limit_id, IntPtr upperdb, IntPtr lowerdb)
		{
			if (!id_flag)  return -1;

			if (limitid_count == 0)
			{
				limitid_list = new TLIMIT_ID_INFO[1];
			}
			else
			{
				// The array grows by one slot per call; for example, a third add resizes it from 2
				// to 3 slots.
				Array.Resize(ref limitid_list, limitid_count+1);
			}
			
			limitid_list[limitid_count] = new TLIMIT_ID_INFO();

			limitid_list[limitid_count].limit_id = limit_id;
			// Bounds are converted with the format and asize stored by set_vid.
			limitid_list[limitid_count].upperdb  = class_data_lib.PtrToFormatData(upperdb, format, asize, 5519);
			limitid_list[limitid_count].lowerdb  = class_data_lib.PtrToFormatData(lowerdb, format, asize, 5520);
			
			limitid_count++;
			return 0;
		}

		public int set_limitid(int pos, int limit_id, IntPtr upperdb, IntPtr lowerdb)
		{
			// The slot at pos must already hold a TLIMIT_ID_INFO; this method fills it but never
			// creates slots or grows the list.
			if (limitid_list == null) return -1;
			if (limitid_list[pos] == null) return -1;

			limitid_list[pos].limit_id = limit_id;
			limitid_list[pos].upperdb  = class_data_lib.PtrToFormatData(upperdb, format, asize, 5521);
			limitid_list[pos].lowerdb  = class_data_lib.PtrToFormatData(lowerdb, format, asize, 5522);

			return 0;
		}


		public static int copy(ref TLIMIT_INFO dst, TLIMIT_INFO src)
		{
			int i;

			if (src == null) return -1;

			if (dst == null)
				dst = new TLIMIT_INFO();
			else
				dst.clear();

			dst.vid = src.vid;
			// id_flag is copied rather than re-derived, so add_limitid below accepts entries only
			// if the source had a successful set_vid.
			dst.id_flag = src.id_flag;
			dst.format = src.format;
			dst.asize  = src.asize;
			if (src.limitid_count > 0)
			{
				for (i=0;i<src.limitid_count;i++)
				{
					// Each entry is re-added through add_limitid, so its bounds pass through
					// PtrToFormatData again with the copied format and asize.
					dst.add_limitid(src.limitid_list[i].limit_id,
						src.limitid_list[i].upperdb, src.limitid_list[i].lowerdb);
				}
			}

			return 0;
		}

	}
}
