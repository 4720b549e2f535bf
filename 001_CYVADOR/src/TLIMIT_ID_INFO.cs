/*
 * Holds one limit id with its upper and lower bound values, each stored in unmanaged memory. The
 * bounds are produced by class_data_lib.PtrToFormatData and released through
 * DSH_Malloc.FreeMemory. clear, Dispose and the finalizer all end in clear, so the two buffers are
 * freed once and the pointers are reset to zero. Use set to replace the bounds on an existing
 * object, or copy to build a deep copy with a chosen element count.
 */
using System;

namespace CYVADOR
{
	public class	TLIMIT_ID_INFO : IDisposable
	{
		public int		limit_id;
		public IntPtr	upperdb;
		public IntPtr	lowerdb;
		bool	isDisposed;

		public TLIMIT_ID_INFO()
		{
            clear();
		}

		~TLIMIT_ID_INFO()
		{
			if(!isDisposed)
			{
				Dispose();
				isDisposed = true;
			}
		}
		public void Dispose()
		{
			if(! isDisposed) {
				clear();
				isDisposed = true;
			}
		}
		public void	clear()
		{
			limit_id = 0;
			if(upperdb != IntPtr.Zero) {
				DSH_Malloc.FreeMemory(upperdb);
				upperdb = IntPtr.Zero;
			}
			if(lowerdb != IntPtr.Zero) {
				DSH_Malloc.FreeMemory(lowerdb);
				lowerdb = IntPtr.Zero;
			}
		}
		/// <summary>
		/// Returns -1 and changes nothing if fmt is not numeric or if either pointer is zero.
		/// Otherwise it releases the old buffers and copies exactly one element of each bound in
		/// format fmt.
		/// </summary>
		public int	set(int lmt_id, int  fmt, IntPtr upper, IntPtr lower)
		{
			if(! class_data_lib.check_if_numeric_format(fmt)) {
				return(-1);
			}
			if(upper==IntPtr.Zero || lower == IntPtr.Zero) {
				return(-1);
			}
			if(upperdb != IntPtr.Zero) {
				DSH_Malloc.FreeMemory(upperdb);
			}
			if(lowerdb != IntPtr.Zero) {
				DSH_Malloc.FreeMemory(lowerdb);
			}
			limit_id = lmt_id;
			upperdb = class_data_lib.PtrToFormatData(upper, fmt,1, 2591);
			lowerdb = class_data_lib.PtrToFormatData(lower, fmt,1, 2592);

			return(0);
		}
		/// <summary>
		/// Both bounds are copied as new buffers of size elements, so dst never shares memory with
		/// src. If dst already held buffers, free them first, because they are overwritten here
		/// without being released.
		/// </summary>
		public static int	copy(ref TLIMIT_ID_INFO dst, TLIMIT_ID_INFO src, int format, int size)
		{
			if(src == null) {
				return(-1);
			}
			if(dst == null) {
				dst = new TLIMIT_ID_INFO();
			}
			dst.limit_id = src.limit_id;
			dst.upperdb = class_data_lib.PtrToFormatData(src.upperdb, format, size, 5523);
			dst.lowerdb = class_data_lib.PtrToFormatData(src.lowerdb, format, size, 5524);
			return 0;
		}
	}
}
