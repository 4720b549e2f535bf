/*
 * Keeps up to a fixed number of report records (TRP_INFO) in numbered slots. Each record can be
 * found by id, or by name, through hash_tab, which maps ids and names to slot indexes. Free slots
 * form a singly linked list threaded through index_id_list: allocation takes the head top_ptr and
 * deletion returns a slot at the tail bottom_ptr, while free_count and id_count track both sides.
 * allocate_id, alloc_and_set, get and delete serialize on one static monitor through get_mutex and
 * rls_mutex, which must be called in pairs. get_TRP_CONTENT expands a record into a TRP_CONTENT
 * tree by looking up each of its v ids in class_V and following links recursively.
 */
using System;

namespace CYVADOR
{
    public class class_Report
    {
        public static int v_change = 0;

        /// <summary>
        /// Static, so every instance of class_Report maps ids and names to slot indexes through
        /// this same table.
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin();

        public int max_count;

        /// <summary>
        /// Record for each slot; null marks a free slot, which get_id_list, get_id_name_list and
        /// delete_all_id rely on when scanning.
        /// </summary>
        public TRP_INFO[] rp_info_tab;

        /// <summary>
        /// top_ptr is the first free slot, bottom_ptr the last one in the free list, and free_count
        /// its length; once free_count reaches zero, top_ptr holds -1 until a delete resets it.
        /// </summary>
        private int top_ptr, bottom_ptr, free_count;

        public int id_count;

        /// <summary>
        /// Next-free link for each free slot, with -1 ending the list; entries of occupied slots
        /// are not read until the slot is freed again.
        /// </summary>
        public int[] index_id_list;

        /// <summary>
        /// Id stored per slot so delete_all_id can find the id of each occupied slot by index.
        /// </summary>
        public uint[] rpid_list;

        private static readonly Object syncObject = new Object();

        /// <summary>
        /// Blocks until the static lock is free; each call must be matched by rls_mutex on the same
        /// thread, since Monitor.Exit throws when the thread does not hold the lock.
        /// </summary>
        public static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        private bool disposed = false;
        public class_Report(int max_id)
        {
            this.init(max_id);
        }
        ~class_Report()//析构函数
        {
            this.Dispose();
        }
        /// <summary>
        /// The disposed flag makes later calls, including the one from the finalizer, do nothing,
        /// and SuppressFinalize keeps the finalizer from running after an explicit call.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                this.delete_all_id();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        /// <summary>
        /// Links every slot into the free list in index order: for max_id 3, index_id_list becomes
        /// {1, 2, -1} with top_ptr 0 and bottom_ptr 2, so the first allocations take slots 0, 1, 2
        /// in turn. max_id must be at least 1, or writing index max_count - 1 goes out of range.
        /// </summary>
        public void init(int max_id)
        {
            max_count = max_id;

            rpid_list = new uint[max_id];
            rp_info_tab = new TRP_INFO[max_id];
            index_id_list = new int[max_count];

            for (int n = 0; n < max_count - 1; n++)
            {
                index_id_list[n] = n + 1;
            }
            index_id_list[max_count - 1] = -1;

            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }

        // x        -1: 此代号无效或ID不存在于表中
        public int get_x(uint id)
        {
            int x = 0;

            if (hash_tab.get_id_x(id, ref x) == true)
            {
                return x;
            }

            return -1;  // NAK
        }

        /// <summary>
        /// Returns the live record, not a copy, so callers that change it change the table; null
        /// when hash_tab has no slot for the id.
        /// </summary>
        public TRP_INFO get_TRP_INFO(uint id)
        {
            int x = 0;

            if (hash_tab.get_id_x(id, ref x) == false)
                return null;

            return rp_info_tab[x];
        }

        /// <summary>
        /// Takes the head of the free list as the new slot; if hash_tab.put_x_id refuses the
        /// id/slot pair, nothing else changes and -1 is returned.
        /// </summary>
        public int allocate_id(uint id)
        {
            int x;

            if (free_count == 0)
                return -1;

            get_mutex();

            x = top_ptr;

            if (true == hash_tab.put_x_id(x, id))
            {
                // Advance the head to the next free slot; after the last free slot this sets
                // top_ptr to -1.
                top_ptr = index_id_list[x];

                free_count--;
                id_count++;

                rp_info_tab[x] = new TRP_INFO(id);

                rpid_list[x] = id;
            }
            else
            {
                x = -1;
            }

            rls_mutex();

            return x;   // 0,1,2...     -1: NAK
        }

        /// <summary>
        /// Does what allocate_id does, then registers src_info.name in hash_tab for get_id_by_name
        /// and copies the v arrays into fresh arrays, so later changes to src_info do not reach the
        /// table. When src_info.vid_list is null the ids stay 0 while names are still copied.
        /// </summary>
        public int alloc_and_set(uint id, TRP_INFO src_info)
        {
            int x;

            if (free_count == 0)
                return -1;

            get_mutex();

            x = top_ptr;

            if (true == hash_tab.put_x_id(x, id))
            {
                top_ptr = index_id_list[x];

                free_count--;
                id_count++;

                rp_info_tab[x] = new TRP_INFO(id);

                rpid_list[x] = id;

                hash_tab.put_x_name(x, src_info.name);

                rp_info_tab[x].rpid = src_info.rpid;
                rp_info_tab[x].name = src_info.name;

                rp_info_tab[x].v_count = src_info.v_count;
                rp_info_tab[x].vid_list = new uint[src_info.v_count];
                rp_info_tab[x].vname_list = new string[src_info.v_count];

                for (int n = 0; n < src_info.v_count; n++)
                {
                    if (src_info.vid_list != null)
                        rp_info_tab[x].vid_list[n] = src_info.vid_list[n];
                    rp_info_tab[x].vname_list[n] = src_info.vname_list[n];
                }
            }
            else
            {
                x = -1;
            }

            rls_mutex();

            return x;   // 0,1,2...     -1: NAK
        }

        /// <summary>
        /// Updates the record for id in place, allocating one first if the id is unknown; returns
        /// -1 only when that allocation fails.
        /// </summary>
        public int set(uint id, TRP_INFO src_info)
        {
            int x;

            TRP_INFO p = get_TRP_INFO(id);

            if (p == null)
            {
                x = allocate_id(id);
                if (x < 0)
                    return -1;

                p = get_TRP_INFO(id);
            }

            p.name = src_info.name;

            p.v_count = src_info.v_count;

            // With v_count 0 no arrays are built and the record keeps whatever arrays it already
            // had.
            if (p.v_count > 0)
            {
                p.vid_list = new uint[p.v_count];
                p.vname_list = new string[p.v_count];

                for (int n = 0; n < p.v_count; n++)
                {
                    if (src_info.vid_list != null)
                        p.vid_list[n] = src_info.vid_list[n];
                    p.vname_list[n] = src_info.vname_list[n];
                }
            }

            return 0;
        }

        /// <summary>
        /// Copies the record into dst_info through TRP_INFO.copy while holding the lock; both
        /// return paths release it.
        /// </summary>
        public int get(uint id, ref TRP_INFO dst_info)
        {
            get_mutex();

            TRP_INFO p = get_TRP_INFO(id);

            if (p == null)
            {
                rls_mutex();

                return -1;
            }

            TRP_INFO.copy(ref dst_info, p);

            rls_mutex();

            return 0;
        }

        /// <summary>
        /// Finds the slot by name in hash_tab, then reads the id from that slot's record; id is
        /// left untouched on failure.
        /// </summary>
        public int get_id_by_name(string rp_name, ref uint id)
        {
            int x = 0;

            if (hash_tab.get_name_x(rp_name, ref x) == true)
            {
                id = rp_info_tab[x].rpid;
                return 0; // ACK
            }

            return -1;  // NAK
        }

        public int get_id_count()
        {
            return this.id_count;
        }

        /// <summary>
        /// Writes ids of occupied slots in slot order, not allocation order, stopping once max_buff
        /// entries are written, and returns how many were written; list_buff must hold at least
        /// max_buff entries.
        /// </summary>
        public int get_id_list(uint[] list_buff, int max_buff)
        {
            int j;

            j = 0;
            for (int s = 0; s < this.max_count; s++)
            {
                if (j >= max_buff)
                    break;

                if (rp_info_tab[s] == null)
                    continue;

                list_buff[j] = rp_info_tab[s].rpid;
                j++;
            }

            return j;
        }

        public int get_id_name_list(uint[] list_buff, string[] name_buff, int max_buff)
        {
            int j;

            j = 0;
            for (int s = 0; s < this.max_count; s++)
            {
                if (j >= max_buff)
                    break;

                if (rp_info_tab[s] == null)
                    continue;

                list_buff[j] = rp_info_tab[s].rpid;
                name_buff[j] = rp_info_tab[s].name;
                j++;
            }

            return j;
        }

        public int set_name(uint id, string name)
        {
            TRP_INFO p = get_TRP_INFO(id);
            if (p == null)
                return -1;

            p.name = name;

            return 0;
        }

        public string get_name(uint id)
        {
            TRP_INFO p = get_TRP_INFO(id);
            if (p == null)
                return "";

            return p.name;
        }

        /// <summary>
        /// Returns a fresh copy of the record's v ids and their count; vid_list is reassigned only
        /// when the count is above zero, so an unknown id or an empty record returns 0 and leaves
        /// the caller's array as it was.
        /// </summary>
        public int get_v_list(uint id, ref uint[] vid_list)
        {
            TRP_INFO p = get_TRP_INFO(id);
            if (p == null)
                return 0;

            int n = p.v_count;

            if (n > 0)
            {
                vid_list = new uint[n];

                for (int j = 0; j < n; j++)
                {
                    vid_list[j] = p.vid_list[j];
                }
            }

            return n;
        }

        public int get_v_name_list(uint id, ref uint[] vid_list, ref string[] name_list)
        {
            TRP_INFO p = get_TRP_INFO(id);
            if (p == null)
                return 0;

            int n = p.v_count;

            if (n > 0)
            {
                vid_list = new uint[n];
                name_list = new string[n];

                for (int j = 0; j < n; j++)
                {
                    vid_list[j] = p.vid_list[j];
                    name_list[j] = p.vname_list[j];
                }
            }

            return n;
        }

        /// <summary>
        /// Walks every slot and removes each occupied one through delete, which also returns the
        /// slot to the free list.
        /// </summary>
        public void delete_all_id()
        {
            for (int j = 0; j < max_count; j++)
            {
                if (rp_info_tab[j] == null)
                    continue;

                this.delete(this.rpid_list[j]);

                hash_tab.hash_tab_delete(j, this.rpid_list[j]);

                rp_info_tab[j] = null;
            }

            id_count = 0;
        }

        /// <summary>
        /// Returns the slot to the tail of the free list. Example: with all three slots of a table
        /// in use, top_ptr is -1 and free_count 0, so deleting slot 1 sets top_ptr and bottom_ptr
        /// to 1 with index_id_list[1] = -1; deleting slot 0 next sets index_id_list[1] = 0 and
        /// moves bottom_ptr to 0.
        /// </summary>
        public void delete(uint id)
        {
            int x = 0;

            if (false == hash_tab.get_id_x(id, ref x))
                return;

            get_mutex();

            TRP_INFO p = get_TRP_INFO(id);

            if (p != null)
            {
                p.clear();

                rp_info_tab[x] = null;

                hash_tab.hash_tab_delete(x, id);

                index_id_list[x] = -1;
                if (free_count == 0)
                    top_ptr = x;
                else
                    index_id_list[bottom_ptr] = x;
                bottom_ptr = x;
                free_count++;
                id_count--;
            }

            rls_mutex();
        }

        /// <summary>
        /// Fills rc_info with one TV_CONTENT per v id of the record, each holding that v's format,
        /// size and converted value; only entries with format 0 get a link_list, built by
        /// resolve_v_link. Returns 0 on success, and -1 if the id is unknown, rc_info is null, or
        /// any v in the tree is missing from class_V, in which last case rc_info is cleared.
        /// </summary>
        public int get_TRP_CONTENT(uint rpid, ref TRP_CONTENT rc_info)
        {
            int R = 0;

            TRP_INFO p = get_TRP_INFO(rpid);
            if (p == null)
                return -1;

            if (rc_info == null)
                return -1;

            rc_info.rpid = p.rpid;

            int j, n;
            uint vid;
            TV_INFO v;
            int format;
            int size;


            n = rc_info.v_count = p.v_count;
            if (n > 0)
            {
                rc_info.v_list = new TV_CONTENT[n];

                for (j = 0; j < n; j++)
                {
                    rc_info.v_list[j] = new TV_CONTENT();

                    vid = rc_info.v_list[j].vid = p.vid_list[j];

                    v = class_V.get_TV_INFO(vid);
                    if (v == null)
                    {
                        R = -1;
                        break;
                    }

                    // get ptr, convert to value(string or u64, ...)
                    format = rc_info.v_list[j].format = v.format;
                    size = rc_info.v_list[j].size = v.asize;
                    rc_info.v_list[j].value = class_data_lib.PtrToFormatData(v.value, format, size, 5538);
                    PRILAVEL_Malloc.AllocMemory(rc_info.v_list[j].value, size, 2730);

                    if (format != 0)
                        continue;

                    // resolve v link level by level:   0: ACK   -1: NAK
                    rc_info.v_list[j].count = v.link_v_count;
                    if (rc_info.v_list[j].count > 0)
                    {
                        rc_info.v_list[j].link_list = new TV_CONTENT[rc_info.v_list[j].count];

                        for (int k = 0; k < rc_info.v_list[j].count; k++)
                        {
                            rc_info.v_list[j].link_list[k] = new TV_CONTENT();

                            R = resolve_v_link(v.link_vid_list[k], ref rc_info.v_list[j].link_list[k]);

                            if (R < 0)
                                break;
                        }
                    }

                    // A failed link leaves R negative; this stops the outer loop as well, so the
                    // clear below runs.
                    if (R < 0)
                        break;
                }
            }

            if (R < 0)
            {
                rc_info.clear();
            }

            return R;
        }

        // 0: ACK   -1: NAK
        public int resolve_v_link(uint vid, ref TV_CONTENT vc_info)
        {
            // Fills vc_info from the TV_INFO of vid and, for format 0, recurses into each linked
            // vid, so the depth of the result follows the link chain; the first failure at any
            // depth stops the loop and is passed up to the caller.
            int R = 0;

            TV_INFO v = class_V.get_TV_INFO(vid);

            if (v == null)
                return -1;

            vc_info.vid = vid;

            vc_info.format = v.format;
            vc_info.size = v.asize;
            vc_info.value = class_data_lib.PtrToFormatData(v.value, v.format, v.asize, 5539);

            if (v.format != 0)
                return R;

            // resolve v link level by level
            int n = vc_info.count = v.link_v_count;
            if (n > 0)
            {
                vc_info.link_list = new TV_CONTENT[n];

                for (int j = 0; j < n; j++)
                {
                    vc_info.link_list[j] = new TV_CONTENT();

                    R = resolve_v_link(v.link_vid_list[j], ref vc_info.link_list[j]);
                    if (R < 0)
                        break;
                }
            }

            return R;
        }

    }           // end class
}
