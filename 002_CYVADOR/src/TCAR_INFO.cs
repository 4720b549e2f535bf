/*
 * Holds one carrier's record (ids, capacity, usage, status codes, location) together with a
 * growable array of per-slot records, each holding a slot id, state, two identifier strings and a
 * location. A record is filled either by looking it up through EngAPI.M_CAR in the string
 * constructor or by initial_set followed by add_slot calls. The copy methods duplicate a record
 * field by field, giving the destination fresh slot objects while still sharing the string
 * references. Dispose and clear reset every field to zero or null; the slot array is dropped, not
 * disposed slot by slot.
 */
using System;

namespace CYVADOR
{
    public class TCAR_INFO : IDisposable
    {
        /// <summary>
        /// Four groups of status codes, each numbered 0 to 3; none of the methods in this class
        /// reads them.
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
        /// <summary>
        /// Number of used entries in slot_list; add_slot, set_slot_list and copy with a positive
        /// count size the array to exactly this value.
        /// </summary>
        public int slot_count;
        public TSLOT_INFO[] slot_list;

        /// <summary>
        /// Keeps Dispose from running clear more than once.
        /// </summary>
        private Boolean disposed = false;
        public TCAR_INFO() { }
        public TCAR_INFO(string carid)
        {
            this.carid = carid;
            // When the lookup finds nothing, only carid is set and every other field keeps its
            // default.
            TCAR_INFO info = EngAPI.M_CAR.get_TCAR_INFO(carid);
            if (info == null) return;
            copy(info);
        }
        ~TCAR_INFO() { Dispose(); }
        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                // After an explicit Dispose the finalizer is cancelled, so clear is not run again
                // during collection.
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            acc_status = map_status = id_status = capacity = state = index = 0;
            usage = carid = location = null;
            if(slot_list != null )
                slot_list = null;
            slot_count = 0;
        }
        /// <summary>
        /// Sets only the header fields; name, index, state and the slot data are left as they were.
        /// </summary>
        public void initial_set(string carid, int capacity, string usage, int map_status, int id_status,int acc_status, string location)
        {
            this.carid = carid;
            this.capacity = capacity;
            this.usage = usage;
            this.map_status = map_status;
            this.id_status = id_status;
            this.acc_status = acc_status;
            this.location = location;
        }

        public void add_slot(int slot_id, int state, string substid, string mid, string s_loc)
        {
            // A count of 0, either at the start or after clear, begins a new zero-length array
            // before the resize.
            if (slot_count == 0)
            {
                slot_list = new TSLOT_INFO[0];
            }
            // Each call reallocates the array one entry larger, e.g. with slot_count 2 the array
            // grows to 3, the new slot goes to index 2 and slot_count becomes 3.
            Array.Resize(ref slot_list, slot_count + 1);
            slot_list[slot_count] = new TSLOT_INFO();
            slot_list[slot_count].slotid = slot_id;
            slot_list[slot_count].state = state;
            slot_list[slot_count].substid = substid;
            slot_list[slot_count].mid = mid;
            slot_list[slot_count].location = s_loc;
            slot_count++;
        }
        /// <summary>
        /// Returns -1 for a null slot and 0 otherwise.
        /// </summary>
        public int add_slot(TSLOT_INFO sinfo)
        {
            if (sinfo == null) return -1;
            if (slot_count == 0)
            {
                slot_list = new TSLOT_INFO[0];
            }
            Array.Resize(ref slot_list, slot_count + 1);
            slot_list[slot_count] = new TSLOT_INFO();
            // The list holds the caller's object itself rather than a copy, so later changes to
            // sinfo show through slot_list.
            slot_list[slot_count] = sinfo;
            slot_count++;
            return 0;
        }
        /// <summary>
        /// Replaces the slot data with copies of the first count elements; on a null list it
        /// returns -1 and leaves the current slots untouched.
        /// </summary>
        public int set_slot_list(TSLOT_INFO[] list, int count)
        {
            if (list == null) return -1;
            // count is not checked against list.Length, so it must not exceed it; a count of 0
            // gives an empty array.
            slot_count = count;
            slot_list = new TSLOT_INFO[slot_count];
            for (int i = 0; i < count; i++)
            {
                slot_list[i] = new TSLOT_INFO();
                // A null element makes TSLOT_INFO.copy return -1, leaving that slot with default
                // values.
                TSLOT_INFO.copy(ref slot_list[i], list[i]);
            }
            return 0;
        }
        /// <summary>
        /// Copies every field except name, giving this record new slot objects; returns -1 for a
        /// null source, otherwise 0.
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
            // src_info.slot_list must hold at least slot_count entries, or the loop below throws.
            int count = slot_count = src_info.slot_count;
            int i = 0;
            if (count > 0)
            {
                slot_list = new TSLOT_INFO[count];
                for (i = 0; i < count; i++)
                {
                    slot_list[i] = new TSLOT_INFO();
                    TSLOT_INFO.copy(ref slot_list[i], src_info.slot_list[i]);
                }
            }
            return retv;
        }
        /// <summary>
        /// Unlike the instance copy, this form checks only the destination, so src_info must not be
        /// null; the destination object is filled in place.
        /// </summary>
        static public int copy(ref TCAR_INFO dst_info, TCAR_INFO src_info)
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
            int count = dst_info.slot_count = src_info.slot_count;
            int i = 0;
            if (count > 0)
            {
                dst_info.slot_list = new TSLOT_INFO[count];
                for (i = 0; i < count; i++)
                {
                    dst_info.slot_list[i] = new TSLOT_INFO();
                    TSLOT_INFO.copy(ref dst_info.slot_list[i], src_info.slot_list[i]);
                }
            }
            return retv;
        }
    }
    /// <summary>
    /// A single slot record; TCAR_INFO keeps these in slot_list.
    /// </summary>
    public class TSLOT_INFO : IDisposable
    {
        public int state;
        public int slotid;
        public string mid;
        public string substid;
        public string location;

        Boolean disposed = false;
        public TSLOT_INFO() { }
        public TSLOT_INFO(int slotid, string substid, string mid, string location)
        {
            this.slotid = slotid;
            this.substid = substid;
            this.mid = mid;
            this.location = location;
        }
        ~TSLOT_INFO() { Dispose(); }
        public void Dispose()
        {
            if (disposed == false)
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
            this.slotid = slot_id;
            this.state = state;
            this.mid = mid;
            this.substid = substid;
            this.location = s_loc;
        }
        /// <summary>
        /// Checks only the source; dst_info must already refer to an object, as the callers in
        /// TCAR_INFO ensure by creating one first.
        /// </summary>
        static public int copy(ref TSLOT_INFO dst_info, TSLOT_INFO src_info)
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
