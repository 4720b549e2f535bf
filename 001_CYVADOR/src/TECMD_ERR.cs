/*
 * Holds a string and an integer pair that can be set, cleared or copied; Dispose and the finalizer
 * both lead to clear, which runs only once because of the disposed flag.
 */
using System;

namespace CYVADOR
{
    public class TECMD_ERR : IDisposable
    {
        public String cpname;
        public int cepack;

        private bool disposed = false;

        public TECMD_ERR(String cpname, int cepack)
        {
            this.cpname = cpname;
            this.cepack = cepack;
        }

        public TECMD_ERR()
        {
        }

        ~TECMD_ERR()
        {
            this.Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                this.disposed = true;
                // After a manual Dispose, the finalizer no longer needs to run.
                GC.SuppressFinalize(this);
            }
        }

        public void clear()
        {
            this.cpname = null;
            this.cepack = 0;
        }

        public void set(String cpname, int cepack)
        {
            this.cpname = cpname;
            this.cepack = cepack;
        }

        /// <summary>
        /// Returns -1 and leaves dst untouched when src is null; otherwise creates dst if it is
        /// null, copies both fields and returns 0.
        /// </summary>
        public static int copy(ref TECMD_ERR dst, TECMD_ERR src)
        {
            if (src == null) return -1;
            if (dst == null) dst = new TECMD_ERR();
            dst.cpname = src.cpname;
            dst.cepack = src.cepack;
            return 0;
        }
    }
}
