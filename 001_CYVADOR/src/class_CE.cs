/*
 * Keeps a fixed number of CE records in ce_info_tab, handing out slots from a free list chained
 * through index_id_list and finding them by id or name through the static hash_tab. allocate_id,
 * alloc_and_set and set add records, the get and set methods read and change them in place, and
 * delete_all_id empties the table; several writers hold the static lock that class_CE_lib also
 * uses. The static v_change flag is raised when an enabled flag or the rp links change. TCE_INFO
 * holds one record, TCE_LIST and TCE_LINK carry the rp links applied by update_rp_link, and
 * TCE_CONTENT expands a record's rp links into variable values read through TRP_INFO and TV_INFO.
 */
using System;
using System.Threading;

namespace CYVADOR
{
    public class class_CE
    {
		/// <summary>
		/// Shared by every instance. set_ceed and update_rp_link set it to 1, and no code here
		/// resets it.
		/// </summary>
		public static int v_change = 0;
        private bool disposed = false;
        public int max_count;
        public TCE_INFO[] ce_info_tab;
        private int top_ptr;
        private int bottom_ptr;
        private int free_count;
        public int id_count;
        /// <summary>
        /// Each free slot stores the index of the next free slot, and -1 ends the chain.
        /// </summary>
        public int[] index_id_list;
        public uint[] ceid_list;
        /// <summary>
        /// Static, so each init call replaces the id and name lookup for every class_CE instance.
        /// It maps ids and names to slots of ce_info_tab.
        /// </summary>
        public static class_hash_bin hash_tab;
        private int check;
		/// <summary>
		/// One lock object serves all instances, and class_CE_lib takes it too. Monitor is
		/// reentrant, so a thread already holding it can call get_mutex again, but each get_mutex
		/// needs a matching rls_mutex.
		/// </summary>
		private static object syncObject = new object();
        public static void get_mutex()
        {
			Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
			Monitor.Exit(syncObject);
        }

        public class_CE(int max_id)
        {
            if (check != 0)
            {
                check = 0;
            }
            init(max_id);
        }

        /// <summary>
        /// The finalizer reaches delete_all_id through Dispose, which takes the shared lock.
        /// SuppressFinalize in Dispose stops the finalizer from running after an explicit Dispose.
        /// </summary>
        ~class_CE()
        {
            this.Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.delete_all_id();

                GC.SuppressFinalize(this);

                disposed = true;
            }
        }

        /// <summary>
        /// Builds the free list 0→1→…→max_id-1→-1, with top_ptr at slot 0 and free_count at max_id;
        /// for max_id 3 the links are [1, 2, -1]. max_id must be at least 1, because with 0 the
        /// write to index max_count - 1 throws IndexOutOfRangeException.
        /// </summary>
        public void init(int max_id)
        {

            this.max_count = max_id;

            this.ceid_list = new uint[max_id];
  
            ce_info_tab = new TCE_INFO[max_id];

            this.index_id_list = new int[max_count];

            for (int i = 0; i < (max_count - 1); i ++)
            {
                index_id_list[i] = i + 1;
            }

            this.index_id_list[max_count - 1] = -1;

            this.top_ptr = 0;
            this.bottom_ptr = max_count - 1;
            this.id_count = 0;
            this.free_count = max_count;

            hash_tab = new class_hash_bin();
        }

        /// <summary>
        /// Returns the slot hash_tab holds for id, or -1 when it has none.
        /// </summary>
        public int get_x(uint id)
        {
            int sl = 0;

            if (hash_tab.get_id_x(id, ref sl))
            {
                return sl;
            }

            return -1;
        }

        /// <summary>
        /// Returns the table's own object, not a copy, so a caller's changes to it change the
        /// stored record. Returns null when id is not in hash_tab.
        /// </summary>
        public TCE_INFO get_TCE_INFO(uint id)
        {
            int sl = 0;

            if (!hash_tab.get_id_x(id, ref sl))
            {
                return null;
            }

            return this.ce_info_tab[sl];
        }

        /// <summary>
        /// Takes the slot at the head of the free list. Returns the slot, or -1 when no slot is
        /// free or put_x_id returns false. The free_count test runs under the lock.
        /// </summary>
        public int allocate_id(uint id)
        {
            int sl;

            class_CE.get_mutex();

            if (this.free_count == 0)
            {
                class_CE.rls_mutex();
                return -1;
            }

            // The head of the free list becomes the slot, and top_ptr moves to its successor only
            // after put_x_id succeeds, so a failed put leaves the free list and counts unchanged.
            // With max_id 3, the first call takes slot 0 and top_ptr becomes 1; the third takes
            // slot 2, top_ptr becomes -1 and free_count becomes 0.
            sl = this.top_ptr;

            if (hash_tab.put_x_id(sl, id))
            {
                this.top_ptr = index_id_list[sl];

                this.free_count--;
                this.id_count++;

                // A new TCE_INFO is built for the slot, replacing whatever object a cleared slot
                // still held.
                ce_info_tab[sl] = new TCE_INFO(id);

                this.ceid_list[sl] = id;
            }
            else
            {
                sl = -1;
            }

            class_CE.rls_mutex();

            return sl;
        }

        /// <summary>
        /// Same allocation as allocate_id, but it also registers the name in hash_tab and copies
        /// name, enabled, report count, report ids and report names. src_info.rpname_list must hold
        /// rp_count entries.
        /// </summary>
        public int alloc_and_set(uint id, TCE_INFO src_info)
        {
            int sl;
            int i;

            if (this.free_count == 0)
            {
                return -1;
            }

            class_CE.get_mutex();

            sl = this.top_ptr;

            if (hash_tab.put_x_id(sl, id))
            {
                this.top_ptr = index_id_list[sl];

                this.free_count--;
                this.id_count++;

                ce_info_tab[sl] = new TCE_INFO(id);

                this.ceid_list[sl] = id;

                // Only this method calls put_x_name, so get_id_by_name finds records added here;
                // allocate_id, set and set_name do not register names.
                hash_tab.put_x_name(sl, src_info.name);

                ce_info_tab[sl].ceid = src_info.ceid;
                ce_info_tab[sl].name = src_info.name;
                ce_info_tab[sl].enabled = src_info.enabled;

                ce_info_tab[sl].rp_count = src_info.rp_count;
                ce_info_tab[sl].rpid_list = new uint[src_info.rp_count];
                ce_info_tab[sl].rpname_list = new String[src_info.rp_count];

                for (i = 0; i < src_info.rp_count; i++)
                {
                    // A source without report ids, as the loader passes, leaves every id 0.
                    if (src_info.rpid_list != null)
                    {
                        ce_info_tab[sl].rpid_list[i] = src_info.rpid_list[i];
                    }
                    ce_info_tab[sl].rpname_list[i] = src_info.rpname_list[i];
                }
            }
            else
            {
                sl = -1;
            }

            class_CE.rls_mutex();

            return sl;
        }

        /// <summary>
        /// Updates the record for id, allocating a slot through allocate_id when none exists, and
        /// returns -1 only when that allocation fails. Name, enabled and rp_count are replaced.
        /// When src_info.rp_count is 0, rp_count becomes 0 but the old rpid_list and rpname_list
        /// arrays stay.
        /// </summary>
        public int set(uint id, TCE_INFO src_info)
        {
            int sl;
            TCE_INFO dst_info;

            dst_info = this.get_TCE_INFO(id);

            if (dst_info == null)
            {
                sl = allocate_id(id);

                if (sl < 0)
                {
                    return -1;
                }

                // The new record is looked up again because allocate_id returns only the slot.
                dst_info = this.get_TCE_INFO(id);
            }

            class_CE.get_mutex();
            dst_info.name = src_info.name;

            dst_info.enabled = src_info.enabled;

            dst_info.rp_count = src_info.rp_count;
            if (dst_info.rp_count > 0)
            {
                dst_info.rpid_list = new uint[dst_info.rp_count];
                dst_info.rpname_list = new String[dst_info.rp_count];

                for (int i = 0; i < dst_info.rp_count; i++)
                {
                    // rpname_list, unlike rpid_list, must be non-null here whenever rp_count is
                    // above 0.
                    if (src_info.rpid_list != null)
                    {
                        dst_info.rpid_list[i] = src_info.rpid_list[i];
                    }
                    dst_info.rpname_list[i] = src_info.rpname_list[i];
                }
            }
            class_CE.rls_mutex();
            return 0;
        }

        /// <summary>
        /// Copies the record into dst_info under the lock and returns -1 for an unknown id.
        /// TCE_INFO.copy only fills an existing object: with a null dst_info it returns -1 and
        /// copies nothing, while get still returns 0.
        /// </summary>
        public int get(uint id, ref TCE_INFO dst_info)
        {
            class_CE.get_mutex();
            TCE_INFO src_info = get_TCE_INFO(id);
            if (src_info == null)
            {
                class_CE.rls_mutex();
                return -1;
            }
            TCE_INFO.copy(ref dst_info, src_info);
            class_CE.rls_mutex();
            return 0;
        }

        public int get_id_count()
        {
            return id_count;
        }

        /// <summary>
        /// Copies ceid from slots 0 to id_count - 1 in slot order, stopping at max_buff, and
        /// returns how many it copied; with id_count 5 and max_buff 3 it returns 3. list_buff must
        /// hold that many entries. The lock is not taken.
        /// </summary>
        public int get_id_list(uint[] list_buff, int max_buff)
        {
            int i;

            for (i = 0; i < id_count; i++)
            {
                if (i >= max_buff)
                {
                    break;
                }
                list_buff[i] = ce_info_tab[i].ceid;
            }

            return i;
        }

        /// <summary>
        /// Uses the same walk as get_id_list and also fills name_buff with each record's name.
        /// </summary>
        public int get_id_name_list(uint[] list_buff, string[] name_buff, int max_buff)
        {
            int i;

            for (i = 0; i < id_count; i++)
            {
                if (i >= max_buff)
                {
                    break;
                }
                list_buff[i] = ce_info_tab[i].ceid;
                name_buff[i] = ce_info_tab[i].name;
            }

            return i;
        }

        /// <summary>
        /// Finds the slot by name in hash_tab and returns the ceid stored in that slot through id.
        /// On -1, id is left unchanged.
        /// </summary>
        public int get_id_by_name(string ce_name, ref uint id)
        {
            int sl = 0;

            if (hash_tab.get_name_x(ce_name, ref sl))
            {
                id = ce_info_tab[sl].ceid;

                return 0;
            }
            else
            {
                return -1;
            }
        }

        /// <summary>
        /// Changes only the record's name field; hash_tab is not updated here.
        /// </summary>
        public int set_name(uint id, string name)
        {
            TCE_INFO dst_info = this.get_TCE_INFO(id);
            if (dst_info == null)
            {
                return -1;
            }
            dst_info.name = name;
            return 0;
        }

        /// <summary>
        /// An unknown id gives an empty string.
        /// </summary>
        public string get_name(uint id)
        {
            TCE_INFO dst_info = this.get_TCE_INFO(id);

            if (dst_info == null)
            {
                return "";
            }

            return dst_info.name;
        }

        /// <summary>
        /// Sets enabled on the stored record and raises v_change. An unknown id returns -1 and
        /// leaves v_change untouched.
        /// </summary>
        public int set_ceed(uint id, bool ceed)
        {
            TCE_INFO info = this.get_TCE_INFO(id);

            if (info == null)
            {
                return -1;
            }

            info.enabled = ceed;
            class_CE.v_change = 1;

            return 0;
        }

        public int get_ceed(uint id, ref bool ceed)
        {
            TCE_INFO info = this.get_TCE_INFO(id);

            if(info == null)
            {
                return -1;
            }

            ceed = info.enabled;

            return 0;
        }

        /// <summary>
        /// Returns 1 only for a known, enabled record. An unknown id and a disabled record both
        /// give 0.
        /// </summary>
        public int get_ceed(uint id)
        {
            TCE_INFO info = this.get_TCE_INFO(id);

            if (info == null)
            {
                return 0;
            }
            if (info.enabled)
            {
                return 1;
            }
            return 0;
        }

        /// <summary>
        /// Returns rp_count and puts a fresh copy of the rpid entries in rpid_list. For an unknown
        /// id or an rp_count of 0, rpid_list is left as the caller passed it. The record lookup
        /// happens before the lock is taken.
        /// </summary>
        public int get_rp_list(uint id, ref uint[] rpid_list)
        {
            TCE_INFO info = this.get_TCE_INFO(id);
            if (info == null)
            {
                return 0;
            }

            class_CE.get_mutex();
            int rp_count = info.rp_count;
            if (rp_count > 0)
            {
                rpid_list = new uint[rp_count];
                for (int i = 0; i < rp_count; i++)
                {
                    rpid_list[i] = info.rpid_list[i];
                }
            }

            class_CE.rls_mutex();
            return rp_count;
        }

        /// <summary>
        /// Returns rp_count, or 0 for an unknown id, after handing the ids, the names and that
        /// count to the class_data_lib copy helpers. No lock is taken here.
        /// </summary>
        public int get_rp_name_list(uint id, ref uint[] rpid_list, ref String[] name_list)
        {
            TCE_INFO info = this.get_TCE_INFO(id);
            if (info == null)
            {
                return 0;
            }

            class_data_lib.copy_uint_list(ref rpid_list, info.rpid_list, info.rp_count);
            class_data_lib.copy_string_list(ref name_list, info.rpname_list, info.rp_count);

            return info.rp_count;
        }

        /// <summary>
        /// Walks slots 0..id_count-1, which hold all events as get_id_list describes. free_count
        /// and top_ptr are reset, so the table is handed out from slot 0 again.
        /// </summary>
        public void delete_all_id()
        {
            var i = 0;

            class_CE.get_mutex();

            // Each record is cleared through delete before hash_tab_delete runs, because delete
            // finds the record through hash_tab and would find nothing once the entry is gone.
            for (i = 0; i < id_count; i++)
            {
                this.delete(ceid_list[i]);

                hash_tab.hash_tab_delete(i, ceid_list[i]);

                ce_info_tab[i] = null;
            }
            id_count = 0;
            // index_id_list is written only by init, so its chain from slot 0 is still 0→1→….
            // Resetting top_ptr to 0 makes the next allocate_id hand out slot 0, then 1, and so
            // on.
            this.top_ptr = 0;
            this.free_count = max_count;

            class_CE.rls_mutex();
        }

        /// <summary>
        /// Clears the record in place through TCE_INFO.clear. Its slot, hash entry and counts are
        /// kept, so the id still resolves to the emptied record.
        /// </summary>
        public void delete(uint id)
        {
            TCE_INFO info = this.get_TCE_INFO(id);

            if (info != null)
            {
                info.clear();
            }
        }

        /// <summary>
        /// An empty list removes the rp ids of every record in slots 0 to id_count - 1, and
        /// rpname_list is kept. Otherwise only records named in the list are rewritten, each with
        /// new id and name arrays, and records not in the list keep their links.
        /// </summary>
        public int update_rp_link(TCE_LIST ce_new_list)
        {
            class_CE.get_mutex();

            if (ce_new_list.count == 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    ce_info_tab[i].rp_count = 0;
                    ce_info_tab[i].rpid_list = new uint[0];
                }
            }
            else
            {
                for (int i = 0; i < ce_new_list.count; i++)
                {
                    TCE_INFO info = get_TCE_INFO(ce_new_list.ce_list[i].ceid);
                    // An unknown ceid returns -1 at once. Records already handled in this call
                    // stay updated, and v_change stays unchanged.
                    if (info == null)
                    {
                        class_CE.rls_mutex();
                        return -1;
                    }
                    info.rp_count = ce_new_list.ce_list[i].rp_count;

                    info.rpid_list = new uint[ce_new_list.ce_list[i].rp_count];
                    info.rpname_list = new String[ce_new_list.ce_list[i].rp_count];
                    for (int j = 0; j < ce_new_list.ce_list[i].rp_count; j++)
                    {
                        info.rpid_list[j] = ce_new_list.ce_list[i].rp_list[j];
                        // Each rpid must be known to EngAPI.M_RP, because its name is read from
                        // the returned TRP_INFO without a null test.
                        TRP_INFO rinfo = EngAPI.M_RP.get_TRP_INFO(info.rpid_list[j]);
                        info.rpname_list[j] = rinfo.name;
                    }
                }
            }
            // Raised only when the whole list was applied, or when an empty list cleared all
            // links.
            v_change = 1;

                
            class_CE.rls_mutex();

            return 0;
        }

    }

    /// <summary>
    /// Holds one record: ceid, name, the enabled flag, and the linked rp ids and names. rp_count
    /// gives how many entries of rpid_list and rpname_list are in use.
    /// </summary>
    public class TCE_INFO
    {
        public int flag;
        public uint ceid;
        public string name;
        public bool enabled;
        public int rp_count;
        public String[] rpname_list;
        public uint[] rpid_list;
        private bool disposed = false;

        public TCE_INFO() 
        {
        }

        /// <summary>
        /// Starts with ceid set to id, then copies everything from the record EngAPI.M_CE already
        /// holds for id, if there is one. copy sets ceid again to the same id.
        /// </summary>
        public TCE_INFO(uint id) 
        {
            ceid = id;

            TCE_INFO info = EngAPI.M_CE.get_TCE_INFO(id);
            if (info == null)
            {
                return;
            }
            this.copy(info);
            return;
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();

                disposed = true;
            System.GC.SuppressFinalize(this);

            }
        }

        /// <summary>
        /// Resets ceid, name and the rp links to empty; enabled and flag keep their values.
        /// </summary>
        public void clear()
        {
            this.ceid = 0;

            this.name = "";

            this.rp_count = 0;
            this.rpid_list = new uint[0];
            this.rpname_list = new string[0];
        }

        public void delete_all_rp_link()
        {
            rp_count = 0;
            this.rpname_list = new String[0];
            this.rpid_list = new uint[0];
        }

        /// <summary>
        /// Returns -1 at the first id in rp_list[0..count-1] that EngAPI.M_RP does not know, and 0
        /// otherwise.
        /// </summary>
        public int check_rpid(int count, uint[] rp_list)
        {
            for (int i = 0; i < count; i ++)
            {
                TRP_INFO info = EngAPI.M_RP.get_TRP_INFO(rp_list[i]);
                if (info == null)
                {
                    return -1;
                }
            }

            return 0;
        }

        /// <summary>
        /// All ids are checked before the old links are removed, so an unknown id leaves the
        /// current links untouched. Names are not filled in here.
        /// </summary>
        public int set_rp_link_list(int count, uint[] rp_list)
        {
            if (check_rpid(count, rp_list) < 0)
            {
                return -1;
            }

            this.delete_all_rp_link();

            for (int i = 0; i < count; i++)
            {
                this.add_rp_link(rp_list[i]);
            }

            return 0;
        }

        /// <summary>
        /// Grows rpid_list by one through Array.Resize, which copies the existing entries into the
        /// new array or makes a new one when rpid_list is null, then appends rpid. An id unknown to
        /// EngAPI.M_RP returns -1 and adds nothing.
        /// </summary>
        public int add_rp_link(uint rpid)
        {
            TRP_INFO rp_info = EngAPI.M_RP.get_TRP_INFO(rpid);
            if (rp_info == null)
            {
                return -1;
            }

            Array.Resize(ref this.rpid_list, this.rp_count + 1);
            this.rpid_list[this.rp_count] = rpid;
            this.rp_count++;

            return 0;
        }

        /// <summary>
        /// Copies into this object using fresh arrays. src_info.rpid_list must hold rp_count
        /// entries, while a null rpname_list or a null name leaves that entry null. Returns -1 only
        /// for a null src_info.
        /// </summary>
        public int copy(TCE_INFO src_info)
        {
            if (src_info == null)
            {
                return -1;
            }

            this.ceid = src_info.ceid;
            this.name = src_info.name;
            this.enabled = src_info.enabled;
            this.rp_count = src_info.rp_count;
            this.rpid_list = new uint[src_info.rp_count];
            this.rpname_list = new String[src_info.rp_count];
            for (int i = 0; i < src_info.rp_count; i++)
            {
                this.rpid_list[i] = src_info.rpid_list[i];

                if ((src_info.rpname_list != null) && (src_info.rpname_list[i] != null))
                {
                    this.rpname_list[i] = src_info.rpname_list[i];
                }
            }

            return 0;
        }

        /// <summary>
        /// Fills an existing dst_info and never allocates one, so a null on either side returns -1
        /// and copies nothing. Unlike the instance copy, src_info.rpname_list must be non-null
        /// whenever rp_count is above 0.
        /// </summary>
        public static int copy(ref TCE_INFO dst_info, TCE_INFO src_info)
        {
            if ((dst_info == null) || (src_info == null))
            {
                return -1;
            }

            dst_info.ceid = src_info.ceid;
            dst_info.name = src_info.name;
            dst_info.enabled = src_info.enabled;
            dst_info.rp_count = src_info.rp_count;
            dst_info.rpid_list = new uint[src_info.rp_count];
            dst_info.rpname_list = new String[src_info.rp_count];
            for (int i = 0; i < src_info.rp_count; i++)
            {
                dst_info.rpid_list[i] = src_info.rpid_list[i];
                dst_info.rpname_list[i] = src_info.rpname_list[i];
            }

            return 0;
        }
    }

    /// <summary>
    /// A list of TCE_LINK entries, each giving a ceid and its rp ids, used as input to
    /// update_rp_link. count gives the number of entries in use.
    /// </summary>
    public class TCE_LIST : System.IDisposable
    {
        public int count;
        public TCE_LINK[] ce_list;
        private bool disposed = false;

        public TCE_LIST()
        {
        }

        ~TCE_LIST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                disposed = true;
            }
        }

        public void clear()
        {
            this.count = 0;
            ce_list = new TCE_LINK[0];
        }

        /// <summary>
        /// Stores a deep copy of link, so later changes to the caller's object do not reach the
        /// list. The array grows by one entry per call.
        /// </summary>
        public void add_ce_link(TCE_LINK link)
        {
            if (count == 0)
            {
                ce_list = new TCE_LINK[1];
            }
            else
            {
                Array.Resize(ref ce_list, count + 1);
            }

            ce_list[count] = new TCE_LINK();
            TCE_LINK.copy(ref ce_list[count], link);
            count++;

        }

        /// <summary>
        /// Deep-copies src into dst and creates dst when it is null; the ref lets the caller see
        /// the new object. With src.count 0, dst.count becomes 0 and dst.ce_list keeps its old
        /// array. Returns -1 for a null src.
        /// </summary>
        public static int copy(ref TCE_LIST dst, TCE_LIST src)
        {
            if (src == null)
            {
                return -1;
            }
            if (dst == null)
            {
                dst = new TCE_LIST();
            }

            dst.count = src.count;
            if (src.count > 0)
            {
                dst.ce_list = new TCE_LINK[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.ce_list[i] = new TCE_LINK();
                    TCE_LINK.copy(ref dst.ce_list[i], src.ce_list[i]);
                }
            }
            return 0;
        }
    }

    public class TCE_LINK : System.IDisposable
    {
        public uint ceid;
        public int rp_count;
        public uint[] rp_list;
        private bool disposed = false;

        public TCE_LINK()
        {
        }

        public TCE_LINK(uint ceid)
        {
            this.ceid = ceid;
        }

        ~TCE_LINK()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                disposed = true;
            }
        }

        public void clear()
        {
            this.ceid = 0;
            this.rp_count = 0;
            rp_list = new uint[0];
        }

        /// <summary>
        /// Appends rpid, growing rp_list by one entry per call.
        /// </summary>
        public void add_rpid(uint rpid)
        {
            if(rp_count == 0)
            {
                rp_list = new uint[1];
            }
            else
            {
                Array.Resize(ref rp_list, rp_count + 1);
            }
            rp_list[rp_count] = rpid;
            rp_count++;
        }

        /// <summary>
        /// Returns 1, not -1, for a null src. dst is created when null, and with src.rp_count 0,
        /// dst.rp_list keeps its old array.
        /// </summary>
        public static int copy(ref TCE_LINK dst, TCE_LINK src)
        {
            if (src == null)
            {
                return 1;
            }
            if (dst == null)
            {
                dst = new TCE_LINK();
            }

            dst.ceid = src.ceid;
            dst.rp_count = src.rp_count;
            if (src.rp_count > 0)
            {
                dst.rp_list = new uint[src.rp_count];
                for (int i = 0; i < src.rp_count; i++)
                {
                    dst.rp_list[i] = src.rp_list[i];
                }
            }
            return 0;
        }
    }

    public class TEDER_INFO
    {
        public bool ceed;
        public int count;
        public uint[] id_list;

        public void clear()
        {
            this.ceed = false;
            this.count = 0;
            this.id_list = new uint[0];
        }

        /// <summary>
        /// When count is 0 the list restarts as an empty array, so entries left in an older id_list
        /// are dropped before id is appended. Returns the new count, so the first add gives 1.
        /// </summary>
        public int add(uint id)
        {
            if (this.count == 0)
            {
                this.id_list = new uint[0];
            }

            Array.Resize(ref id_list, this.count + 1);
            this.id_list[this.count] = id;
            this.count++;

            return this.count;
        }
    }

    /// <summary>
    /// A snapshot of a record's rp links together with the values of their variables, filled by
    /// get_content and duplicated by copy.
    /// </summary>
    public class TCE_CONTENT : System.IDisposable
    {
        public uint ceid;
        public int rp_count;
        public TRP_CONTENT[] rp_list;
        private bool disposed = false;

        public TCE_CONTENT()
        {
        }

        ~TCE_CONTENT()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                disposed = true;
            }
        }

        /// <summary>
        /// Clears and drops the first rp_count entries of rp_list before releasing the array, so
        /// rp_count must not exceed the array's length.
        /// </summary>
        public void clear()
        {
            this.ceid = 0;
            if (rp_list != null)
            {
                for (int i = 0; i < this.rp_count; i++)
                {
                    if (this.rp_list[i] != null)
                    {
                        this.rp_list[i].clear();
                        this.rp_list[i] = null;
                    }
                }
            }
            this.rp_list = null;
            this.rp_count = 0;
        }

        /// <summary>
        /// Fills cinfo, not this object. For each rpid it reads TRP_INFO(rpid) for the vid list and
        /// TV_INFO(vid) for each variable's format, size and value, and L-format variables get
        /// their linked variables through set_v_content. Returns the result of the last
        /// set_v_content call, or 0 when none ran; a negative result stops only that rp's variable
        /// loop.
        /// </summary>
        public int get_content(TCE_INFO ce_info, ref TCE_CONTENT cinfo)
        {
            int rc = 0;

            if (cinfo == null)
            {
                return -1;
            }

            cinfo.clear();

            cinfo.ceid = ce_info.ceid;
            int rp_count = cinfo.rp_count = ce_info.rp_count;
            if (rp_count > 0)
            {
                cinfo.rp_list = new TRP_CONTENT[rp_count];
                for (int i = 0; i < rp_count; i++)
                {
                    cinfo.rp_list[i] = new TRP_CONTENT();
                    cinfo.rp_list[i].rpid = ce_info.rpid_list[i];

                    TRP_INFO rp_info = new TRP_INFO(ce_info.rpid_list[i]);
                    int v_count = cinfo.rp_list[i].v_count = rp_info.v_count;
                    cinfo.rp_list[i].v_list = new TV_CONTENT[v_count];
                    for (int j = 0; j < v_count; j++)
                    {
                        uint vid = rp_info.vid_list[j];
                        cinfo.rp_list[i].v_list[j] = new TV_CONTENT();
                        TV_INFO v_info = new TV_INFO(vid);
                        cinfo.rp_list[i].v_list[j].vid = vid;
                        cinfo.rp_list[i].v_list[j].format = v_info.format;
                        cinfo.rp_list[i].v_list[j].size = v_info.asize;

                        // The value is converted while v_info is still open. Dispose is called on
                        // it only after the conversion and any recursion have read it.
                        cinfo.rp_list[i].v_list[j].value = class_data_lib.PtrToFormatData(v_info.value, v_info.format, v_info.asize, 35546);

                        if (v_info.format == (int)DATA.L)
                        {
                            rc = set_v_content(ref cinfo.rp_list[i].v_list[j], v_info);
                            if (rc < 0)
                            {
                                break;
                            }
                        }
                        v_info.Dispose();
                    }
                }
            }

            return rc;
        }

        /// <summary>
        /// Builds one TV_CONTENT per vid in link_vid_list and recurses for each linked variable
        /// that is itself L-format, so the depth follows the nesting of L variables. The first
        /// negative result ends the loop and is returned.
        /// </summary>
        private int set_v_content(ref TV_CONTENT cinfo, TV_INFO vinfo)
        {
            int rc = 0;

            int link_v_count = cinfo.count = vinfo.link_v_count;
            cinfo.link_list = new TV_CONTENT[link_v_count];
            for (int i = 0; i < link_v_count; i++)
            {
                uint vid = vinfo.link_vid_list[i];
                TV_INFO info = new TV_INFO(vid);

                cinfo.link_list[i] = new TV_CONTENT();
                cinfo.link_list[i].vid = info.vid;
                cinfo.link_list[i].format = info.format;
                cinfo.link_list[i].size = info.asize;

                cinfo.link_list[i].value = class_data_lib.PtrToFormatData(info.value, info.format, info.asize, 35547);

                if (info.format == (int)DATA.L)
                {
                    rc = set_v_content(ref cinfo.link_list[i], info);
                    if (rc < 0)
                    {
                        break;
                    }
                }
                info.Dispose();
            }

            return rc;
        }

        /// <summary>
        /// Deep-copies sinfo into dinfo down to the link_list of each variable; the link_list of
        /// those linked entries is not copied. sinfo's rp_list and v_list must hold rp_count and
        /// v_count entries. Returns -1 when either argument is null.
        /// </summary>
        public int copy(ref TCE_CONTENT dinfo, TCE_CONTENT sinfo)
        {
            int rc = 0;
            int li = 0;
            int i = 0;
            int j = 0;
            int rp_count = 0;
            int v_count = 0;
            int v_size = 0;
            int asize = 0;
            int link_v_size = 0;
            int link_a_size = 0;

            if ((sinfo == null) || (dinfo == null))
            {
                return -1;
            }

            //Clear
            dinfo.clear();

            //Copy Header
            dinfo.ceid = sinfo.ceid;

            //Copy RP
            rp_count = dinfo.rp_count = sinfo.rp_count;
            if (rp_count == 0)
            {
                return rc;
            }

            dinfo.rp_list = new TRP_CONTENT[rp_count];
            for (li = 0; li < rp_count; li++)
            {
                dinfo.rp_list[li] = new TRP_CONTENT();
                dinfo.rp_list[li].rpid = sinfo.rp_list[li].rpid;

                //Copy L1
                v_count = dinfo.rp_list[li].v_count = sinfo.rp_list[li].v_count;
                if (v_count == 0)
                {
                    // A report with no variables is skipped, and later reports are still
                    // copied.
                    continue;
                }

                dinfo.rp_list[li].v_list = new TV_CONTENT[v_count];
                for (i = 0; i < v_count; i++)
                {
                    dinfo.rp_list[li].v_list[i] = new TV_CONTENT();
                    dinfo.rp_list[li].v_list[i].vid = sinfo.rp_list[li].v_list[i].vid;
                    // Here v_size and asize carry the format, and link_v_size and link_a_size
                    // carry the size. So a variable with format DATA.L and size 3 gets a link_list
                    // of 3 entries, copied below.
                    v_size = asize = dinfo.rp_list[li].v_list[i].format = sinfo.rp_list[li].v_list[i].format;
                    link_v_size = link_a_size = dinfo.rp_list[li].v_list[i].size = sinfo.rp_list[li].v_list[i].size;

                    dinfo.rp_list[li].v_list[i].value = class_data_lib.PtrToFormatData(sinfo.rp_list[li].v_list[i].value, v_size, link_a_size, 35548);

                    if ((link_v_size > 0) && (v_size == (int)DATA.L))
                    {
                        dinfo.rp_list[li].v_list[i].link_list = new TV_CONTENT[link_v_size];
                        dinfo.rp_list[li].v_list[i].count = sinfo.rp_list[li].v_list[i].count;
                        for (j = 0; j < link_v_size; j++)
                        {
                            dinfo.rp_list[li].v_list[i].link_list[j] = new TV_CONTENT();
                            dinfo.rp_list[li].v_list[i].link_list[j].vid = sinfo.rp_list[li].v_list[i].link_list[j].vid;
                            v_size = asize = dinfo.rp_list[li].v_list[i].link_list[j].format = sinfo.rp_list[li].v_list[i].link_list[j].format;
                            link_a_size = dinfo.rp_list[li].v_list[i].link_list[j].size = sinfo.rp_list[li].v_list[i].link_list[j].size;
                            dinfo.rp_list[li].v_list[i].link_list[j].count = sinfo.rp_list[li].v_list[i].link_list[j].count;

                            // Inside the link loop, v_size and link_a_size are reassigned to the
                            // linked entry's format and size before its value is converted.
                            dinfo.rp_list[li].v_list[i].link_list[j].value = class_data_lib.PtrToFormatData(sinfo.rp_list[li].v_list[i].link_list[j].value, v_size, link_a_size, 35549);
                        }
                    }
                }
            }

            return rc;
        }
    }
}
