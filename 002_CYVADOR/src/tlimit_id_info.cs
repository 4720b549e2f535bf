/*
 * Holds one limit entry, an integer limit_id plus two unmanaged buffers for its upper and lower
 * bound values. set and copy fill the buffers from raw pointers through
 * class_data_lib.PtrToFormatData in a given data format. clear frees each non-zero buffer through
 * PRILAVEL_Malloc.FreeMemory and zeroes the pointer, so a second clear frees nothing.
 */
using System;

namespace CYVADOR
{
	// Limit ID information (TLIMIT_ID_INFO)
	public class TLIMIT_ID_INFO:IDisposable
	{
		/* --------------------------------------------------------------------- */
		/* VARIABLES & CONSTANTS                                                 */
		/* --------------------------------------------------------------------- */
		public int    limit_id;
		/// <summary>
		/// Upper and lower bound buffers; IntPtr.Zero means no buffer is held.
		/// </summary>
		public IntPtr upperdb;
		public IntPtr lowerdb;

		/// <summary>
		/// Set once clear has run from Dispose or the finalizer, so later Dispose calls do nothing.
		/// </summary>
		private bool disposed = false;


		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TLIMIT_ID_INFO()
		{
		}

		~TLIMIT_ID_INFO()
		{
			if (!disposed)
			{
				Dispose();
				disposed = true;
			}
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
			limit_id = 0;

			if (upperdb != IntPtr.Zero)
			{
				PRILAVEL_Malloc.FreeMemory(upperdb);
				upperdb = IntPtr.Zero;
			}
			if (lowerdb != IntPtr.Zero)
			{
				PRILAVEL_Malloc.FreeMemory(lowerdb);
				lowerdb = IntPtr.Zero;
			}
		}
		
		public int set(int lmt_id, int fmt, IntPtr upper, IntPtr lower)
		{
			// Non-numeric formats and null pointers are rejected before the held buffers are
			// touched, so a failed call returns -1 with the old values still in place.
			if (!class_data_lib.check_if_numeric_format(fmt)) return -1;
			if (upper == IntPtr.Zero || lower == IntPtr.Zero) return -1;
			
			if (upperdb != IntPtr.Zero) PRILAVEL_Malloc.FreeMemory(upperdb);
			if (lowerdb != IntPtr.Zero) PRILAVEL_Malloc.FreeMemory(lowerdb);

			limit_id = lmt_id;
			// Each bound is read with a count of 1, whereas copy passes the caller's size.
			upperdb  = class_data_lib.PtrToFormatData(upper, fmt, 1, 2591);
			lowerdb  = class_data_lib.PtrToFormatData(lower, fmt, 1, 2592);

			return 0;
		}
		public static int copy(ref TLIMIT_ID_INFO dst, TLIMIT_ID_INFO src, int format, int size)
		{
			if (src == null) return -1;

			if (dst == null)
				dst = new TLIMIT_ID_INFO();
			

			dst.limit_id = src.limit_id;
			// Bounds are read from src's buffers using the caller's format and size.
			dst.upperdb  = class_data_lib.PtrToFormatData(src.upperdb, format, size, 5523);
			dst.lowerdb  = class_data_lib.PtrToFormatData(src.lowerdb, format, size, 5524);


			return 0;
		}
	}
}
