/*
 * Keeps a fixed pool of max_count trace slots, maps each trace id string to a slot index through
 * class_hash_string, and stores a TTRACE_INFO per slot. Free slots form a singly linked list
 * inside index_id_list: allocate_id takes them from top_ptr and delete returns them at bottom_ptr.
 * set, get and enable work under one static monitor shared by all instances, and enable hands the
 * slot index to a TraceMonitor queue. Monitor locks are reentrant, so set can call allocate_id
 * while already holding the lock.
 */
using System;
using System.Threading;


namespace CYVADOR
{
    public class class_TRACE
    {
        /// <summary>
        /// Head of the free-slot list, which is the next index allocate_id hands out.
        /// </summary>
        private Int32 top_ptr;
        /// <summary>
        /// Tail of the free-slot list, where delete links freed slots.
        /// </summary>
        private Int32 bottom_ptr;
        private Int32 free_count;
        public Int32 id_count;
        /// <summary>
        /// Free-list links: for a free slot, this holds the index of the next free slot, or -1 at
        /// the tail.
        /// </summary>
        public Int32[] index_id_list;
        /// <summary>
        /// Id per slot. An empty or null entry marks a free slot for get_id_list.
        /// </summary>
        public string[] trid_list;
        public Int32 max_count;
        /// <summary>
        /// Static, so this lock is shared by every class_TRACE instance.
        /// </summary>
        private static Object syncObject = new Object();
        public TTRACE_INFO[] tr_info_tab;

        public class_hash_string hash_tab;

        public static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }
        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
        private bool disposed = false;

        /// <summary>
        /// Links every slot into the free list in order. For example, max_id 3 gives index_id_list
        /// [1, 2, -1], top_ptr 0 and bottom_ptr 2. max_id must be at least 1, because the last link
        /// is written unconditionally.
        /// </summary>
        public class_TRACE(Int32 max_id)
        {
            this.max_count = max_id;

            tr_info_tab = new TTRACE_INFO[max_count];
            hash_tab = new class_hash_string();
            index_id_list = new Int32[max_count];
            trid_list = new string[max_count];


            for (Int32 i = 0; i < max_count - 1; ++i)
            {
                index_id_list[i] = i + 1;
            }

            index_id_list[max_count - 1] = -1;

            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;

        }

        ~class_TRACE()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
            {

                delete_all_id();

                hash_tab.terminate_hash_tab();

                index_id_list = new Int32[0];
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }

        /// <summary>
        /// Returns the slot index for id from the hash table, or -1 when id is unknown. It takes no
        /// lock itself.
        /// </summary>
        public Int32 get_x(string id)
        {
            Int32 x = 0;


            if (hash_tab.get_id_x(id, ref x)) return (x);

            return (-1);
        }

        /// <summary>
        /// Performs no bounds or free-slot check, so a free slot yields an empty string or null.
        /// </summary>
        public string get_id(Int32 x)
        {
            return (trid_list[x]);
        }

        public TTRACE_INFO get_TTRACE_INFO(string id)
        {
            Int32 x = 0;

            if (hash_tab.get_id_x(id, ref x) == false) return (null);

            return (tr_info_tab[x]);
        }


        /// <summary>
        /// Returns 1 and clears the existing entry when id is already present. Returns -1 when no
        /// slot is free or the hash insert fails, and otherwise the new slot index. With links [1,
        /// 2, -1] and top_ptr 0, the id gets slot 0 and top_ptr moves to 1.
        /// </summary>
        public Int32 allocate_id(string id)
        {
            TTRACE_INFO pinfo = get_TTRACE_INFO(id);

            if (pinfo != null)
            {
                get_mutex();
                pinfo.clear();
                rls_mutex();

                return 1;
            }

            get_mutex();

            if (free_count == 0) { rls_mutex(); return (-1); }

            Int32 x = top_ptr;

            if (hash_tab.put_x_id(x, id))
            {
                this.top_ptr = index_id_list[x];
                --free_count;
                ++id_count;

                tr_info_tab[x] = new TTRACE_INFO();
                tr_info_tab[x].trid = id;
                trid_list[x] = id;
            }
            else
            {
                x = -1;
            }

            rls_mutex();

            return (x);

        }

        /// <summary>
        /// Stores a copy of src_info under id and allocates a slot first when id is new. Returns -1
        /// when no slot can be allocated, else 0, whatever TTRACE_INFO.copy returns.
        /// </summary>
        public Int32 set(string id, TTRACE_INFO src_info)
        {
            get_mutex();

            TTRACE_INFO pinfo = get_TTRACE_INFO(id);

            if (pinfo == null)
            {
                allocate_id(id);
                pinfo = get_TTRACE_INFO(id);
                if (pinfo == null) { rls_mutex(); return (-1); }
            }
            else
            {
                pinfo.clear();
            }

            pinfo.trid = src_info.trid;

             TTRACE_INFO.copy(ref pinfo, src_info);
            
            rls_mutex();

            return (0);
        }

        /// <summary>
        /// Copies the stored entry into dst_info and returns the copy's result, or -1 when id is
        /// unknown.
        /// </summary>
        public Int32 get(string id, ref TTRACE_INFO dst_info)
        {
            Int32 rt = 0;

            get_mutex();

            TTRACE_INFO pinfo = get_TTRACE_INFO(id);

            if (pinfo == null) rt = (-1);
            else
            {
                rt = TTRACE_INFO.copy(ref dst_info, pinfo);
            }

            rls_mutex();

            return (rt);
        }

        /// <summary>
        /// Deletes each occupied slot by its trid, which returns the slot to the free list. It then
        /// replaces the table with an empty one and zeroes id_count.
        /// </summary>
        public void delete_all_id()
        {
            Int32 i = 0;

            while (i < max_count)
            {
                if (tr_info_tab[i] == null)
                {
                    ++i;
                    continue;
                }

                delete(tr_info_tab[i].trid);

                ++i;
            }

            tr_info_tab = new TTRACE_INFO[max_count];

            id_count = 0;
        }

        /// <summary>
        /// Clears the entry and appends its slot at the free-list tail. With free list 1 → 2 and
        /// bottom_ptr 2, deleting slot 0 sets index_id_list[2] = 0, index_id_list[0] = -1 and
        /// bottom_ptr 0, which gives 1 → 2 → 0.
        /// </summary>
        public void delete(string id)
        {
            Int32 x = get_x(id);

            if (x == -1) return;

            TTRACE_INFO pinfo = get_TTRACE_INFO(id);

            if (pinfo == null) return;

            get_mutex();


            pinfo.clear();
            tr_info_tab[x] = null;
            hash_tab.hash_tab_delete(x, id);

            index_id_list[bottom_ptr] = x;
            index_id_list[x] = -1;
            trid_list[x] = "";
            bottom_ptr = x;
            // When no slot was free, top_ptr does not lead to a free slot, so the freed slot also
            // becomes the head.
            if (free_count == 0) top_ptr = x;
            ++free_count;
            --id_count;

            rls_mutex();

        }

        /// <summary>
        /// Returns -1 for an unknown id. Otherwise it puts the slot index on TraceMonitor's end
        /// queue when totsmp is 0, or on its begin queue when it is not, and returns 0.
        /// </summary>
        public Int32 enable(string id)
        {
            Int32 rt = 0;

            get_mutex();

            TTRACE_INFO pinfo = get_TTRACE_INFO(id);

            if (pinfo == null) rt = (-1);
            else
            {
                Int32 x = get_x(id);
                if (x == -1) rt = (-1);
                else
                {
                    if (pinfo.totsmp == 0)
                    {
                        TraceMonitor.put_end_queue(x);
                    }
                    else
                    {
                        TraceMonitor.put_begin_queue(x);
                    }
                }
            }

            rls_mutex();

            return (rt);
        }

        /// <summary>
        /// Writes up to max_buff live ids into list_buff in slot order and returns how many were
        /// written. Slots whose id is empty or null are skipped.
        /// </summary>
        public Int32 get_id_list(string[] list_buff, Int32 max_buff)
        {
            Int32 i = 0;
            Int32 n = 0;

            for (; i < max_count; ++i)
            {
                if (n >= max_buff) break;
                if (string.IsNullOrEmpty(trid_list[i])) continue;
                list_buff[n++] = trid_list[i];
            }
            return (n);
        }

        public Int32 get_id_count()
        {
            return (id_count);
        }

    }
}
