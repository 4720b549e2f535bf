/*
 * Holds error codes with their texts, either singly in TERR_INFO or as a growable array in
 * TERR_INFO_LIST. The copy helpers return -1 for a null source and create the destination when it
 * is null.
 */
using System;

namespace CYVADOR
{
    public class TERR_INFO : IDisposable
    {
        public int errcode;
        public string errtext;

        private bool disposed = false;

        public TERR_INFO()
        {

        }

        ~TERR_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                clear();
                this.disposed = true;
            }
        }

        public void clear()
        {
            errcode = 0;
            errtext = "";
        }

        public void set(int code, string text)
        {
            this.errcode = code;
            this.errtext = text;
        }

        public static int copy(ref TERR_INFO dst_info, TERR_INFO src_info)
        {
            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TERR_INFO();
            }

            // The code is copied, and the text is shared by reference; since strings are
            // immutable, changing one copy's text does not alter the other.
            dst_info.errcode = src_info.errcode;
            dst_info.errtext = src_info.errtext;

            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }
    }

    public class TERR_INFO_LIST : IDisposable
    {
        public int err_count;
        public TERR_INFO[] err_list;

        private bool disposed = false;

        public TERR_INFO_LIST()
        {

        }

        ~TERR_INFO_LIST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                clear();
                this.disposed = true;
            }
        }

        public void clear()
        {
            // The first err_count entries are cleared, and then the array is dropped.
            for (int i = 0; i < err_count; i++)
            {
                err_list[i].clear();
            }

            err_list = null;
            err_count = 0;
        }

        public void add_TERR_INFO_LIST(int code, string text)
        {
            if (err_list == null)
            {
                err_list = new TERR_INFO[0];
            }
            // The array grows by one per call, so err_list.Length stays equal to err_count.
            Array.Resize(ref err_list, err_count + 1);
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = code;
            err_list[err_count++].errtext = text;
        }

        public static int copy(ref TERR_INFO_LIST dst_info, TERR_INFO_LIST src_info)
        {
            int rtcd = (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;

            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TERR_INFO_LIST();
            }

            // dst's old list is replaced, not cleared. An empty source returns
            // ECG_PRILAVEL_NORMAL; otherwise the last element's copy code is returned.
            dst_info.err_list = new TERR_INFO[src_info.err_count];
            dst_info.err_count = src_info.err_count;

            for (int i = 0; i < src_info.err_count; i++)
            {
                dst_info.err_list[i] = new TERR_INFO();
                rtcd = TERR_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
            }

            return rtcd;
        }
    }
}
