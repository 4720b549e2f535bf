/*
 * Keeps a growable array of TERR_INFO entries with err_count as the number in use.
 * add_TERR_INFO_LIST appends one entry per call, and clear empties each entry before dropping the
 * array. copy rebuilds a destination list, creating it when it is null, so its first err_count
 * slots hold new entries copied from the source.
 */
using System;

namespace CYVADOR
{
    public class TERR_INFO_LIST : IDisposable
    {
        public int err_count;
        public TERR_INFO[] err_list;

        private bool disposed = false;

        public TERR_INFO_LIST() { }

        ~TERR_INFO_LIST() { Dispose(); }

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
            // Relies on err_count never exceeding the array's length.
            for (int i = 0; i < err_count; i++)
            {
                err_list[i].clear();
            }

            err_list = null;
            err_count = 0;
        }

        public void add_TERR_INFO_LIST(int code, string text)
        {
            if (err_list == null) err_list = new TERR_INFO[0];

            // Grows by exactly one slot per call; err_count is then advanced while the text is
            // stored.
            Array.Resize(ref err_list, err_count + 1);

            err_list[err_count] = new TERR_INFO();

            err_list[err_count].errcode = code;
            err_list[err_count++].errtext = text;
        }

        public static int copy(ref TERR_INFO_LIST dst_info, TERR_INFO_LIST src_info)
        {
            int ret = 0;

            if (src_info == null) return -1;

            if (dst_info == null) dst_info = new TERR_INFO_LIST();

            // Resizes only when the destination is too short; a longer array keeps its slots
            // beyond err_count.
            if (dst_info.err_list == null || dst_info.err_list.Length < src_info.err_count)
                Array.Resize(ref dst_info.err_list, src_info.err_count);
            dst_info.err_count = src_info.err_count;

            for (int i = 0; i < src_info.err_count; i++)
            {
                dst_info.err_list[i] = new TERR_INFO();
                ret = TERR_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
            }

            // Returns the last TERR_INFO.copy result, or 0 when the source is empty.
            return ret;
        }
    }
}
