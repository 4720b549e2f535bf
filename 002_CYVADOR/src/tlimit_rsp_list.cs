/*
 * Owns an array of TLIMIT_RSP_INFO entries counted by vid_count. clear clears the first vid_count
 * entries, which frees their unmanaged buffers, then drops the array. Dispose and the finalizer
 * run clear at most once.
 */
using System;

namespace CYVADOR
{
	public class TLIMIT_RSP_LIST:IDisposable
	{
		public int vid_count;
		public TLIMIT_RSP_INFO [] limit_list;

		private bool disposed = false;


		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TLIMIT_RSP_LIST()
		{
		}

		~TLIMIT_RSP_LIST()
		{
			Dispose();
		}

		public void Dispose()
		{
			if ( !disposed )
			{
				clear();
				disposed = true;
			}
		}

		/* --------------------------------------------------------------------- */
		/* INNER FUNCTIONS                                                       */
		/* --------------------------------------------------------------------- */
		public void clear()
		{
			for (int i=0;i<vid_count;i++)
			{
				// Every slot below vid_count must be non-null here, since this loop has no null
				// check.
				limit_list[i].clear();
			}
			vid_count = 0;
			limit_list = null;
		}
	}
}
