/*
 * Keeps a fixed-size table of car records keyed by string id. class_hash_string maps each id to a
 * slot index, car_info_tab holds the record at that index, and carid_list holds the id there for
 * listing. Free slots form a singly linked list threaded through index_id_list: allocation takes
 * the slot at top_ptr, and delete appends the freed slot at bottom_ptr. Every instance shares one
 * static Monitor lock, and because Monitor is reentrant, set can call allocate_id and
 * delete_all_id can call delete while already holding it. The per-field accessors find the record
 * through get_TCAR_INFO, return -1 for an unknown id, and raise the shared static v_change flag
 * after a write.
 */
using System;

namespace CYVADOR
{
    public class class_CAR : IDisposable
    {
        /// <summary>
        /// Lets Dispose run its teardown only once, whether the finalizer or a caller reaches it
        /// first.
        /// </summary>
        private bool disposed = false;
        public int max_count;
        /// <summary>
        /// Indexed by slot. A free slot holds null, and an allocated slot holds the record whose
        /// carid is the id mapped to it in hash_tab.
        /// </summary>
        public TCAR_INFO[] car_info_tab;
        /// <summary>
        /// top_ptr is the head of the free-slot chain and becomes -1 once every slot is taken.
        /// bottom_ptr is the tail where delete links freed slots.
        /// </summary>
        int top_ptr;
        int bottom_ptr;
        int free_count;
        public int id_count;
        /// <summary>
        /// For a free slot, holds the index of the next free slot, with -1 at the end of the chain.
        /// For max_id 3 it starts as {1, 2, -1}, so slots are handed out in the order 0, 1, 2.
        /// </summary>
        public int[] index_id_list;
        public string[] carid_list;
        public class_hash_string hash_tab;
        /// <summary>
        /// Static, so one lock covers every class_CAR instance, not just this one.
        /// </summary>
        private static object syncObject = new object();
        /// <summary>
        /// Set to 1 by writes, deletes and delete_all_id, and not reset anywhere in this class. It
        /// is static, so all instances share it.
        /// </summary>
        public static int v_change = 0;

        /// <summary>
        /// Each call must be paired with rls_mutex on the same thread. Monitor.Exit throws
        /// SynchronizationLockException when the calling thread does not hold the lock.
        /// </summary>
        public static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        /// <summary>
        /// max_id must be at least 1. With 0, the write to index_id_list[max_count - 1] targets
        /// index -1 and throws.
        /// </summary>
        public class_CAR(int max_id)
        {
            max_count = max_id;
            car_info_tab = new TCAR_INFO[max_count];
            hash_tab = new class_hash_string();
            index_id_list = new int[max_count];
            carid_list = new string[max_count];
            // Links each slot to the next one, so the whole table starts as a single free chain
            // from slot 0 to slot max_count - 1.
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

        /// <summary>
        /// Runs Dispose if the object was never disposed. Dispose then suppresses finalization, so
        /// an explicit call keeps this from running later.
        /// </summary>
        ~class_CAR()
        {
            Dispose();
        }
        // Implement IDisposable.
        // The method performs one task: Cascanded dispose of member objects
        public void Dispose()
        {
            // Dispose of managed resources.
            if (disposed == false)
            {
                // delete_all_id runs before terminate_hash_tab because delete finds each record's
                // slot through hash_tab.
                delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Reads hash_tab without taking the lock. Returns the slot index for id, or -1 when id is
        /// not mapped.
        /// </summary>
        public int get_x(string id)
        {
            int dd = 0;
            if (hash_tab.get_id_x(id, ref dd))
            {
                return dd;
            }
            return -1;
        }

        /// <summary>
        /// Like get_x but returns the record itself, or null for an unknown id. It also takes no
        /// lock, so callers that need consistency hold the mutex around it.
        /// </summary>
        public TCAR_INFO get_TCAR_INFO(string id)
        {
            int dd = 0;
            if (hash_tab.get_id_x(id, ref dd) == false)
                return null;
            return car_info_tab[dd];
        }

        /// <summary>
        /// Returns the slot for id, or -1 when it cannot get one. A known id returns its existing
        /// slot unchanged. The free_count test comes first, so a full table returns -1 even for a
        /// known id. Example with max_id 3 on an empty table: allocating "A" takes slot 0, and
        /// top_ptr moves to 1.
        /// </summary>
        public int allocate_id(string id)
        {
            get_mutex();
            if (free_count == 0)
            {
                rls_mutex();
                return -1;
            }
            int dd = 0;
            int result;
            if (hash_tab.get_id_x(id, ref dd) == false)
            {
                result = top_ptr;
                // The slot is claimed only after hash_tab accepts the mapping. If put_x_id fails,
                // top_ptr and the counters are left as they were.
                if (hash_tab.put_x_id(result, id) == true)
                {
                    top_ptr = index_id_list[result];
                    free_count--;
                    id_count++;
                    car_info_tab[result] = new TCAR_INFO();
                    car_info_tab[result].carid = id;
                    carid_list[result] = id;
                }
                else
                {
                    result = -1;
                }
            }
            else
            {
                result = dd;
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Inserts or replaces the record for id with a copy of src_info, allocating a slot first
        /// if needed. An existing record is cleared before TCAR_INFO.copy fills it. Returns -1 when
        /// no slot can be allocated, otherwise the result of copy.
        /// </summary>
        public int set(string id, TCAR_INFO src_info)
        {
            int result = 0;
            get_mutex();
            try
            {
                // This writes to the caller's object, so src_info.carid equals id after the call.
                src_info.carid = id;
                TCAR_INFO info = get_TCAR_INFO(id);
                if (info == null)
                {
                    // allocate_id takes the same lock again, which the reentrant Monitor allows.
                    // Success is confirmed by looking the record up again rather than by the
                    // return value.
                    allocate_id(id);
                    info = get_TCAR_INFO(id);
                    if (info == null)
                        return -1;
                }
                else
                {
                    info.clear();
                }
                result = TCAR_INFO.copy(ref info, src_info);
                v_change = 1;
            }
            finally
            {
                // The finally block releases the lock on every exit, including the early return of
                // -1.
                rls_mutex();
            }
            return result;
        }

        /// <summary>
        /// Copies the stored record into dst_info under the lock. Returns -1 for an unknown id,
        /// otherwise the result of TCAR_INFO.copy.
        /// </summary>
        public int get(string id, ref TCAR_INFO dst_info)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO src_info = get_TCAR_INFO(id);
            if (src_info == null)
                result = -1;
            else
            {
                result = TCAR_INFO.copy(ref dst_info, src_info);
            }
            rls_mutex();
            return result;
        }

        public int set_state(string id, int state)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                info.state = state;
            }
            v_change = 1;
            rls_mutex();
            return result;
        }

        /// <summary>
        /// This ref overload only reads: it copies the stored state into the caller's variable and
        /// leaves the record unchanged. The other ref overloads below follow the same pattern.
        /// </summary>
        public int set_state(string id, ref int state)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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
                result = -1;
            else
            {
                info.capacity = capacity;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_capacity(string id, ref int capacity)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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
                result = -1;
            else
            {
                info.map_status = map_status;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_map_status(string id, ref int map_status)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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
                result = -1;
            else
            {
                info.id_status = id_status;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_id_status(string id, ref int id_status)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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
                result = -1;
            else
            {
                info.acc_status = acc_status;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_acc_status(string id, ref int acc_status)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                acc_status = info.acc_status;
            }
            rls_mutex();
            return result;
        }

        public int set_usage(string id, string usage)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                info.usage = usage;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_usage(string id, ref string usage)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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
                result = -1;
            else
            {
                info.location = location;
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        public int set_location(string id, ref string location)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                location = info.location;
            }
            rls_mutex();
            return result;
        }

        public int add_slot(string id, int slot_id, int status, string substid, string mid, string s_loc)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                info.add_slot(slot_id, status, substid, mid, s_loc);
                v_change = 1;
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Replaces the record's slots with deep copies of the first count entries of list, so list
        /// must hold at least count entries. A null list returns -1 before the lock is taken. A
        /// count of 0 leaves slot_list null and does not raise v_change.
        /// </summary>
        public int set_slot_list(string id, TSLOT_INFO[] list, int count)
        {
            int result = 0;
            if (list == null)
                return -1;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
            else
            {
                info.slot_list = null;
                info.slot_count = count;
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
        /// Gives the caller a fresh array of deep copies, so later changes on either side do not
        /// affect the other. When the record has no slots, count is set to 0 and list is left
        /// untouched.
        /// </summary>
        public int get_slot_list(string id, ref TSLOT_INFO[] list, ref int count)
        {
            int result = 0;
            get_mutex();
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                result = -1;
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

        public int get_id_count()
        {
            return id_count;
        }

        /// <summary>
        /// Fills id_list with the ids of occupied slots in slot order and returns how many were
        /// written. Returns 0 when the table is empty and -1 when id_count exceeds max_id. id_list
        /// must hold at least max_id entries.
        /// </summary>
        public int get_id_list(string[] id_list, int max_id)
        {
            int result = 0;
            if (id_count == 0)
                return 0;
            else if (id_count > max_id)
                return -1;
            get_mutex();
            for (int i = 0; i < max_count; i++)
            {
                if (carid_list[i] == null)
                    continue;
                id_list[result++] = carid_list[i];
                if (result == max_id)
                {
                    break;
                }
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Deletes every occupied slot through delete, which re-enters the lock, so each slot goes
        /// back to the free chain. The table array is then replaced with a new one.
        /// </summary>
        public void delete_all_id()
        {
            get_mutex();
            for (int i = 0; i < max_count; i++)
            {
                if (car_info_tab[i] == null)
                    continue;
                delete(car_info_tab[i].carid);
            }
            car_info_tab = new TCAR_INFO[max_count];
            id_count = 0;
            v_change = 1;
            rls_mutex();
        }

        /// <summary>
        /// Frees id's slot: clears the record, removes the mapping and appends the slot to the tail
        /// of the free chain. Example with max_id 3, "A" in slot 0, top_ptr 1 and bottom_ptr 2:
        /// afterwards index_id_list[2] is 0, bottom_ptr is 0, and the free order is 1, 2, 0.
        /// </summary>
        public void delete(string id)
        {
            int x = get_x(id);
            if (x == -1)
                return;
            TCAR_INFO info = get_TCAR_INFO(id);
            if (info == null)
                return;
            get_mutex();
            info.clear();
            car_info_tab[x] = null;
            hash_tab.hash_tab_delete(x, id);
            // top_ptr is -1 only when no slot was free, so the freed slot becomes the whole chain.
            if (top_ptr == -1)
                top_ptr = x;
            else
                index_id_list[bottom_ptr] = x;
            // The slot is now the tail, so it ends the chain.
            index_id_list[x] = -1;
            carid_list[x] = null;
            bottom_ptr = x;
            free_count++;
            id_count--;
            rls_mutex();
        }
    }
}
