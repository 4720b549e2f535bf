/*
 * Pairs an error code with its text. clear resets them to 0 and an empty string, and copy fills a
 * destination, creating it when it is null.
 */
using System;

namespace CYVADOR
{
    public class TERR_INFO : IDisposable
    {
        public int errcode;
        public string errtext;
        private bool disposed = false;

        public TERR_INFO() { }

        ~TERR_INFO() { Dispose(); }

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
            errcode = 0;
            errtext = "";
        }

        public void set(int code, string text)
        {
            errcode = code;
            errtext = text;
        }

        /// <summary>
        /// Returns -1 only for a null source; otherwise it copies both fields and returns 0.
        /// </summary>
        public static int copy(ref TERR_INFO dst_info, TERR_INFO src_info)
        {
            if (src_info == null) return -1;

            if (dst_info == null) dst_info = new TERR_INFO();

            dst_info.errcode = src_info.errcode;
            dst_info.errtext = src_info.errtext;

            return 0;
        }
    }
}
