/*
 * Stores configuration IDs with their values, plus name and attribute records, in growable arrays
 * that each pair with an explicit count field. Entries that carry a native value pointer get it
 * from class_data_lib.PtrToFormatData when added or copied, and release it through
 * PRILAVEL_Malloc.FreeMemory in clear. TV_VALUE and TV_VALUE_LIST form a recursive tree: a
 * TV_VALUE with format 0 holds a child TV_VALUE_LIST instead of a data pointer. Their two static
 * copy methods call each other to duplicate that tree to any depth. Dispose calls clear once,
 * guarded by a disposed flag, and finalizers call Dispose where a class declares one.
 */
using System;
using CyvaDor5;

using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows.Forms;

using SavingXSNEngSensorSettingAPI;

namespace CYVADOR
{
    /////////////////////////////////////////////////////////////////////////////
    // TVID_VAL_LIST: list of configuration IDs and value in INFORMAT
    //				
    public class TVID_VAL_LIST : IDisposable
    {
        /// <summary>
        /// Makes Dispose run clear at most once, whether it is called directly or from the
        /// finalizer.
        /// </summary>
        bool disposed = false;
        public bool dbg = false;
        /// <summary>
        /// Number of filled slots in list. clear sets it to 0 but keeps the array, and the next add
        /// resizes the array down to count + 1 and overwrites slot 0.
        /// </summary>
        public int count;
        public TVID_VAL[] list;

        public TVID_VAL_LIST() { }
        ~TVID_VAL_LIST() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                if (list != null) { clear(); }
                disposed = true;
            }
        }

        // relese all using memory
        public void clear()
        {
            for (int i = 0; i < count; i++)
            {
                // TVID_VAL.clear frees the pointer and zeroes it, so a second pass through this
                // loop skips that entry.
                if (list[i].value != System.IntPtr.Zero) { list[i].clear(); }
            }
            count = 0;
        }

        /// <summary>
        /// Returns the new count, or -1 for null input. For example, the first add on an empty list
        /// yields a one-slot array and returns 1.
        /// </summary>
        public int add(TV_INFO vinfo)
        {
            if (vinfo == null) return -1;
            // Array.Resize creates a new array when list is null, so the first add needs no prior
            // allocation.
            Array.Resize(ref list, count + 1);
            list[count] = new TVID_VAL();
            list[count].id = vinfo.vid;
            list[count].format = vinfo.format;
            list[count].size = vinfo.asize;
            // The entry stores whatever PtrToFormatData returns for the source pointer, format and
            // asize. That pointer is the one clear later passes to FreeMemory.
            list[count].value = CYVADOR.class_data_lib.PtrToFormatData(vinfo.value, vinfo.format, vinfo.asize, 0x5BF7);
            count++;
            return count;
        }

        /// <summary>
        /// Same steps as the TV_INFO overload, reading id, format and size from another TVID_VAL.
        /// </summary>
        public int add(TVID_VAL info)
        {
            if (info == null) return -1;
            Array.Resize(ref list, count + 1);
            list[count] = new TVID_VAL();
            list[count].id = info.id;
            list[count].format = info.format;
            list[count].size = info.size;
            list[count].value = CYVADOR.class_data_lib.PtrToFormatData(info.value, info.format, info.size, 0x5BF8);
            count++;
            return count;
        }
    }

    /////////////////////////////////////////////////////////////////////////////
    // TVID_VAL: configuration ID and value
    public class TVID_VAL : IDisposable
    {
        /// <summary>
        /// No finalizer is declared, so value is released only through Dispose, clear, or the
        /// owning list's clear.
        /// </summary>
        bool disposed = false;

        public uint id;
        public int format;
        public int size;
        public IntPtr value;

        public TVID_VAL() { }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        // relese all using memory
        public void clear()
        {
            PRILAVEL_Malloc.FreeMemory(value);
            // Zeroing the pointer tells callers that test against IntPtr.Zero that the memory is
            // gone.
            value = System.IntPtr.Zero;
        }
    }

    /////////////////////////////////////////////////////////////////////////////
    // TV_VALUE: linked value
    //
    public class TV_VALUE : IDisposable
    {
        bool disposed = false;
        public bool dbg = false;

        public uint vid;
        /// <summary>
        /// Format 0 marks a linked entry whose data is V_L_list. Any other value means value points
        /// to data of that format.
        /// </summary>
        public int format;		// TDM_DATA_TYPE
        /// <summary>
        /// For a linked entry, set_link_TV_VALUE requires this to equal the child count.
        /// </summary>
        public int size;
        public IntPtr value;
        public TV_VALUE_LIST V_L_list;

        public TV_VALUE() { }
        ~TV_VALUE() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        // relese all using memory
        public void clear()
        {
            if (value != System.IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(value);
                value = System.IntPtr.Zero;
            }
            // V_L_list.clear frees the value pointers of its direct entries, and then the
            // reference is dropped.
            if (V_L_list != null) { V_L_list.clear(); }
            V_L_list = null;

            // Resetting format to 0 leaves a cleared entry in the linked state, so
            // add_link_TV_VALUE accepts it.
            vid = 0;
            format = 0;
            size = 0;
        }

        // add link to V_L_list(V_VALUE list)
        // fail return -1
        public int add_link_TV_VALUE(TV_VALUE val_info)
        {
            // Only linked entries take children. A new TV_VALUE qualifies because format defaults
            // to 0.
            if (format != 0) return -1;
            if (val_info == null) return -1;
            // check list has, if not creat list
            if (V_L_list == null) V_L_list = new TV_VALUE_LIST();
            // With no children yet, the array starts at length 0 so that Resize grows it to
            // exactly one slot.
            if (V_L_list.count == 0) V_L_list.list = new TV_VALUE[0];
            Array.Resize(ref V_L_list.list, V_L_list.count + 1);
            V_L_list.list[V_L_list.count] = new TV_VALUE();
            // count rises only after copy succeeds. On failure the whole child list is cleared and
            // dropped, including earlier children. For example, a failing third add leaves
            // V_L_list null and returns -1, while a successful one returns 3.
            int ret = copy(ref V_L_list.list[V_L_list.count], val_info);
            if (ret < 0)
            {
                V_L_list.clear();
                V_L_list = null;
                return -1;
            }
            else
            {
                V_L_list.count++;
                return V_L_list.count;
            }
        }

        // set link to V_L_list(V_VALUE list)
        // fail return -1
        public int set_link_TV_VALUE(TV_VALUE_LIST list)
        {
            if (format != 0) return -1;
            // For example, an entry with size 3 accepts only a three-entry list.
            if (size != list.count) return -1;
            if (V_L_list != null) { V_L_list.clear(); }
            else { V_L_list = new TV_VALUE_LIST(); }
            // Replaces the children with a deep copy of list. If the copy fails, V_L_list ends up
            // null.
            int ret = TV_VALUE_LIST.copy(ref V_L_list, list);
            if (ret < 0) { V_L_list.clear(); V_L_list = null; }
            return 0;
        }

        // duplicate TV_VALUE as hard copy
        // dst's old info will cleared
        public static int copy(ref TV_VALUE dst, TV_VALUE src)
        {
            // Returns -1 for null src. The ref parameter lets a null dst be replaced by a new
            // object, while a non-null dst is cleared and reused.
            if (src == null) return -1;
            if (dst != null) dst.clear();
            else dst = new TV_VALUE();
            dst.vid = src.vid;
            dst.format = src.format;
            dst.size = src.size;
            int ret = 0;
            // The branch follows the format just copied from src.
            if(dst.format != 0)
            {   // if simple format
                // The simple-format case takes the pointer PtrToFormatData returns for src.value.
                dst.value = CYVADOR.class_data_lib.PtrToFormatData(src.value, src.format, src.size, 0x15CB);
            }
            else
            {   // if linked format
                // A linked src without children leaves dst.V_L_list null and returns 0.
                if(src.V_L_list != null)
                {
                    dst.V_L_list = new TV_VALUE_LIST();
                    // TV_VALUE_LIST.copy calls back into this method for each child, so nested
                    // lists of any depth are duplicated.
                    ret = TV_VALUE_LIST.copy(ref dst.V_L_list, src.V_L_list);
                }
            }
            // On failure dst is cleared, so it keeps nothing partial before the negative result is
            // returned.
            if (ret < 0) dst.clear();
            return ret;
        }
    }

    /////////////////////////////////////////////////////////////////////////////
    // TV_VALUE_LIST: list of TV_VALUE
    //
    public class TV_VALUE_LIST : IDisposable
    {
        bool disposed = false;
        public int count;
        public TV_VALUE[] list;

        public TV_VALUE_LIST() { }
        ~TV_VALUE_LIST() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        // delete all value
        public void clear()
        {
            // With count 0 nothing happens and the existing array is kept.
            if(count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    if (list[i].value != System.IntPtr.Zero)
                    {
                        PRILAVEL_Malloc.FreeMemory(list[i].value);
                        list[i].value = System.IntPtr.Zero;
                    }
                }
                // The array is dropped after the value pointers of the first count entries are
                // freed.
                list = null;
                count = 0;
            }
        }

        // add new TV_VALUE
        public int add(TV_VALUE vinfo)
        {
            if(count == 0) list = new TV_VALUE[0];
            Array.Resize(ref list, count + 1);   // extent list size
            list[count] = new TV_VALUE();
            int ret = TV_VALUE.copy(ref list[count], vinfo);
            if (ret < 0)
            {
                clear();
            }
            else
            {   // success
                count++;
            }
            return ret;
        }

        // duplicate TV_VALUE_LIST as hard copy
        // dst's old info will cleared
        public static int copy(ref TV_VALUE_LIST dst, TV_VALUE_LIST src)
        {
            if (src == null) return -1;
            if (dst == null) dst = new TV_VALUE_LIST();
            else dst.clear();
            // dst gets exactly src.count slots, and dst.count advances per copied entry, so on a
            // break dst.clear frees only the entries copied so far.
            dst.list = new TV_VALUE[src.count];
            int ret = 0;
            for(int i=0; i<src.count; i++)
            {
                // A null source entry stops the copy with -1. For example, with 3 entries where
                // the second is null, dst.count reaches 1 and then the list is cleared.
                if(src.list[i] == null) { ret = -1; break; }
                dst.list[i] = new TV_VALUE();
                ret = TV_VALUE.copy(ref dst.list[i], src.list[i]);
                if (ret < 0) {ret = -1; break;}
                dst.count++;
            }
            if (ret < 0) dst.clear();
            return ret;
        }
    }
    

    /////////////////////////////////////////////////////////////////////////////
    // TSV_NAME: StaticVariable-ID and StaticVariable name
    //			
    public class TSV_NAME_LIST : IDisposable
    {
        bool disposed = false;
        public int count;
        public TSV_NAME[] name_list;

        public TSV_NAME_LIST() { }
        ~TSV_NAME_LIST() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        // delete all value
        public void clear()
        {
            // Resets each entry's fields to 0 and "" but keeps the array; the next add replaces
            // it.
            for (int i = 0; i < count; i++)
            {
                name_list[i].svid = 0;
                name_list[i].name = "";
                name_list[i].units = "";
            }
            count = 0;
        }

        // add data, return < 0 fail
        public int add(string name, string units)
        {
            // Null units are stored as an empty string. A null name is kept as given.
            if (units == null) units = "";
            if (count == 0) name_list = new TSV_NAME[0];
            Array.Resize(ref name_list, count + 1);
            if (name_list[count] == null) name_list[count] = new TSV_NAME();
            // svid is not set here and stays 0 until set_id is called. The method returns the new
            // count.
            name_list[count].name = name;
            name_list[count].units = units;
            count++;
            return count;
        }

        // add data, return < 0 fail
        public int add(TSV_NAME info)
        {
            // Only name and units are carried over; info.svid is not.
            if (info == null) return -1;
            return add(info.name, info.units);
        }
    }

    /////////////////////////////////////////////////////////////////////////////
    // TSV_NAME: StaticVariable-ID and StaticVariable name and physical units
    //			
    public class TSV_NAME : IDisposable
    {
        bool disposed = false;
        public uint svid = 0;   //tSV index
        public string name = "";
        public string units = "";

        public TSV_NAME() { }
        /// <summary>
        /// set stores both strings as given, null included, unlike TSV_NAME_LIST.add, which
        /// replaces null units with "".
        /// </summary>
        public TSV_NAME(string name, string units) { set(name, units); }
        ~TSV_NAME() { Dispose(); }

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
            svid = 0;
            // The chained assignment sets both strings to "".
            name = units = "";
        }

        public void set_id(uint vid)
        {
            svid = vid;
        }
        public void set(string name, string units)
        {
            this.name = name;
            this.units = units;
        }
    }

    /////////////////////////////////////////////////////////////////////////////
    // TEC_NAME: environmental value attribute
    //			
    public class TEC_NAME_LIST : IDisposable
    {
        bool disposed = false;
        public int count;
        public TEC_NAME[] name_list;

        public TEC_NAME_LIST() { }
        ~TEC_NAME_LIST() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        // delete all value
        public void clear()
        {
            // Each entry's own clear runs, the array is kept, and count drops to 0.
            for (int i = 0; i < count; i++)
            {
                name_list[i].clear();
            }
            count = 0;
        }

        // add new, return list count, fail < 0
        public int add(TEC_NAME info)
        {
            // After a clear the old array is replaced, and with it the earlier entries.
            if (count == 0)
            {
                name_list = new TEC_NAME[0];
            }
            Array.Resize(ref name_list, count + 1);
            name_list[count] = new TEC_NAME();
            name_list[count].ecid = info.ecid;
            name_list[count].set_name_info(info.name, info.format, info.asize, info.ecmin, info.ecmax, info.nominal, info.units);
            count++;
            return count;
        }
    }
}
