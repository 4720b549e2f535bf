/*
 * Stores a fixed number of substrate records in slots and maps each string id to its slot through
 * a string hash table. Free slots form a chain of slot indexes: allocate_id takes the head of the
 * chain, and delete appends the freed slot at the tail, so a freed slot is reused only after the
 * slots already waiting. set, get, delete and the list methods share one lock with every instance.
 * Because Monitor is re-entrant, set can call allocate_id and delete_all_id can call delete while
 * already holding that lock. Records are copied field by field into and out of the table, so
 * callers of set and get keep their own objects.
 */
using System;
using System.Threading;
using BelviRen;

namespace CYVADOR
{
    public class class_SUBST : IDisposable
    {
        /// <summary>
        /// Static, so a second table instance still waits on the same lock as the first.
        /// </summary>
        private static object syncObject = new object();
        /// <summary>
        /// Set to 1 by set, delete and delete_all_id; nothing in this class resets it to 0.
        /// </summary>
        public static int v_change = 0;

        public int max_count;
        public TSUBST_INFO[] subst_info_tab;                  //OBJECT, MODUL OR NODE TABLE (IN HASH TABLE).
        private int top_ptr;                                //INDEX POINTER WHICH IS USED NEXT ALLOCATION.
        private int bottom_ptr;                             //THE LAST ID POINTER.
        private int free_count;                             //FREE AREA COUNT NUMBER.
        public int id_count;                                //NUMBER OF ALLOCATED OBJECT AREA COUNT.
        /// <summary>
        /// For each free slot, the entry holds the next free slot, or -1 at the end of the chain.
        /// Entries of allocated slots are not read until that slot is freed again.
        /// </summary>
        public int[] index_id_list;                         //AN INDEX INFO WHICH HAS ALLOCATED ID POINTOR ATTRIBUTE.
        /// <summary>
        /// A null entry marks a free slot, and get_id_list relies on that to skip it.
        /// </summary>
        public string[] substid_list;                       //GOT OBJECT ID LIST SAVED STRING IN ORDERD ARRAY.
        public class_hash_string hash_tab;
        private bool disposed = false;

        public static void get_mutex()
        {
            // Every get_mutex needs a matching rls_mutex on each return path, which is why the
            // early returns below release the lock first.
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }

        public class_SUBST(int max_id)
        {
            max_count = max_id;
            subst_info_tab = new TSUBST_INFO[max_count];
            hash_tab = new class_hash_string();
            index_id_list = new int[max_count];         //INDEX ARRAY INITIALIZE
            substid_list = new string[max_count];

            // Links each slot to the next one. For example, max_id 3 gives entries [1, 2, -1],
            // top_ptr 0 and bottom_ptr 2. max_id must be at least 1, because the last entry is
            // written at max_count - 1.
            for (int i = 0; i < max_count - 1; i++)
            {
                index_id_list[i] = i + 1;                 //SET AN INDEX THAT ALLOCATE NEXT
            }

            index_id_list[max_count - 1] = -1;
            top_ptr = 0;                   //POINT OBJECT INIT.
            bottom_ptr = max_count - 1;     //POINT OF NEW OBJECT.
            id_count = 0;                   //ALLOCATED ID COUNT.
            free_count = max_count;            //MAXIMUM ALLOCATED ID.
        }

        ~class_SUBST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                // Records are deleted through the hash table before the table is terminated, so
                // this order matters.
                delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public int get_x(string id)
        {
            // This is only a lookup and takes no lock. Callers that need a consistent view, such
            // as delete, hold the lock around it.
            int ptr = 0;
            //GETTING HASH TABLE
            if (hash_tab.get_id_x(id, ref ptr) == true)
            {
                return ptr;
            }
            else
                return -1;
        }

        public TSUBST_INFO get_TSUBST_INFO(string id)
        {
            // Returns the stored object itself, not a copy, so any change made through the result
            // changes the table entry.
            int ptr = 0;
            if (hash_tab.get_id_x(id, ref ptr) == false)
                return null;
            else
                return subst_info_tab[ptr];
        }

        public int allocate_id(string id)
        {
            // An id that is already stored gets its existing slot back, so a repeated call does
            // not allocate twice. Because free_count is tested before the lookup, a full table
            // returns -1 even for an id it already holds.
            int ret = 0;

            // Checked after taking the lock. Returns -1 when no slot is free or the hash table
            // rejects the id.
            get_mutex();
            if (free_count == 0) { rls_mutex(); return -1; }

            int id_ptr = 0;
            if (hash_tab.get_id_x(id, ref id_ptr) == false)
            {
                // free_count > 0 guarantees that top_ptr is not -1 here. In the three-slot
                // example, the first new id gets slot 0 and top_ptr moves to 1.
                ret = top_ptr;
                if (hash_tab.put_x_id(ret, id) == true)
                {
                    // The chain advances only after the hash table accepts the id, so a rejected
                    // id leaves the chain and the counters unchanged.
                    top_ptr = index_id_list[ret];
                    free_count--;
                    id_count++;
                    subst_info_tab[ret] = new TSUBST_INFO();
                    subst_info_tab[ret].substid = id;
                    substid_list[ret] = id;
                }
                else
                    ret = -1;
            }
            else
                ret = id_ptr;

            rls_mutex();
            return (ret);
        }

        public int set(string id, TSUBST_INFO src_info)
        {
            int ret = 0;
            get_mutex();

            // This writes the id into the caller's object, so src_info must not be null and is
            // changed by this call.
            src_info.substid = id;            
            TSUBST_INFO dst_info = get_TSUBST_INFO(id);

            //ALLOCATE FREE ID.
            if (dst_info == null)
            {
                // allocate_id takes the same lock again and releases only its own hold, so this
                // method must still release its own hold on failure.
                if (allocate_id(id) == -1) { rls_mutex(); return -1; }
                dst_info = get_TSUBST_INFO(id);
            }
            else
                dst_info.clear();

            //COPY ATTRIBUTE.
            ret = TSUBST_INFO.copy(ref dst_info, src_info);
            // dst_info is the object stored in the slot and is not null, so the copy fills it in
            // place.
            v_change = 1;
            rls_mutex();
            return ret;
        }

        public int get(string id, ref TSUBST_INFO dst_info)
        {
            // An unknown id returns -1 and leaves dst_info untouched. Otherwise dst_info receives
            // a separate copy, and a new object is created if dst_info is null.
            int ret = 0;
            get_mutex();
            TSUBST_INFO src_info = get_TSUBST_INFO(id);
            if (src_info == null)
                ret = -1;
            else
            {
                if (dst_info == null)
                    dst_info = new TSUBST_INFO();
                else
                    dst_info.clear();

                ret = TSUBST_INFO.copy(ref dst_info, src_info);
            }
            rls_mutex();
            return ret;
        }

        //PUT ALL OBJECT ID THAT ALLOCATED TO NEW ARRAY.
        public int get_id_list(string[] id_list, int max_id)
        {
            // Both checks read id_count before the lock is taken. The result is -1 when the
            // caller's capacity max_id is smaller than the number of stored ids. Ids come out in
            // slot order, not in allocation order.
            if (id_count == 0) return 0;//OK WITH NO DATA.
            if (id_count > max_id) return -1;

            if (id_list == null) id_list = new string[max_count];
            int ret = 0;
            get_mutex();
            for (int i = 0; i < max_count; i++)
            {
                if (substid_list[i] == null) continue;
                id_list[ret++] = substid_list[i];
                if (ret == max_id)
                {
                    break;
                }
            }
            rls_mutex();
            return ret;
        }

        public int get_id_count()
        {
            return id_count;
        }

        public void delete_all_id()
        {
            get_mutex();
            // Each delete takes the lock again and returns its slot to the free chain, so after
            // the loop every slot is back on the chain.
            for (int i = 0; i < max_count; i++)
            {
                if (subst_info_tab[i] == null)
                    continue;
                else
                    delete(subst_info_tab[i].substid);
            }

            // The deletes have already emptied every slot and decremented id_count, so these two
            // resets repeat their effect.
            subst_info_tab = new TSUBST_INFO[max_count];
            id_count = 0;
            v_change = 1;
            rls_mutex();

        }

        public void delete(string id)
        {
            // Unknown ids are ignored. The stored object is cleared before it is dropped, so any
            // caller still holding it from get_TSUBST_INFO sees empty fields.
            get_mutex();
            int ptr = get_x(id);
            if (ptr == -1) { rls_mutex(); return; }
            TSUBST_INFO info = get_TSUBST_INFO(id);
            if (info == null) { rls_mutex(); return; }
            info.clear();
            subst_info_tab[ptr] = null;
            // The id argument is used here because clear() has already set info.substid to null.
            hash_tab.hash_tab_delete(ptr, id);
            // Example: with three slots all in use, top_ptr is -1. Deleting the id in slot 1 sets
            // top_ptr to 1, entry 1 to -1 and bottom_ptr to 1, so the next allocate_id reuses slot
            // 1.
            if (top_ptr == -1)
                top_ptr = ptr;                  //FREE CHAIN WAS EMPTY.
            else
                index_id_list[bottom_ptr] = ptr;    //NEW POINT RETIRE.
            index_id_list[ptr] = -1;              //LAST TIME POINT.
            substid_list[ptr] = null;
            bottom_ptr = ptr;                   //LAST TIME POINT.
            free_count++;
            id_count--;
            v_change = 1;
            rls_mutex();
        }
    }

    //SUBST INFOMATION
    public class TSUBST_INFO : IDisposable
    {
        public int index;
        public int state;
        public String name;              //RSUBST.NAME. OR PSUBST.NAME.
        public String substid;           //RSUBST.NAME. OR SUBSTID.
        public String acquired_id;
        public String lotid;
        public String location;
        public String source;
        public String destination;

        public String batch_location;
        public String pos_in_batch;
        public int id_status;
        public int material_status;
        public int proc_state;
        public int subst_state;
        public int loc_state;
        public int usage;
        public int type;
        /// <summary>
        /// This is the number of used entries in hist_list. add_TSUBST_LOC_HIST resizes the array
        /// to hist_count + 1, so the count and the array length are expected to match.
        /// </summary>
        public int hist_count;
        public TSUBST_LOC_HIST[] hist_list;
        private bool disposed = false;

        public TSUBST_INFO()
        {
        }

        /// <summary>
        /// Starts from the record stored under id in EngAPI.M_SUBST and reads it without taking the
        /// table lock. An unknown id leaves only substid set.
        /// </summary>
        public TSUBST_INFO(string id)
        {
            substid = id;
            TSUBST_INFO Ref = EngAPI.M_SUBST.get_TSUBST_INFO(id);
            if (Ref == null)
                return;
            this.copy(Ref);
        }

        ~TSUBST_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        public void clear()
        {
            // name is left untouched, and the history is emptied.
            this.index = 0;
            this.state = 0;
            this.substid = null;
            this.acquired_id = null;
            this.lotid = null;
            this.location = null;
            this.source = null;
            this.destination = null;
            this.batch_location = null;
            this.pos_in_batch = null;
            this.id_status = 0;
            this.material_status = 0;
            this.proc_state = 0;
            this.subst_state = 0;
            this.loc_state = 0;
            this.usage = 0;
            this.type = 0;
            clear_hist_list();
        }

        public void clear_hist_list()
        {
            if (this.hist_count > 0)
            {
                // Clears the entries before dropping the array, so any other holder of those
                // entries also sees them emptied.
                for (int i = 0; i < hist_count; i++)
                {
                    this.hist_list[i].clear();
                }
            }
            this.hist_count = 0;
            this.hist_list = new TSUBST_LOC_HIST[0];
        }

        /// <summary>
        /// Copies every field of info except index and name, then deep-copies the first count
        /// entries of list. count must not exceed the length of list. The result is -1 only when
        /// info is null.
        /// </summary>
        public int set(TSUBST_INFO info, TSUBST_LOC_HIST[] list, int count)
        {
            if (info == null)
                return -1;

            this.clear();
            this.state = info.state;
            this.substid = info.substid;
            this.acquired_id = info.acquired_id;
            this.lotid = info.lotid;
            this.location = info.location;
            this.source = info.source;
            this.destination = info.destination;
            this.batch_location = info.batch_location;
            this.pos_in_batch = info.pos_in_batch;
            this.id_status = info.id_status;
            this.material_status = info.material_status;
            this.proc_state = info.proc_state;
            this.subst_state = info.subst_state;
            this.loc_state = info.loc_state;
            this.usage = info.usage;
            this.type = info.type;
            this.type = info.type;
            this.hist_count = count;
            if (this.hist_count > 0)
            {
                this.hist_list = new TSUBST_LOC_HIST[count];
                for (int i = 0; i < count; i++)
                {
                    this.hist_list[i] = new TSUBST_LOC_HIST();
                    TSUBST_LOC_HIST.copy(ref this.hist_list[i], list[i]);
                }
            }
            else
            {
                this.hist_list = new TSUBST_LOC_HIST[0];
            }
            return 0;
        }

        /// <summary>
        /// The array grows by one on each call, and a copy of info is stored, so later changes to
        /// info do not reach the history.
        /// </summary>
        public int add_TSUBST_LOC_HIST(TSUBST_LOC_HIST info)
        {
            if (info == null)
                return -1;

            if (this.hist_list == null)
            {
                this.hist_list = new TSUBST_LOC_HIST[0];
                this.hist_count = 0;
            }

            Array.Resize(ref this.hist_list, this.hist_count + 1);
            this.hist_list[this.hist_count] = new TSUBST_LOC_HIST();
            TSUBST_LOC_HIST.copy(ref this.hist_list[this.hist_count], info);
            this.hist_count++;
            return 0;
        }

        /// <summary>
        /// Only a positive count replaces hist_list with copies of the first count entries.
        /// Otherwise only hist_count is overwritten.
        /// </summary>
        public int set_TSUBST_LOC_HIST_list(TSUBST_LOC_HIST[] list, int count)
        {
            if (list == null)
                return -1;

            this.hist_count = count;
            if (this.hist_count > 0)
            {
                this.hist_list = new TSUBST_LOC_HIST[count];
                for (int i = 0; i < count; i++)
                {
                    this.hist_list[i] = new TSUBST_LOC_HIST();
                    TSUBST_LOC_HIST.copy(ref this.hist_list[i], list[i]);
                }
            }
            return 0;
        }

        public int copy(TSUBST_INFO src_info)
        {
            // clear() leaves an empty history, which copy_list replaces only when the source has a
            // list and a nonzero count. The -1 from copy_list is not passed on, so the result is 0
            // unless src_info is null.
            int ret = 0;
            if (src_info == null) return -1;
            this.clear();
            this.state = src_info.state;
            this.substid = src_info.substid;
            this.acquired_id = src_info.acquired_id;
            this.lotid = src_info.lotid;
            this.location = src_info.location;
            this.source = src_info.source;
            this.destination = src_info.destination;
            this.batch_location = src_info.batch_location;
            this.pos_in_batch = src_info.pos_in_batch;
            this.id_status = src_info.id_status;
            this.material_status = src_info.material_status;
            this.proc_state = src_info.proc_state;
            this.subst_state = src_info.subst_state;
            this.loc_state = src_info.loc_state;
            this.usage = src_info.usage;
            this.type = src_info.type;
            this.type = src_info.type;
            this.hist_count = src_info.hist_count;
            if (src_info.hist_list != null)
            {
                TSUBST_LOC_HIST.copy_list(ref this.hist_list, src_info.hist_list, src_info.hist_count);
            }
            return ret;
        }

        /// <summary>
        /// Does the same copy as the instance method but can also create the destination. In
        /// class_SUBST.set and get, a non-null destination is filled in place rather than replaced.
        /// </summary>
        public static int copy(ref TSUBST_INFO dst_info, TSUBST_INFO src_info)
        {
            int ret = 0;
            if (src_info == null) return -1;
            if (dst_info == null)
                dst_info = new TSUBST_INFO();
            else
                dst_info.clear();

            dst_info.state = src_info.state;
            dst_info.substid = src_info.substid;
            dst_info.acquired_id = src_info.acquired_id;
            dst_info.lotid = src_info.lotid;
            dst_info.location = src_info.location;
            dst_info.source = src_info.source;
            dst_info.destination = src_info.destination;
            dst_info.batch_location = src_info.batch_location;
            dst_info.pos_in_batch = src_info.pos_in_batch;
            dst_info.id_status = src_info.id_status;
            dst_info.material_status = src_info.material_status;
            dst_info.proc_state = src_info.proc_state;
            dst_info.subst_state = src_info.subst_state;
            dst_info.loc_state = src_info.loc_state;
            dst_info.usage = src_info.usage;
            dst_info.type = src_info.type;
            dst_info.type = src_info.type;
            dst_info.hist_count = src_info.hist_count;

            if (src_info.hist_list != null)
            {
                TSUBST_LOC_HIST.copy_list(ref dst_info.hist_list, src_info.hist_list, src_info.hist_count);
            }
            return ret;
        }
    }
    //TSUBST_LOC_HISTORY
    public class TSUBST_LOC_HIST
    {
        public String location;

        public String time_in;

        public String time_out;
        private bool disposed = false;


        public TSUBST_LOC_HIST()
        {
        }

        public TSUBST_LOC_HIST(string locid, string timein, string timeout)
        {
            this.location = locid;
            this.time_in = timein;
            this.time_out = timeout;
        }

        public void Dispose()
        {
            // Clears the three fields once. The class does not implement IDisposable, so this runs
            // only when code calls it directly.
            if (!disposed)
            {
                clear();
                disposed = true;
            }

        }

        public void clear()
        {
            this.location = null;
            this.time_in = null;
            this.time_out = null;
        }

        public void set(string locid, string t_in, string t_out)
        {
            this.location = locid;
            this.time_in = t_in;
            this.time_out = t_out;
        }

        /// <summary>
        /// Strings are immutable, so sharing the three references has the same effect as copying
        /// them.
        /// </summary>
        public static int copy(ref TSUBST_LOC_HIST dst_info, TSUBST_LOC_HIST src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null)
                dst_info = new TSUBST_LOC_HIST();
            dst_info.location = src_info.location;
            dst_info.time_in = src_info.time_in;
            dst_info.time_out = src_info.time_out;
            return 0;
        }

        /// <summary>
        /// Always builds a new array of new entries, so the destination never shares entry objects
        /// with the source. A null source or a count of 0 returns -1 and leaves dst_list as it was.
        /// count must not exceed the length of src_list.
        /// </summary>
        public static int copy_list(ref TSUBST_LOC_HIST[] dst_list, TSUBST_LOC_HIST[] src_list, int count)
        {
            if (src_list == null || count == 0) return -1;
            dst_list = new TSUBST_LOC_HIST[count];
            for (int i = 0; i < count; i++)
            {
                dst_list[i] = new TSUBST_LOC_HIST();
                copy(ref dst_list[i], src_list[i]);
            }
            return 0;
        }

        public string GetTime()
        {
            // Uses local time as 16 digits: the four-digit year, then month, day, 24-hour hour,
            // minute, second and hundredths of a second. The result does not depend on the
            // instance's fields.
            return System.DateTime.Now.ToString("yyyyMMddHHmmssff");
        }

    }
}
