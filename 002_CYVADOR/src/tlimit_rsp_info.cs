/*
 * Holds a variable's limit response: its id, units, format and size, a minimum and a maximum value
 * buffer, and a list of limit id entries with their own bound buffers. clear resets the scalar
 * fields and frees every non-zero unmanaged buffer through PRILAVEL_Malloc.FreeMemory, zeroing
 * each pointer afterwards. Dispose and the finalizer both reach clear at most once.
 */
using System;

namespace CYVADOR
{
	// Information of IND whole variable limit events (TLIMIT_RSP_INFO)
	public class TLIMIT_RSP_INFO:IDisposable
	{
		public uint    vid;
		public string  units;

		public int     format;
		public int     asize;

		public IntPtr  limit_min;
		public IntPtr  limit_max;

		public int           limitid_count;
		public TLIMIT_ID_INFO [] limitid_list;


		private bool disposed = false;


		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TLIMIT_RSP_INFO()
		{
		}

		~TLIMIT_RSP_INFO()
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
			vid      = 0;
			units    = "";
			format   = asize = 0;
			if (limit_min != IntPtr.Zero)
			{
				PRILAVEL_Malloc.FreeMemory(limit_min);
				limit_min = IntPtr.Zero;
			}
			if (limit_max != IntPtr.Zero)
			{
				PRILAVEL_Malloc.FreeMemory(limit_max);
				limit_max = IntPtr.Zero;
			}
			// Entry buffers are freed directly here rather than through TLIMIT_ID_INFO.clear;
			// limitid_list must hold at least limitid_count non-null entries.
			for (int i=0;i<limitid_count;i++)
			{
				if (limitid_list[i].upperdb != IntPtr.Zero)
				{
					PRILAVEL_Malloc.FreeMemory(limitid_list[i].upperdb);
					limitid_list[i].upperdb = IntPtr.Zero;
				}
				if (limitid_list[i].lowerdb != IntPtr.Zero)
				{
					PRILAVEL_Malloc.FreeMemory(limitid_list[i].lowerdb);
					limitid_list[i].lowerdb = IntPtr.Zero;
				}
			}
			// The array itself is kept; only the count is reset, so later loops skip its entries.
			limitid_count = 0;
		}
	}
}
