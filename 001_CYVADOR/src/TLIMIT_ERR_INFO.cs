/*
 * Holds limit records for one id and frees the unmanaged memory those records point to.
 * TLIMIT_ERR_INFO keeps pairs of a limit id and an ack value in two parallel arrays that grow by
 * one entry per add_err call. Its init_set fills format and asize from the TV_INFO that
 * class_V.get_TV_INFO returns for the id. TLIMIT_RSP_INFO owns IntPtr bounds, both its own min and
 * max and the upperdb and lowerdb of each TLIMIT_ID_INFO entry, and releases them through
 * DSH_Malloc.FreeMemory in clear. Dispose and the finalizer both call clear, and TLIMIT_RSP_LIST
 * clears every TLIMIT_RSP_INFO it holds in the same way.
 */
using System;

namespace CYVADOR
{
    public class TLIMIT_ERR_INFO
    {
        public UInt32 vid;
        public Int32 format;
        public Int32 asize;
        public Int32 lvack;
        public Int32 lmt_count;
        /// <summary>
        /// Parallel to limitack: index ix of both arrays is one pair, and lmt_count of them are in
        /// use. Both stay null until the first add_err.
        /// </summary>
        public Int32[] limit_id = null;
        public Int32[] limitack = null;

        /// <summary>
        /// Gate for add_err; it starts true and init_set sets it true again.
        /// </summary>
        public bool id_flag = true;

        public TLIMIT_ERR_INFO()
        {
        }

        // ********************************************
        // constructor
        // ********************************************
        public TLIMIT_ERR_INFO(UInt32 vid,
                        Int32 lvack)
        {
            // The return of init_set is dropped, so an unknown id still leaves vid and lvack set,
            // with format and asize at their defaults.
            init_set(vid, lvack);
        }

        // ********************************************
        // method
        // ********************************************
        public void clear()
        {
            // format, asize and id_flag are kept; only the id, the ack and the pairs are reset.
            vid = 0;
            lvack = 0;
            lmt_count = 0;
            limit_id = null;
            limitack = null;
        }

        public Int32 init_set(UInt32 vid,
                     Int32 lvack)
        {
            TV_INFO v_info;

            this.vid = vid;
            this.lvack = lvack;
            // Returns -1 when no TV_INFO exists for the id. By then vid and lvack are already
            // stored, but format and asize keep their earlier values.
            v_info = class_V.get_TV_INFO(vid);
            if (v_info == null)
            {
                return (-1);
            }

            id_flag = true;
            format = v_info.format;
            asize = v_info.asize;
            return (0);
        }

        public Int32 add_err(Int32 lmt_id,
                    Int32 lmt_ack)
        {
            if (id_flag == false)
            {
                return (-1);
            }

            // A count of 0 starts fresh one-element arrays and drops any arrays left over;
            // otherwise both arrays grow by one. After three calls lmt_count is 3 and each array
            // holds 3 entries, the newest at index 2.
            if (lmt_count == 0)
            {
                limit_id = new Int32[1];
                limitack = new Int32[1];
            }
            else
            {
                Array.Resize(ref limit_id, lmt_count + 1);
                Array.Resize(ref limitack, lmt_count + 1);
            }

            limit_id[lmt_count] = lmt_id;
            limitack[lmt_count] = lmt_ack;

            ++lmt_count;
            return (0);
        }

        /// <summary>
        /// Deep copy of vid, lvack and the pairs into dst, creating dst when it is null; format,
        /// asize and id_flag are not copied. Returns -1 only for a null src. src must hold
        /// lmt_count entries in each array, and a count of 0 gives dst empty arrays rather than
        /// null.
        /// </summary>
        public static Int32 copy(
                ref TLIMIT_ERR_INFO dst,
                TLIMIT_ERR_INFO src)
        {
            Int32 ix;

            if (src == null)
            {
                return (-1);
            }
            if (dst == null)
            {
                dst = new TLIMIT_ERR_INFO();
            }
            dst.vid = src.vid;
            dst.lvack = src.lvack;
            dst.lmt_count = src.lmt_count;
            dst.limit_id = new Int32[src.lmt_count];
            dst.limitack = new Int32[src.lmt_count];
            for (ix = 0; ix < src.lmt_count; ix++)
            {
                dst.limit_id[ix] = src.limit_id[ix];
                dst.limitack[ix] = src.limitack[ix];
            }
            return (0);
        }
    }

    public class TLIMIT_RSP_INFO : IDisposable
    {
        public UInt32 vid;
        public string units;
        public Int32 format;
        public Int32 asize;
        public IntPtr limit_min;
        public IntPtr limit_max;
        public Int32 limitid_count;
        public TLIMIT_ID_INFO[] limitid_list;

        private bool disposed = false;
        public TLIMIT_RSP_INFO()
        {
        }
        ~TLIMIT_RSP_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            // The flag makes clear run once even when both Dispose and the finalizer run.
            if (!this.disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            vid = 0;
            units = "";
            format = asize = 0;
            // Each pointer is zeroed after it is freed, so a second clear frees nothing twice.
            if (limit_min != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(limit_min);
                limit_min = IntPtr.Zero;
            }
            if (limit_max != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(limit_max);
                limit_max = IntPtr.Zero;
            }
            // Every entry's bounds are freed; a decode that failed part way leaves the entries
            // after the failing one null, so the first null ends the filled ones.
            for (int ix = 0; ix < limitid_count && limitid_list[ix] != null; ix++)
            {
                if (limitid_list[ix].upperdb != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(limitid_list[ix].upperdb);
                    limitid_list[ix].upperdb = IntPtr.Zero;
                }
                if (limitid_list[ix].lowerdb != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(limitid_list[ix].lowerdb);
                    limitid_list[ix].lowerdb = IntPtr.Zero;
                }
            }
            // limitid_list itself is kept; only the count drops to 0, so the loop above skips it
            // next time.
            limitid_count = 0;
        }
    }

    public class TLIMIT_RSP_LIST : IDisposable
    {
        public Int32 vid_count;
        public TLIMIT_RSP_INFO[] limit_list;

        private bool disposed = false;

        public TLIMIT_RSP_LIST()
        {
        }
        ~TLIMIT_RSP_LIST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            // Assumes limit_list holds vid_count non-null entries; each entry frees its own
            // unmanaged bounds.
            for (int ix = 0; ix < vid_count; ix++)
            {
                limit_list[ix].clear();
            }
            vid_count = 0;
            limit_list = null;
        }
    }

}
