/*
 * Keeps a fixed number of carrier records, TCAR_INFO, in an array of slots and finds them by id
 * through a string hash that maps each id to its slot index. Free slots form a singly linked list
 * inside index_id_list, with top_ptr as head and bottom_ptr as tail. allocate_id takes the head
 * slot and registers the id, and delete clears the record and appends its slot at the tail. The
 * accessors look a record up and read or write one field under a lock on a static object, so all
 * instances share one lock, and most changes raise the static v_change flag. TCAR_INFO holds the
 * fields plus a list of TSLOT_INFO, and its copy methods build new slot objects rather than share
 * them.
 */
using System;
using System.Threading;


namespace CYVADOR
{
    /// <summary>
    /// Disposing deletes every id and releases the hash table; the finalizer calls the same
    /// Dispose.
    /// </summary>
    public class class_CAR : IDisposable
    {
        private bool disposed = false;
        /// <summary>
        /// Static, so it is shared by all class_CAR instances; setters write 1 to it, and no code
        /// here resets it to 0.
        /// </summary>
        public static int v_change = 0;
        /// <summary>
        /// One static lock shared by every instance; Monitor is reentrant, so set and
        /// delete_all_id, which already hold it, can call allocate_id or delete, which enter it
        /// again.
        /// </summary>
        private static readonly object syncObject = new object();
        public int max_count;
        /// <summary>
        /// Slot table indexed 0..max_count-1; a null entry marks a free slot.
        /// </summary>
        public TCAR_INFO[] car_info_tab;
        //-------------- for list management
        int top_ptr;
        /// <summary>
        /// With top_ptr above, the tail of the free list; freed slots are appended here, so they
        /// are reused only after every slot ahead of them.
        /// </summary>
        int bottom_ptr;
        /// <summary>
        /// Number of free slots, kept equal to max_count minus id_count by allocate_id and delete.
        /// </summary>
        int free_count;
        public int id_count;
        /// <summary>
        /// Free-list links: for a free slot i, index_id_list[i] is the next free slot, or -1 at the
        /// tail; entries of occupied slots are left as they were and only rewritten when the slot
        /// is freed.
        /// </summary>
        public int[] index_id_list;
        /// <summary>
        /// The id held in each slot, null when free; get_id_list scans this array rather than the
        /// hash.
        /// </summary>
        public string[] carid_list;
        public class_hash_string hash_tab;

        /// <summary>
        /// get_mutex and rls_mutex must be paired on the same thread, since Monitor.Exit throws on
        /// a thread that does not hold the lock.
        /// </summary>
        public static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }





        public class_CAR(int max_id)
        {
            max_count = max_id;
            car_info_tab = new TCAR_INFO[max_count];
            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            carid_list = new string[max_count];

            // max_id must be at least 1, because with 0 the write below goes to index -1 and
            // throws. Example with max_id 3: links {1, 2, -1}, top_ptr 0, bottom_ptr 2, free_count
            // 3, so allocations take slots 0, 1 and 2 in that order.
            for (int i = 0; i < (max_count - 1); i++)
            {
                index_id_list[i] = i + 1;
            }
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }

        ~class_CAR()
        {
            Dispose();
        }
        /// <summary>
        /// The disposed flag makes a second call do nothing.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Returns the slot index for id, or -1 when the hash has no entry; it reads the hash
        /// without taking the lock.
        /// </summary>
        public int get_x(string id)
        {
            int x = 0;

            if (hash_tab.get_id_x(id, ref x)) return x;
            else return -1;


        }
        //############################################
        // 19.02.2011
        public TCAR_INFO get_TCAR_INFO(string id)
        {
            int x = 0;

            // Returns the stored record itself, not a copy, or null for an unknown id. A change
            // made through the returned object goes straight into the table without setting
            // v_change, and the lookup takes no lock.
            if (!hash_tab.get_id_x(id, ref x))
            {
                return null;
            }
            return car_info_tab[x];
        }

        public int allocate_id(string id)
        {
            get_mutex();
            // Capacity is checked before the lookup, so once every slot is in use this returns -1
            // even for an id that is already stored.
            if (free_count == 0)
            {
                rls_mutex();
                return -1; // memory full

            }

            int x = 0;
            int i;

            // A known id returns its existing slot, so allocating the same id twice uses no second
            // slot.
            if (!hash_tab.get_id_x(id, ref x))
            {
                //  Id does not exist in the table
                i = top_ptr;
                //  set the index_id_list
                if (hash_tab.put_x_id(i, id))
                {
                    // Advances the head to the next free slot; taking the last one sets top_ptr to
                    // -1, which delete handles by making the freed slot the new head. Example: in
                    // a fresh table of 3, allocating A then B gives slots 0 and 1, top_ptr 2 and
                    // free_count 1.
                    top_ptr = index_id_list[i];
                    free_count--;
                    id_count++;

                    // A fresh record replaces whatever object was left in the slot, with only
                    // carid filled in.
                    car_info_tab[i] = new TCAR_INFO();
                    car_info_tab[i].carid = id;

                    carid_list[i] = id;

                }
                else
                {
                    // When put_x_id reports failure, nothing is taken from the free list and the
                    // caller gets -1.
                    i = -1;
                }

            }
            else
            {
                // Id exists in the table
                i = x;
            }
            rls_mutex();
            return i;
        }

        /// <summary>
        /// Replaces the record for id with a copy of src_info, allocating a slot first if id is
        /// new; src_info.carid is overwritten with id, so the caller's object changes too. Returns
        /// 0, or -1 when the table is full: allocate_id then fails, the second lookup gives null
        /// and TCAR_INFO.copy rejects a null destination.
        /// </summary>
        public int set(string id, TCAR_INFO src_info)
        {
            int result = 0;

            get_mutex();
            try
            {
            src_info.carid = id;
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                allocate_id(id);
                info = get_TCAR_INFO(id);
            }
            else
            {
                // Clearing first matters because copy leaves slot_list untouched when the source
                // has no slots; without it an old slot list would survive under a slot_count of 0.
                info.clear();
            }
            result = TCAR_INFO.copy(ref info, src_info);
            v_change = 1;
            }
            finally
            {
                rls_mutex();
            }

            return result;

        }


        /// <summary>
        /// Deep-copies the stored record into dst_info, which must already be an object. A null
        /// dst_info gives -1 from copy, as does an unknown id.
        /// </summary>
        public int get(string id, ref TCAR_INFO dst_info)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO src_info = get_TCAR_INFO(id);

            if (src_info == null)
            {
                result = -1;
            }
            else
            {
                result = TCAR_INFO.copy(ref dst_info, src_info);

            }

            rls_mutex();

            return result;

        }





        /// <summary>
        /// The field accessors from here on share one pattern: look the id up under the lock,
        /// return -1 if it is unknown, otherwise read or write a single field and return 0.
        /// </summary>
        public int set_state(string id, int state)
        {
            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.state = state;

            }
            // Unlike the other setters, this one raises v_change whether or not the id was found.
            v_change = 1;



            rls_mutex();
            return result;
        }


        public int get_state(string id, ref int state)
        {
            int result = 0;
            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                state = info.state;

            }
            rls_mutex();
            return result;

        }

        public int set_capacity(string id, int capacity)
        {

            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.capacity = capacity;
                v_change = 1;
            }



            rls_mutex();
            return result;

        }

        public int get_capacity(string id, ref int capacity)
        {
            int result = 0;
            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                capacity = info.capacity;

            }




            rls_mutex();
            return result;






        }
        public int set_map_status(string id, int map_status)
        {

            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.map_status = map_status;
                v_change = 1;
            }




            rls_mutex();
            return result;

        }


        public int get_map_status(string id, ref int map_status)
        {
            int result = 0;
            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                map_status = info.map_status;

            }



            rls_mutex();
            return result;
        }
        public int set_id_status(string id, int id_status)
        {

            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.id_status = id_status;
                v_change = 1;
            }




            rls_mutex();
            return result;

        }

        public int get_id_status(string id, ref int id_status)
        {
            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                id_status = info.id_status;

            }







            rls_mutex();
            return result;
        }

        public int set_acc_status(string id, int acc_status)
        {

            int result = 0;

            get_mutex();

            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.acc_status = acc_status;
                v_change = 1;
            }





            rls_mutex();
            return result;
        }


        public int get_acc_status(string id, ref int acc_status)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;

            }
            else
            {

                acc_status = info.acc_status;


            }


            rls_mutex();
            return result;


        }
        /// <summary>
        /// usage and location are stored by reference, but as strings are immutable the caller
        /// cannot alter them afterwards.
        /// </summary>
        public int set_usage(string id, string usage)
        {
            int result = 0;

            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.usage = usage;
                v_change = 1;
            }




            rls_mutex();
            return result;
        }


        public int get_usage(string id, ref string usage)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;

            }
            else
            {

                usage = info.usage;


            }


            rls_mutex();
            return result;
        }
        public int set_location(string id, string location)
        {
            int result = 0;

            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.location = location;
                v_change = 1;
            }




            rls_mutex();
            return result;
        }
        /// <summary>
        /// This ref overload reads: it copies the stored location into the caller's variable and
        /// leaves the record unchanged.
        /// </summary>
        public int set_location(string id, ref string location)
        {

            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;

            }
            else
            {

                location = info.location;


            }


            rls_mutex();
            return result;
        }

        /// <summary>
        /// Appends one slot built from the arguments through TCAR_INFO.add_slot, so the slot count
        /// grows by one per call and slot ids are not checked for duplicates.
        /// </summary>
        public int add_slot(string id, int slot_id, int status, string substid,
                            string mid, string s_loc)
        {


            int result = 0;

            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                info.add_slot(slot_id, status, substid, mid, s_loc);
                v_change = 1;
            }




            rls_mutex();
            return result;
        }



        public int set_slot_list(string id, TSLOT_INFO[] list, int count)
        {
            int result = 0;
            // A null list is rejected before the lock is taken; list must hold at least count
            // entries, or indexing it throws.
            if (list == null) return -1;

            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                // The old slots are dropped and each new entry is a copy, so later changes to list
                // do not reach the table.
                info.slot_list = null;
                info.slot_count = count;
                // v_change is raised only when count is positive, so setting an empty list leaves
                // the flag as it was.
                if (count > 0)
                {
                    info.slot_list = new TSLOT_INFO[count];
                    for (int i = 0; i < count; i++)
                    {
                        info.slot_list[i] = new TSLOT_INFO();
                        TSLOT_INFO.copy(ref info.slot_list[i], list[i]);
                    }
                    v_change = 1;

                }
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Returns fresh copies of the slots; when the record has no slots, count becomes 0 and
        /// list stays as the caller passed it.
        /// </summary>
        public int get_slot_list(string id, ref TSLOT_INFO[] list, ref int count)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
            {
                result = -1;
            }
            else
            {
                count = info.slot_count;
                if (count > 0)
                {
                    list = new TSLOT_INFO[count];
                    for (int i = 0; i < count; i++)
                    {
                        list[i] = new TSLOT_INFO();
                        TSLOT_INFO.copy(ref list[i], info.slot_list[i]);
                    }
                }
            }


            rls_mutex();
            return result;
        }


        public int get_id_count() { return id_count; }
        /// <summary>
        /// Fills id_list, which needs room for max_id entries, in slot order rather than allocation
        /// order, and returns how many ids were written. Returns 0 for an empty table and -1 when
        /// more ids are stored than max_id; both checks run before the lock is taken.
        /// </summary>
        public int get_id_list(string[] id_list, int max_id)
        {
            int result = 0;
            if (id_count == 0) return 0;
            if (id_count > max_id) return -1;
            get_mutex();

            for (int i = 0; i < max_count; i++)
            {
                if (carid_list[i] != null)
                {
                    id_list[result++] = carid_list[i];
                    if (result == max_id) break;
                }
            }
            rls_mutex();
            return result;

        }


        /// <summary>
        /// Deletes each occupied slot through delete, which returns the slot to the free list, then
        /// replaces the table with a fresh array and sets id_count to 0.
        /// </summary>
        public void delete_all_id()
        {
            get_mutex();
            for (int i = 0; i < max_count; i++)
            {
                if (car_info_tab[i] != null)
                {
                    delete(car_info_tab[i].carid);
                }
            }
            car_info_tab = new TCAR_INFO[max_count];
            id_count = 0;
            v_change = 1;
            rls_mutex();
        }




        /// <summary>
        /// Returns without change for an unknown id; both lookups run before the lock is taken. The
        /// record object is cleared in place, so anyone holding it from get_TCAR_INFO sees its
        /// fields reset.
        /// </summary>
        public void delete(string id)
        {
            int x = 0;
            TCAR_INFO info;

            x = get_x(id);
            if (x == -1) return;

            info = get_TCAR_INFO(id);
            if (info == null) return;
            get_mutex();


            info.clear();
            car_info_tab[x] = null;

            // Slot x then goes to the tail of the free list: with no free slot, top_ptr was -1 and
            // x becomes the head; otherwise the old tail links to x. Example: with slots 0..2 all
            // used, deleting slot 1 sets top_ptr to 1; deleting slot 0 next links index_id_list[1]
            // to 0 and makes 0 the tail.
            hash_tab.hash_tab_delete(x, id);
            // -- link last to new
            if (free_count == 0) top_ptr = x;
            else index_id_list[bottom_ptr] = x;
            // -- set current end index to -1
            index_id_list[x] = -1;
            
            carid_list[x] = null;
            bottom_ptr = x;
            free_count++;
            id_count--;

            rls_mutex();


        }














    }


    /// <summary>
    /// Carrier record with scalar fields and a resizable slot list; the copy methods and operator +
    /// duplicate it with new slot objects.
    /// </summary>
    public class TCAR_INFO : IDisposable
    {
        private bool disposed = false;

      
      
      
        /// <summary>
        /// Four groups of codes, each numbered 0 to 3; nothing in this file reads or assigns them.
        /// </summary>
        public const int CAR_PRODUCT = 0;
        public const int CAR_TEST = 1;
        public const int CAR_DUMMY = 2;
        public const int CAR_FILLER = 3;



        public const int CAR_ID_NOT_READ = 0;
        public const int CAR_ID_READ = 1;
        public const int CAR_ID_VER_OK = 2;
        public const int CAR_ID_VER_FAIL = 3;

        public const int CAR_NOT_ACCESSED = 0;
        public const int CAR_IN_ACCESS = 1;
        public const int CAR_COMPLETE = 2;
        public const int CAR_STOPPED = 3;


        public const int CAR_SMAP_NOTREAD = 0;
        public const int CAR_SMAP_READ = 1;
        public const int CAR_SMAP_VER_OK = 2;
        public const int CAR_SMAP_VER_FAILED = 3;





        /// <summary>
        /// name is not touched by clear or by either copy method, so it does not carry over in a
        /// copy.
        /// </summary>
        public string name;
        public string carid;
        public int index;
        public int state;
        public int capacity;
        public string usage;
        public int map_status;
        public int id_status;
        public int acc_status;
        public string location;
        public int slot_count;
        public TSLOT_INFO[] slot_list;

        public TCAR_INFO() { }

        /// <summary>
        /// Builds a record pre-filled from the table held in EngAPI.M_CAR; for an unknown id only
        /// carid is set. The read takes no lock.
        /// </summary>
        public TCAR_INFO(string carid)
        {
            this.carid = carid;
            TCAR_INFO c_info = EngAPI.M_CAR.get_TCAR_INFO(carid);

            if (c_info == null) return;
            this.copy(c_info);
        }

        ~TCAR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }



        /// <summary>
        /// Resets every field except name; slot_list becomes null and slot_count 0.
        /// </summary>
        public void clear()
        {
            index = state = capacity = map_status = id_status = acc_status = 0;
            carid = usage = location = null;
            if (slot_list != null)
            {
                slot_list = null;
            }
            slot_count = 0;
        }

        /// <summary>
        /// Sets the descriptive fields only; state, index and the slot list keep their values.
        /// </summary>
        public void initial_set(string carid, int capacity, string usage, int map_status, int id_status, int acc_status, string location)
        {
            this.carid = carid;
            this.capacity = capacity;
            this.usage = usage;
            this.map_status = map_status;
            this.id_status = id_status;
            this.acc_status = acc_status;
            this.location = location;
        }
        /// <summary>
        /// Grows slot_list by one with Array.Resize, which copies the array on each call. When
        /// slot_count is 0 the list restarts from an empty array, dropping any old entries.
        /// Example: with two slots the array grows to length 3, the new slot is written at index 2
        /// and slot_count becomes 3.
        /// </summary>
        public void add_slot(int slot_id, int state, string substid, string mid, string s_loc)
        {
            if (slot_count == 0)
            {
                slot_list = new TSLOT_INFO[0];
            }
            Array.Resize<TSLOT_INFO>(ref slot_list, slot_count + 1);

            slot_list[slot_count] = new TSLOT_INFO();
            slot_list[slot_count].slotid = slot_id;
            slot_list[slot_count].state = state;
            slot_list[slot_count].substid = substid;
            slot_list[slot_count].mid = mid;
            slot_list[slot_count].location = s_loc;
            slot_count++;
        }
        /// <summary>
        /// Stores sinfo itself, not a copy, so later changes to sinfo show in this record; null
        /// returns -1 and adds nothing.
        /// </summary>
        public int add_slot(TSLOT_INFO sinfo)
        {
            if (sinfo == null)
            {
                return -1;
            }
            if (slot_count == 0)
            {
                slot_list = new TSLOT_INFO[0];
            }
            Array.Resize<TSLOT_INFO>(ref slot_list, slot_count + 1);

            slot_list[slot_count] = new TSLOT_INFO();
            slot_list[slot_count] = sinfo;
            slot_count++;

            return 0;


        }
        /// <summary>
        /// Replaces the slots with copies of the first count entries of list, so list must hold at
        /// least count of them.
        /// </summary>
        public int set_slot_list(TSLOT_INFO[] list, int count)
        {
            if (list == null) return -1;

            slot_count = count;
            slot_list = new TSLOT_INFO[slot_count];

            for (int i = 0; i < count; i++)
            {
                slot_list[i] = new TSLOT_INFO();

                TSLOT_INFO.copy(ref slot_list[i], list[i]);

            }

            return 0;

        }


        /// <summary>
        /// Copies every field except name from src_info, strings by reference and slots as new
        /// objects; returns -1 for a null source and 0 otherwise. With no source slots, slot_count
        /// becomes 0 but slot_list is left as it was, which is why class_CAR.set clears the record
        /// first.
        /// </summary>
        public int copy(TCAR_INFO src_info)
        {
            int retv = 0;
            if (src_info == null) return -1;

            state = src_info.state;
            index = src_info.index;
            capacity = src_info.capacity;
            usage = src_info.usage;
            carid = src_info.carid;
            map_status = src_info.map_status;
            id_status = src_info.id_status;
            acc_status = src_info.acc_status;
            location = src_info.location;

            int n = src_info.slot_count;
            slot_count = src_info.slot_count;

            if (n > 0)
            {
                slot_list = new TSLOT_INFO[n];

                for (int i = 0; i < n; i++)
                {
                    slot_list[i] = new TSLOT_INFO();

                    TSLOT_INFO.copy(ref slot_list[i], src_info.slot_list[i]);

                }
            }
            return retv;

        }

        /// <summary>
        /// Static twin of copy: dst_info must be non-null or the result is -1, and a null src_info
        /// throws on the first field read.
        /// </summary>
        public static int copy(ref TCAR_INFO dst_info, TCAR_INFO src_info)
        {
            int retv = 0;
            if (dst_info == null) return -1;

            dst_info.state = src_info.state;
            dst_info.index = src_info.index;
            dst_info.capacity = src_info.capacity;
            dst_info.usage = src_info.usage;
            dst_info.carid = src_info.carid;
            dst_info.map_status = src_info.map_status;
            dst_info.id_status = src_info.id_status;
            dst_info.acc_status = src_info.acc_status;
            dst_info.location = src_info.location;

            int n = src_info.slot_count;
            dst_info.slot_count = src_info.slot_count;

            if (n > 0)
            {
                dst_info.slot_list = new TSLOT_INFO[n];

                for (int i = 0; i < n; i++)
                {
                    dst_info.slot_list[i] = new TSLOT_INFO();

                    TSLOT_INFO.copy(ref dst_info.slot_list[i], src_info.slot_list[i]);

                }
            }
            return retv;

        }
        // list += car appends a copy of car (list += x in the programs); a car already in the list stays once.
        public static TCAR_INFO[] operator +(TCAR_INFO[] list, TCAR_INFO car)
        {
            // Array.IndexOf compares with Equals, which this class does not override, so only the
            // very same object as car counts as present. The element appended is a new copy, so it
            // never matches car on a later call. A null list becomes a one-element array.
            if (list != null && Array.IndexOf(list, car) >= 0) return list;
            int n = (list == null) ? 0 : list.Length;
            Array.Resize(ref list, n + 1);
            list[n] = new TCAR_INFO();
            copy(ref list[n], car);
            return list;
        }


    }


    /// <summary>
    /// One slot of a carrier: its id, its state and three strings.
    /// </summary>
    public class TSLOT_INFO : IDisposable
    {   
        private bool disposed = false;

        public int state;
        public int slotid;
        public string mid, substid, location;

        public TSLOT_INFO() { }

        /// <summary>
        /// state stays 0; the set method assigns it.
        /// </summary>
        public TSLOT_INFO(int slotid, string substid, string mid, string location)
        {
            this.slotid = slotid;
            this.substid = substid;
            this.mid = mid;
            this.location = location;

        }

        ~TSLOT_INFO()
        {
            Dispose();
        }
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
            state = slotid = 0;
            mid = substid = location = null;

        }


        public void set(int slot_id, int state, string substid, string mid, string s_loc)
        {
            slotid = slot_id;
            this.state = state;
            this.mid = mid;
            this.substid = substid;
            location = s_loc;
        }
        /// <summary>
        /// Copies the five fields into an existing dst_info; a null source returns -1 and leaves
        /// dst_info unchanged.
        /// </summary>
        public static int copy(ref TSLOT_INFO dst_info, TSLOT_INFO src_info)
        {
            int retv = 0;
            if (src_info == null) return -1;

            dst_info.state = src_info.state;
            dst_info.slotid = src_info.slotid;
            dst_info.mid = src_info.mid;
            dst_info.substid = src_info.substid;
            dst_info.location = src_info.location;

            return retv;

        }

    }



}
