/*
 * Holds alarm definitions in a fixed-size table. A static class_hash_bin, shared by all instances,
 * maps each uint alarm id (and optionally a name) to a slot index. al_info_tab and alid_list hold
 * the record and the id at that index. Slots are handed out from top_ptr along the chain in
 * index_id_list, which is never rewritten after the constructor, so allocation fills slots 0, 1, 2
 * and so on in order, and the list methods read the first id_count slots. The accessors find
 * records through get_TAL_INFO without the lock, which only the allocation methods take. The
 * TAL_S5F* classes hold alarm ids, codes and texts with their own clear and grow helpers.
 */
using System;

namespace CYVADOR
{
    public class class_AL
    {
        /// <summary>
        /// Static, so one lock covers every class_AL instance.
        /// </summary>
        private static object syncObject = new object();
        private bool disposed = false;
        /// <summary>
        /// Static and public, so every instance and any outside caller share the same id and name
        /// mappings.
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin();
        public int max_count;
        public TAL_INFO[] al_info_tab;
        int top_ptr;
        int bottom_ptr;
        int free_count;
        public int id_count;
        public int[] index_id_list;
        /// <summary>
        /// alid_list keeps the id of each slot apart from the record, so delete_all_id can still
        /// remove the hash entry after clearing the record's fields.
        /// </summary>
        public UInt32[] alid_list;
        public static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        /// <summary>
        /// max_id must be at least 1. With 0, the write to index_id_list[-1] throws.
        /// </summary>
        public class_AL(int max_id)
        {
            max_count = max_id;
            alid_list = new UInt32[max_id];
            al_info_tab = new TAL_INFO[max_id];
            index_id_list = new int[max_count];
            // Builds the chain 0 -> 1 -> ... -> max_count - 1. Nothing else in this class writes
            // index_id_list, so this chain fixes the order in which slots are allocated.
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

        ~class_AL()
        {
            Dispose();
        }

        /// <summary>
        /// Resets the table through delete_all_id, and only once, guarded by disposed. Unlike
        /// class_CAR, it leaves the shared hash table itself in place.
        /// </summary>
        public void Dispose()
        {
            if (disposed == false)
            {
                delete_all_id();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Returns the slot index for id from the shared hash, or -1 when id is not mapped.
        /// </summary>
        public int get_x(uint id)
        {
            int dd = 0;
            if (hash_tab.get_id_x(id, ref dd))
            {
                return dd;
            }
            return -1;
        }

        public TAL_INFO get_TAL_INFO(uint id)
        {
            int dd = 0;
            if (hash_tab.get_id_x(id, ref dd) == false)
                return null;
            return al_info_tab[dd];
        }

        /// <summary>
        /// Claims the slot at top_ptr for id and returns it, or -1 when the table is full or
        /// put_x_id refuses the mapping. The refusal is the only path to -1 for a known id, since
        /// there is no lookup first. The free_count test happens before the lock is taken.
        /// </summary>
        public int allocate_id(uint id)
        {
            if (free_count == 0)
                return -1;
            get_mutex();
            int result = top_ptr;
            if (hash_tab.put_x_id(result, id) == true)
            {
                top_ptr = index_id_list[result];
                free_count--;
                id_count++;
                // The TAL_INFO(uint) constructor looks id up in EngAPI.M_AL and copies that record
                // when one is found.
                al_info_tab[result] = new TAL_INFO(id);
                alid_list[result] = id;
            }
            else
            {
                result = -1;
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Same as allocate_id, but also stores src_info's name, code, text and enabled state and
        /// registers the name in the name hash. src_info must not be null.
        /// </summary>
        public int alloc_and_set(uint id, TAL_INFO src_info)
        {
            if (free_count == 0)
                return -1;
            get_mutex();
            int result = top_ptr;
            if (hash_tab.put_x_id(result, id) == true)
            {
                top_ptr = index_id_list[result];
                free_count--;
                id_count++;
                al_info_tab[result] = new TAL_INFO(id);
                alid_list[result] = id;
                al_info_tab[result].name = src_info.name;
                al_info_tab[result].alcd = src_info.alcd;
                al_info_tab[result].altx = src_info.altx;
                al_info_tab[result].enabled = src_info.enabled;
                // Within this class, names enter the name index only here, so get_id_by_name finds
                // only alarms created through this method.
                hash_tab.put_x_name(result, src_info.name);
            }
            else
            {
                result = -1;
            }
            rls_mutex();
            return result;
        }

        /// <summary>
        /// Updates an existing alarm, or allocates one under id and looks it up again by id.
        /// Returns -1 only when that allocation fails.
        /// </summary>
        public int set(uint id, TAL_INFO src_info)
        {
            int result;
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
            {
                result = allocate_id(id);
                if (result < 0)
                    return -1;
                info = get_TAL_INFO(id);
            }
            info.name = src_info.name;
            info.alcd = src_info.alcd;
            info.altx = src_info.altx;
            info.enabled = src_info.enabled;
            info.ceid_off = 0xffffffff;
            info.ceoff_name = src_info.ceoff_name;
            info.ceid_on = 0xffffffff;
            info.ceon_name = src_info.ceon_name;
            return 0;
        }

        /// <summary>
        /// Copies the stored record field by field into info, which must already exist. The
        /// caller's object is filled in place, not replaced.
        /// </summary>
        public int get(uint id, ref TAL_INFO info)
        {
            int result = 0;
            TAL_INFO src_info = get_TAL_INFO(id);
            if (src_info == null)
                return -1;
            info.name = src_info.name;
            info.alid = id;
            info.alcd = src_info.alcd;
            info.altx = src_info.altx;
            info.enabled = src_info.enabled;
            info.ceid_off = src_info.ceid_off;
            info.ceid_on = src_info.ceid_on;
            info.ceoff_name = src_info.ceoff_name;
            info.ceon_name = src_info.ceon_name;
            return result;
        }

        public int set_name(uint id, string name)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            info.name = name;
            return 0;
        }

        public int set_altx(uint id, string altx)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            info.altx = altx;
            return 0;
        }

        public string get_altx(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return "";
            return info.altx;
        }

        public int set_alcd(uint id, int alcd)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            info.alcd = (uint)alcd;
            return 0;
        }

        public int get_alcd(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            return (int)info.alcd;
        }

        public int set_ceid_on(uint id, uint ceid_on)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            info.ceid_on = ceid_on;
            return 0;
        }

        /// <summary>
        /// 0xffffffff is returned for an unknown id, the same value a record holds when no CE id is
        /// set, so the two cases look the same to callers.
        /// </summary>
        public uint get_ceid_on(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return 0xffffffff;
            return info.ceid_on;
        }

        public int set_ceid_off(uint id, uint ceid_off)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            info.ceid_off = ceid_off;
            return 0;
        }

        public uint get_ceid_off(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return 0xffffffff;
            return info.ceid_off;
        }

        /// <summary>
        /// Stores only 0 or 1: any non-zero enabled, such as 5, becomes 1.
        /// </summary>
        public int set_enabled(uint id, int enabled)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            if (enabled != 0)
                enabled = 1;
            info.enabled = enabled;
            return 0;
        }

        public int get_enabled(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return -1;
            return info.enabled;
        }

        public int get_id_count()
        {
            return id_count;
        }

        /// <summary>
        /// Copies the ids of slots 0 to id_count - 1, stopping at max_buff, and returns how many
        /// were written. Example: with 5 alarms and max_buff 3, it writes 3 ids and returns 3.
        /// </summary>
        public int get_id_list(UInt32[] list_buff, int max_buff)
        {
            int i;
            for (i = 0; i < id_count; i++)
            {
                if (i >= max_buff)
                {
                    break;
                }
                list_buff[i] = al_info_tab[i].alid;
            }
            return i;
        }

        public int get_name_list(string[] name_buff, int max_buff)
        {
            int i;
            for (i = 0; i < id_count; i++)
            {
                if (i >= max_buff)
                {
                    break;
                }
                name_buff[i] =  al_info_tab[i].name;
            }
            return i;
        }

        public int get_id_name_list(UInt32[] list_buff, string[] name_buff, int max_buff)
        {
            int i;
            for (i = 0; i < id_count; i++)
            {
                if (i >= max_buff)
                {
                    break;
                }
                list_buff[i] = al_info_tab[i].alid;
                name_buff[i] =  al_info_tab[i].name;
            }
            return i;
        }

        /// <summary>
        /// Looks al_name up in the name index and writes the slot's alarm id into id. Returns 0
        /// when found, otherwise -1 with id unchanged.
        /// </summary>
        public int get_id_by_name(string al_name, ref uint id)
        {
            int x = 0;
            if (hash_tab.get_name_x(al_name, ref x))
            {
                id = al_info_tab[x].alid;
                return 0;
            }
            return -1;
        }

        public string get_name(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info == null)
                return "";
            return info.name;
        }

        /// <summary>
        /// delete runs before hash_tab_delete because delete finds the record through the hash.
        /// alid_list[i] still holds the id after TAL_INFO.clear zeroes alid. Afterwards top_ptr
        /// returns to 0, so allocation starts again at slot 0.
        /// </summary>
        public void delete_all_id()
        {
            for (int i = 0; i < id_count; i++)
            {
                delete(alid_list[i]);
                hash_tab.hash_tab_delete(i, alid_list[i]);
                al_info_tab[i] = null;
            }
            id_count = 0;
            top_ptr = 0;
            free_count = max_count;
        }

        /// <summary>
        /// Only clears the record's fields. The slot, the hash entry and the counters stay as they
        /// are.
        /// </summary>
        public void delete(uint id)
        {
            TAL_INFO info = get_TAL_INFO(id);
            if (info != null)
            {
                info.clear();
            }
        }

        /// <summary>
        /// Pads altx on the right with spaces up to EngAPI.config.altx_length. PadRight does not
        /// truncate, so longer text comes back unchanged, and a null altx throws.
        /// </summary>
        public static string normalize_altx(string altx)
        {
            string result = altx.PadRight(EngAPI.config.altx_length);
            return result;
        }
    }

    /// <summary>
    /// One alarm definition. The CE ids default to 0xffffffff, meaning no event is set.
    /// </summary>
    public class TAL_INFO : IDisposable
    {
        private bool disposed = false;
        public int flag = 0;
        public UInt32 alid = 0;
        public string name = "";
        public UInt32 alcd = 0;
        public string altx = "";
        public int enabled = 1;
        public string ceon_name = "";
        public UInt32 ceid_on = 0xffffffff;
        public string ceoff_name = "";
        public UInt32 ceid_off = 0xffffffff;

        /// <summary>
        /// Starts from the registry's current copy of id when EngAPI.M_AL has one. Otherwise only
        /// alid is set and the other fields keep their defaults.
        /// </summary>
        public TAL_INFO(uint id)
        {
            alid = id;
            TAL_INFO info = EngAPI.M_AL.get_TAL_INFO(id);
            if (info == null)
                return;
            copy(info);
        }

        public TAL_INFO()
        {
            disposed = false;
        }

        ~TAL_INFO()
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
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Strings become null, not the "" they start with, and enabled returns to 1 instead of 0.
        /// </summary>
        public void clear()
        {
            alid = 0;
            name = null;
            alcd = 0;
            altx = null;
            enabled = 1;
            ceon_name = null;
            ceid_on = 0xffffffff;
            ceoff_name = null;
            ceid_off = 0xffffffff;
        }

        /// <summary>
        /// Copies only alid, name, alcd, altx and enabled. The CE ids, CE names and flag keep their
        /// current values.
        /// </summary>
        public void copy(TAL_INFO src)
        {
            alid = src.alid;
            name = src.name;
            alcd = src.alcd;
            altx = src.altx;
            enabled = src.enabled;
        }
    }

    public class TAL_S5F3_INFO
    {
        private bool disposed = false;
        public int enabled;
        public int count;
        public UInt32[] alid_list;

        public TAL_S5F3_INFO()
        {
        }

        ~TAL_S5F3_INFO()
        {
            Dispose();
        }
        // The method performs one task: Cascanded dispose of member objects
        public void Dispose()
        {
            // Dispose of managed resources.
            if (disposed == false)
            {
                clear();
                disposed = true;
            }
        }

        public void clear()
        {
            enabled = 0;
            count = 0;
            alid_list = null;
        }

        /// <summary>
        /// Grows alid_list by one element per call with Array.Resize. When count is 0, a fresh
        /// one-element array replaces whatever list was there before.
        /// </summary>
        public void add_id(UInt32 alid)
        {
            if (count == 0)
                alid_list = new UInt32[1];
            Array.Resize<uint>(ref alid_list, count + 1);
            alid_list[count] = alid;
            count++;
        }

        /// <summary>
        /// Copies enabled and count, and deep-copies the ids. Returns -1 for a null src, and dst
        /// must already exist. When src.count is 0, dst.alid_list is left as it was.
        /// </summary>
        public static int copy(ref TAL_S5F3_INFO dst, TAL_S5F3_INFO src)
        {
            if (src == null)
                return -1;
            dst.enabled = src.enabled;
            dst.count = src.count;
            if(src.count > 0)
            {
                dst.alid_list = new UInt32[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.alid_list[i] = src.alid_list[i];
                }
            }
            return 0;
        }
    }

    public class TAL_S5F5_INFO
    {
        private bool disposed = false;
        public int count;
        public UInt32[] alid_list;

        public TAL_S5F5_INFO()
        {
        }

        ~TAL_S5F5_INFO()
        {
            Dispose();
        }
        // The method performs one task: Cascanded dispose of member objects
        public void Dispose()
        {
            // Dispose of managed resources.
            if (disposed == false)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Leaves an empty array rather than null, so add_id can grow it right away.
        /// </summary>
        public void clear()
        {
            count = 0;
            alid_list = new UInt32[0];
        }

        /// <summary>
        /// Array.Resize also creates the array when alid_list is still null, so this works on a new
        /// object before clear has been called.
        /// </summary>
        public void add_id(UInt32 alid)
        {
            Array.Resize<uint>(ref alid_list, count + 1);
            alid_list[count] = alid;
            count++;
        }
    }

    public class TAL_S5F6_LIST
    {
        private bool disposed = false;
        public int count;
        public TAL_S5F6_INFO[] list;

        public TAL_S5F6_LIST()
        {
        }

        ~TAL_S5F6_LIST()
        {
            Dispose();
        }
        // The method performs one task: Cascanded dispose of member objects
        public void Dispose()
        {
            // Dispose of managed resources.
            if (disposed == false)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Expects list to hold at least count non-null entries and clears each one before
        /// replacing list with an empty array.
        /// </summary>
        public void clear()
        {
            for (int i = 0; i < count; i++)
            {
                list[i].clear();
            }
            count = 0;
            list = new TAL_S5F6_INFO[0];
        }
    }

    public class TAL_S5F6_INFO
    {
        private bool disposed = false;
        public UInt32 alcd;
        public UInt32 alid;
        public string altx;

        public TAL_S5F6_INFO()
        {
        }

        ~TAL_S5F6_INFO()
        {
            Dispose();
        }
        // The method performs one task: Cascanded dispose of member objects
        public void Dispose()
        {
            // Dispose of managed resources.
            if (disposed == false)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// altx is reset to "" rather than null.
        /// </summary>
        public void clear()
        {
            alid = 0;
            alcd = 0;
            altx = "";
        }
    }
}
