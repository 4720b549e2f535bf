/*
 * Keeps a fixed-capacity table of TCE_INFO entries keyed by uint id, where each entry carries a
 * name, an enabled flag and a list of report ids and names. A free chain, walked from top_ptr
 * through index_id_list, hands out table indexes, while the static hash_tab maps ids and names to
 * those indexes for lookup. One class-wide monitor guards allocation, the report-list updates and
 * full deletion; several simple getters and setters read or write entries without taking it.
 * Changes to the enabled flag or to report links set the static v_change flag to 1.
 */
using System;
using System.Threading;

namespace CYVADOR
{
    public class class_CE
    {
        private Boolean disposed = false;
        /// <summary>
        /// A single static lock object shared by every instance; Monitor is reentrant, so a thread
        /// already holding it can enter again.
        /// </summary>
        static object syncObject = new object();
        public static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }
        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }

        public int max_count;
        public TCE_INFO[] ce_info_tab;

        /// <summary>
        /// Set to 1 by set_ceed and update_rp_link; this class never sets it back to 0.
        /// </summary>
        static public int v_change = 0;
        /// <summary>
        /// Static, so every class_CE instance looks ids and names up in the same hash table.
        /// </summary>
        static public class_hash_bin hash_tab = new class_hash_bin();

        int top_ptr;
        int bottom_ptr;
        int free_count;

        public int id_count;
        /// <summary>
        /// index_id_list[x] is the next free index after x, and -1 ends the chain.
        /// </summary>
        public int[] index_id_list;
        public UInt32[] ceid_list;

        int check = 0;
        /// <summary>
        /// For example, max_id 4 builds the chain 0→1→2→3→-1 with top_ptr 0; max_id must be at
        /// least 1, since index max_count-1 is written.
        /// </summary>
        public class_CE(int max_id)
        {
            if (check != 0)
            {
                check = 0;
            }
            max_count = max_id;

            ceid_list = new UInt32[max_id];
            ce_info_tab = new TCE_INFO[max_id];

            index_id_list = new int[max_count];
            for (int i = 0; i < max_count - 1; i++)
            {
                index_id_list[i] = i + 1;
            }
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }
        ~class_CE() { Dispose(); }
        public void Dispose()
        {
            if (disposed == false)
            {
                delete_all_id();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Returns the table index for id, or -1 when hash_tab has no entry for it.
        /// </summary>
        public int get_x(uint id)
        {
            int idx = 0;
            if (hash_tab.get_id_x(id, ref idx))
            {
                return idx;
            }
            return -1;
        }
        public TCE_INFO get_TCE_INFO(uint id)
        {
            int x = 0;
            if (hash_tab.get_id_x(id, ref x) == false)  return null;
            return ce_info_tab[x];
        }
        /// <summary>
        /// Returns the new index, or -1 when the table is full or hash_tab.put_x_id rejects the
        /// pair, in which case the chain is untouched.
        /// </summary>
        public int allocate_id(uint id)
        {
            // free_count is read under the lock.
            get_mutex();
            if (free_count == 0) { rls_mutex(); return -1; }
            int x = top_ptr;
            if (hash_tab.put_x_id(x, id))
            {
                // Indexes are never pushed back onto the chain, so they are handed out as 0, 1, 2
                // and so on and live entries fill indexes 0 to id_count-1; get_id_list and
                // delete_all_id rely on this.
                top_ptr = index_id_list[x];
                free_count--;
                id_count++;
                ce_info_tab[x] = new TCE_INFO(id);
                ceid_list[x] = id;
            }
            else
            {
                x = -1;
            }
            rls_mutex();
            return x;
        }
        public int alloc_and_set(uint id, TCE_INFO src_info)
        {
            if (free_count == 0) return -1;
            get_mutex();
            int x = top_ptr;
            if (hash_tab.put_x_id(x, id))
            {
                top_ptr = index_id_list[x];
                free_count--;
                id_count++;
                ce_info_tab[x] = new TCE_INFO(id);
                ceid_list[x] = id;
                // Registering the name lets get_id_by_name find this entry.
                hash_tab.put_x_name(x, src_info.name);
                ce_info_tab[x].ceid = src_info.ceid;
                ce_info_tab[x].name = src_info.name;
                ce_info_tab[x].enabled = src_info.enabled;
                ce_info_tab[x].rp_count = src_info.rp_count;
                ce_info_tab[x].rpid_list = new UInt32[src_info.rp_count];
                ce_info_tab[x].rpname_list = new string[src_info.rp_count];
                // src_info.rpname_list must be non-null with at least rp_count entries.
                for (int i = 0; i < src_info.rp_count; i++)
                {
                    // A source without report ids, as the loaders pass, leaves every id 0.
                    if (src_info.rpid_list != null) ce_info_tab[x].rpid_list[i] = src_info.rpid_list[i];
                    ce_info_tab[x].rpname_list[i] = src_info.rpname_list[i];
                }
            }
            else
            {
                x = -1;
            }
            rls_mutex();
            return x;
        }
        /// <summary>
        /// Copies name, enabled, flag and the report lists but not ceid; unlike alloc_and_set, it
        /// does not register the name with hash_tab.
        /// </summary>
        public int set(uint id, TCE_INFO src_info)
        {
            int x;
            TCE_INFO dst_info = get_TCE_INFO(id);
            // A missing entry is allocated under id.
            if (dst_info == null)
            {
                x = allocate_id(id);
                if (x < 0) return -1;
                dst_info = get_TCE_INFO(id);
            }
            get_mutex();
            dst_info.name = src_info.name;
            dst_info.enabled = src_info.enabled;
            dst_info.flag = src_info.flag;
            dst_info.rp_count = src_info.rp_count;
            // With rp_count 0 the old arrays stay in place, but rp_count now reports them as
            // empty.
            if (dst_info.rp_count > 0)
            {
                UInt32[] ids = src_info.rpid_list; string[] names = src_info.rpname_list;   // src may be dst itself (S2F35)
                dst_info.rpid_list = new UInt32[dst_info.rp_count];
                dst_info.rpname_list = new string[dst_info.rp_count];
                for (int i = 0; i < dst_info.rp_count; i++)
                {
                    if (ids != null) dst_info.rpid_list[i] = ids[i];
                    // A names array shorter than rp_count leaves the remaining names null.
                    if (names != null && i < names.Length) dst_info.rpname_list[i] = names[i];
                }
            }
            rls_mutex();
            return 0;
        }
        /// <summary>
        /// Returns -1 for an unknown id; otherwise fills dst_info through TCE_INFO.copy while
        /// holding the lock.
        /// </summary>
        public int get(UInt32 id, ref TCE_INFO dst_info)
        {
            get_mutex();
            TCE_INFO src_info = get_TCE_INFO(id);
            if (src_info == null)
            {
                rls_mutex();
                return -1;
            }

            TCE_INFO.copy(ref dst_info, src_info);
            rls_mutex();
            return 0;
        }
        public int get_id_count()
        {
            return id_count;
        }
        /// <summary>
        /// Writes ids from table index 0 upward, stopping at max_buff, and returns how many were
        /// written.
        /// </summary>
        public int get_id_list(UInt32[] list_buff, int max_buff)
        {
            int i = 0;
            for (; i < id_count; i++)
            {
                if (i >= max_buff) break;
                list_buff[i] = ce_info_tab[i].ceid;
            }
            return i;
        }
        public int get_id_name_list(UInt32[] list_buff, string[] name_buff, int max_buff)
        {
            int i = 0;
            for (; i < id_count; i++)
            {
                if (i >= max_buff) break;
                list_buff[i] = ce_info_tab[i].ceid;
                name_buff[i] = ce_info_tab[i].name;
            }
            return i;
        }
        public int get_id_by_name(string ce_name, ref UInt32 id)
        {
            int x = 0;
            if (hash_tab.get_name_x(ce_name, ref x))
            {
                id = ce_info_tab[x].ceid;
                return 0;
            }
            return -1;
        }
        public int set_name(UInt32 id, string name)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return -1;
            info.name = name;
            return 0;
        }
        /// <summary>
        /// An unknown id gives an empty name rather than null.
        /// </summary>
        public string get_name(UInt32 id)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return "";
            return info.name;
        }
        public int set_ceed(UInt32 id, bool f)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return -1;
            info.enabled = f;
            v_change = 1;
            return 0;
        }
        public int get_ceed(UInt32 id, ref Boolean f)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return -1;
            f = info.enabled;
            return 0;
        }
        /// <summary>
        /// Returns 1 only for a known, enabled entry, so 0 covers both a disabled entry and an
        /// unknown id.
        /// </summary>
        public int get_ceed(UInt32 id)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return 0;
            if (info.enabled) return 1;
            return 0;
        }
        /// <summary>
        /// Returns the report count; when it is 0 or the id is unknown, rpid_list is left as the
        /// caller passed it.
        /// </summary>
        public int get_rp_list(uint id, ref UInt32[] rpid_list)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return 0;
            get_mutex();
            int count = info.rp_count;
            if (count > 0)
            {
                rpid_list = new UInt32[count];
                for (int i = 0; i < count; i++)
                {
                    rpid_list[i] = info.rpid_list[i];
                }
            }
            rls_mutex();
            return count;
        }
        public int get_rp_name_list(uint id, ref UInt32[] rpid_list, ref string[] name_list)
        {
            TCE_INFO info = get_TCE_INFO(id);
            if (info == null) return 0;
            class_data_lib.copy_uint_list(ref rpid_list, info.rpid_list, info.rp_count);
            class_data_lib.copy_string_list(ref name_list, info.rpname_list, info.rp_count);
            return info.rp_count;
        }
        /// <summary>
        /// Clears each live entry and removes its id from hash_tab; e.g. with id_count 3, indexes
        /// 0, 1 and 2 are emptied and the next allocation reuses index 0.
        /// </summary>
        public void delete_all_id()
        {
            get_mutex();
            for (int i = 0; i < id_count; i++)
            {
                delete(ceid_list[i]);
                hash_tab.hash_tab_delete(i, ceid_list[i]);
                ce_info_tab[i] = null;
            }
            id_count = 0;
            // The free chain is never relinked, so the table is handed out from index 0 again.
            top_ptr = 0;
            free_count = max_count;
            rls_mutex();
        }
        /// <summary>
        /// Blanks the entry's contents but keeps its table slot and hash mapping, so id_count and
        /// lookups by id are unchanged.
        /// </summary>
        public void delete(UInt32 id)
        {
            TCE_INFO src_info;
            src_info = get_TCE_INFO(id);
            if (src_info != null)
            {
                src_info.clear();
            }
        }
        /// <summary>
        /// An empty list clears the report ids of every entry; otherwise each listed entry gets the
        /// given report ids, with names looked up through EngAPI.M_RP.
        /// </summary>
        public int update_rp_link(TCE_LIST cee_list)
        {
            get_mutex();
            if (cee_list.count == 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    ce_info_tab[i].rp_count = 0;
                    ce_info_tab[i].rpid_list = new UInt32[0];
                    
                }
            }
            else
            {
                TCE_INFO ce_info;
                for (int i = 0; i < cee_list.count; i++)
                {
                    ce_info = get_TCE_INFO(cee_list.ce_list[i].ceid);
                    // An unknown id stops the update with -1, and entries earlier in the list keep
                    // their new lists.
                    if (ce_info == null)
                    {
                        rls_mutex();
                        return -1;
                    }
                    ce_info.rp_count = cee_list.ce_list[i].rp_count;
                    ce_info.rpid_list = new UInt32[cee_list.ce_list[i].rp_count];
                    ce_info.rpname_list = new string[cee_list.ce_list[i].rp_count];
                    for (int j = 0; j < cee_list.ce_list[i].rp_count; j++)
                    {
                        ce_info.rpid_list[j] = cee_list.ce_list[i].rp_list[j];
                        TRP_INFO r_info = EngAPI.M_RP.get_TRP_INFO(ce_info.rpid_list[j]);
                        ce_info.rpname_list[j] = r_info.name;
                    }
                }
            }
            v_change = 1;
            rls_mutex();
            return 0;
        }
    }
}
