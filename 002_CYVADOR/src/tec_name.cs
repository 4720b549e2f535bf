/*
 * Holds a named entry with a format, a size, units and three unmanaged buffers for minimum,
 * maximum and nominal values. set_name_info fills the fields, and clear resets them and releases
 * the buffers through PRILAVEL_Malloc.FreeMemory. Dispose and the finalizer both route to clear.
 */
using System;

namespace CYVADOR
{
    public class TEC_NAME : IDisposable
    {
        public uint ecid;
        public string name;
        public int format;
        public int asize;
        public IntPtr ecmax;
        public IntPtr ecmin;
        public IntPtr nominal;
        public string units;

        /// <summary>
        /// Set after the first Dispose so that later Dispose calls, including the finalizer's, skip
        /// clear.
        /// </summary>
        private bool disposed = false;

        public TEC_NAME() { }


        ~TEC_NAME()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        public void clear()
        {
            ecid = 0;
            name = "";
            format = 0;
            asize = 0;

            // Each buffer is freed only when nonzero and is then set to IntPtr.Zero, so a repeated
            // clear skips it instead of freeing it twice.
            if (ecmax != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(ecmax);
                ecmax = IntPtr.Zero;
            }
            if (ecmin != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(ecmin);
                ecmin = IntPtr.Zero;
            }
            if (nominal != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(nominal);
                nominal = IntPtr.Zero;
            }
            units = "";
        }

        /// <summary>
        /// The stored pointers are whatever PtrToFormatData returns for the given pointer, format
        /// and asize, and clear later frees them.
        /// </summary>
        public void set_name_info(string name, int format, int asize, IntPtr ecmin, IntPtr ecmax, IntPtr nominal, string units)
        {
            this.name = name;
            this.format = format;
            this.asize = asize;
            this.ecmin = class_data_lib.PtrToFormatData(ecmin, format, asize, 5586);
            this.ecmax = class_data_lib.PtrToFormatData(ecmax, format, asize, 5587);
            this.nominal = class_data_lib.PtrToFormatData(nominal, format, asize, 5588);
            this.units = units;
        }
    }
}
