/*
 * Keeps a growing array of TLIMIT_INFO copies, one per variable, and pushes them into the shared
 * variable records. add appends a copy of the caller's object made by TLIMIT_INFO.copy, so the
 * list never holds the caller's instance. set_limit_list_info walks the list in order, looks up
 * each vid through class_V.get_TV_INFO, resets or creates that record's limit field and copies
 * every limit id entry into it. It stops at the first vid with no record and returns -1, leaving
 * the records handled before that point already updated; an empty list returns 0.
 */
using System;

namespace CYVADOR
{
	public class TLIMIT_LIST:IDisposable
	{
		private bool disposed = false;

		public int vid_count;
		public TLIMIT_INFO [] limit_list;

		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TLIMIT_LIST()
		{ }

		~TLIMIT_LIST()
		{ Dispose(); }

		public void Dispose()
		{
			if (!disposed)
			{
				clear();
				GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/* --------------------------------------------------------------------- */
		/* INNER FUNCTIONS                                                       */
		/* --------------------------------------------------------------------- */
		public void clear()
		{
			int i;
			for (i=0;i<vid_count;i++)
			{
				if (limit_list[i] == null) continue;
				limit_list[i].clear();
			}
			limit_list = null;
			vid_count = 0;
		}

		/* --------------------------------------------------------------------- */
		/* LIST INFORMATION MANAGEMENT FUNCTIONS                                 */
		/* --------------------------------------------------------------------- */
		public int add(TLIMIT_INFO info)
		{
			TLIMIT_INFO tlt;
			int rt;

			if (vid_count == 0)
			{
				limit_list = new TLIMIT_INFO[1];
			}
			else
			{
				Array.Resize(ref limit_list, vid_count+1);
			}
			// Copy fills this fresh object; if copy fails the slot stays filled but vid_count is
			// not advanced, so the next add overwrites it.
			limit_list[vid_count] = new TLIMIT_INFO();
			tlt = limit_list[vid_count];
			rt = TLIMIT_INFO.copy(ref tlt, info);
			limit_list[vid_count] = tlt;
			if (rt < 0) return rt;
			
			vid_count++;
			return 0;
		}

		public static int set_limit_list_info(TLIMIT_LIST list)
		{
			TV_INFO tvi;
			uint vid;
			int i, k, rt = 0;
			int nlimitid;

			for (i=0;i<list.vid_count;i++)
			{
				vid = list.limit_list[i].vid;
				tvi = class_V.get_TV_INFO(vid);
				if (tvi == null)
				{
					rt = -1;
					break;
				}

				if (tvi.limit != null)
					tvi.limit.clear();
				else
					tvi.limit = new TLIMIT_INFO();

				// set_vid reloads format and asize from the same record and sets id_flag, so the
				// bounds below are converted in that record's format.
				tvi.limit.set_vid(vid);
				// The count is set and the array allocated here because set_limitid only fills
				// existing slots and never grows the list.
				tvi.limit.limitid_count = list.limit_list[i].limitid_count;


				// limit id processing				
				nlimitid = tvi.limit.limitid_count;
				if (nlimitid > 0)
				{
					tvi.limit.limitid_list = new TLIMIT_ID_INFO[nlimitid];
					for (k=0;k<nlimitid;k++)
					{
						tvi.limit.limitid_list[k] = new TLIMIT_ID_INFO();
						rt = tvi.limit.set_limitid(k, 
							list.limit_list[i].limitid_list[k].limit_id,
							list.limit_list[i].limitid_list[k].upperdb,
							list.limit_list[i].limitid_list[k].lowerdb);
						if (rt < 0)
						{
							break;
						}
					}
				}
				
				if (rt < 0)
				{
					break;
				}
			}

			return rt;
		}
	}
}
