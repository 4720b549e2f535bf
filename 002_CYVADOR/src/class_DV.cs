/*
 * Keeps a fixed-capacity table of TV_INFO records, one per id, in slots handed out from a free
 * list, and maps ids and names to slots through a hash table shared by every instance. allocate_id
 * or alloc_and_set takes the head slot, registers it in hash_tab and creates the record; most
 * other methods find the record by id through get_TV_INFO and then read or change its fields. The
 * typed value getters and setters and the nominal, min and max getters are forwarded to class_V by
 * id and do not read this table. Allocation, whole-record copies and the nominal, min and max
 * conversions run inside class_V's mutex. No method gives a single slot back to the free list;
 * only delete_all_id, also called by Dispose, resets the table.
 */
using System;
using CYVADOR;

namespace CYVADOR
{
  public class class_DV : IDisposable
  {
    public static int v_change = 0;

    /// <summary>
    /// Static, so the slot-to-id and slot-to-name entries of every class_DV instance live in this
    /// one table.
    /// </summary>
    public static class_hash_bin hash_tab = new class_hash_bin();

    public int max_count;    // max count of ids.
    /// <summary>
    /// Slot x holds the record for the id that hash_tab maps to x; empty slots are null.
    /// </summary>
    public TV_INFO[] v_info_tab;

    /// <summary>
    /// Head of the free-slot chain in index_id_list; it becomes -1 once the last slot is taken,
    /// which free_count guards against.
    /// </summary>
    int top_ptr;
    int bottom_ptr;
    int free_count;
    /// <summary>
    /// Slots are taken in the order 0, 1, 2, … and never released one by one, so occupied slots are
    /// exactly 0 to id_count-1, which the list and delete_all_id loops rely on.
    /// </summary>
    public int id_count;
    /// <summary>
    /// Free-list links: entry i holds the next free slot after i, or -1 at the end of the chain.
    /// </summary>
    public int[] index_id_list;
    /// <summary>
    /// Id stored per slot, so delete_all_id can remove hash entries without going through the
    /// records.
    /// </summary>
    public UInt32[] vid_list;

    private bool disposed = false;

    public class_DV(int max_id)
    {
      max_count = max_id;
      vid_list = new UInt32[max_id];
      v_info_tab = new TV_INFO[max_id];

      // The link array is sized by max_count (equal to max_id here), so the chain covers every
      // slot.
      index_id_list = new int[max_count];

      // create free link.
      for (int i = 0; i < max_count - 1; i++)
      {
        // Links each slot to the next; for max_id 4 this gives the chain 0→1→2→3, and the next
        // line ends it with -1. max_id must be at least 1, or the store at max_count - 1 is out of
        // range.
        index_id_list[i] = i + 1;
      }
      index_id_list[max_count - 1] = -1;

      // The first allocation takes slot 0.
      top_ptr = 0;
      bottom_ptr = max_count - 1;

      id_count = 0;
      free_count = max_count;
    }

    ~class_DV()
    {
      // hash_tab is shared by every class_DV, so the finalizer leaves it alone; each TV_INFO
      // frees its own memory in its finalizer.
    }

    /// <summary>
    /// Clears every record and then terminates hash_tab; since hash_tab is static, that ends the
    /// table for all instances, not only this one. The disposed flag makes a second call do
    /// nothing.
    /// </summary>
    public void Dispose()
    {
      if (!this.disposed)
      {
	// Runs before terminate_hash_tab because delete_all_id still looks ids up and removes entries
	// through hash_tab.
	delete_all_id();
        hash_tab.terminate_hash_tab();

        GC.SuppressFinalize(this);

        this.disposed = true;
      }
    }

    //
    //	get_id_count.
    //
    public int get_id_count()
    {
      return id_count;
    }

    //
    //	get_x.
    //
    public int get_x(UInt32 id)
    {
      // Filled by get_id_x only when the id is found; otherwise -1 is returned instead.
      int x = 0;

      if (hash_tab.get_id_x(id, ref x))
      {
        return x;
      }
      else return (-1);
    }

    //
    //	get_TV_INFO.
    //
    public TV_INFO get_TV_INFO(UInt32 id)
    {
      //	find.
      int x = 0;
      if (!hash_tab.get_id_x(id, ref x)) return (null);

      //	get TV_INFO.
      return (v_info_tab[x]);
    }

    //
    //	get_TV_INFO with format.
    //
    public TV_INFO get_TV_INFO(UInt32 id, int fmt)
    {
      int x = 0;
      if (!hash_tab.get_id_x(id, ref x)) return (null);

      // An id that exists but has a different format gives the same null as an unknown id, so
      // callers cannot tell the two apart.
      if (v_info_tab[x].format != fmt) return (null);

      return (v_info_tab[x]);
    }

    //
    //	clear.
    //
    public void clear(UInt32 id)
    {
      TV_INFO v_info = this.get_TV_INFO (id);

      if (v_info != null)
      {
        v_info.clear();
      }
    }

    /// <summary>
    /// Clears the given record directly, without an id lookup; null is ignored.
    /// </summary>
    public void clear(TV_INFO v_info)
    {
      if (v_info == null) return;
      v_info.clear();
    }

    //
    //	allocate.
    //
    public int allocate_id(UInt32 id)
    {
      // A full table returns -1 before the mutex is taken and before top_ptr, which is -1 at that
      // point, is used.
      if (free_count == 0) return (-1);

      class_V.get_mutex();

      // Takes the head of the free list; it is only unlinked below, after the hash table accepts
      // the id.
      int x = top_ptr;

      // hash-tab.
      if (hash_tab.put_x_id(x, id))
      {
        // Advances the head to the next free slot; for a fresh table of 4, taking slot 0 moves
        // top_ptr to 1.
        top_ptr = index_id_list[x];
        free_count--;
        id_count++;

        v_info_tab[x] = new TV_INFO(id);
        // The category is stored both on the record and in class_V, so class_V's lookups by id see
        // it without this table.
        v_info_tab[x].categ = (int)class_V.V_CATEG.VAR;
        vid_list[x] = id;

        // for acceleration.
        class_V.put_v_categ(id, (int)class_V.V_CATEG.VAR);
      }
      else
      {
        // When hash_tab refuses the pair, no counter or link has changed and the slot stays at the
        // head for the next call.
        x = -1;
      }

      class_V.rls_mutex();

      return (x);
    }

    // allocate_and_set.
    public int alloc_and_set(UInt32 id, TV_INFO src_info)
    {
      // Same slot handling as allocate_id; only the way the record is filled differs.
      if (free_count == 0) return (-1);

      class_V.get_mutex();

      int x = top_ptr;

      // hash-tab.
      if (hash_tab.put_x_id(x, id))
      {
        top_ptr = index_id_list[x];
        free_count--;
        id_count++;

        v_info_tab[x] = new TV_INFO(id);
        // Copies every field from src_info into the new record.
        TV_INFO.copy(ref v_info_tab[x], src_info);
        // Forces the record's vid to the allocated id, whatever the copy brought over from
        // src_info.
        v_info_tab[x].vid = id;
        vid_list[x] = id;

        // for acceleration.
        class_V.put_v_categ(id, (int)class_V.V_CATEG.VAR);
	// The fields and name are read from src_info, so src_info must not be null. Registering the
	// name is what lets get_id_by_name find this id later.
	hash_tab.put_x_name (x, src_info.name);
      }
      else
      {
        x = -1;
      }

      class_V.rls_mutex();

      return (x);
    }

    //
    //	set.
    //
    public int set(UInt32 id, TV_INFO src_info)
    {
      // The lookup and copy run inside the mutex so the record is not changed halfway through by
      // another locked call.
      class_V.get_mutex();

      int rt;
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null)
      {
        rt = (-1);
      }
      else
      {
        rt = TV_INFO.copy(ref v_info, src_info);
        // The record is marked valid only when the copy reports 0; on a failed copy the flag is
        // left as it was.
        if (rt == 0) v_info.valid = true;
      }

      class_V.rls_mutex();

      return (rt);
    }

    //
    //	get.
    //
    public int get(UInt32 id, ref TV_INFO dst_info)
    {
      // dst_info is cleared before the lookup, so it comes back empty when the id is unknown; it
      // must not be null.
      dst_info.clear();

      class_V.get_mutex();

      int rt;
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null)
      {
        rt = (-1);
      }
      else
      {
        rt = TV_INFO.copy(ref dst_info, v_info);
      }

      class_V.rls_mutex();

      return (rt);
    }

    //
    //	get_id_by_name.
    //
    public int get_id_by_name(string vname, ref UInt32 id)
    {
      int x = 0;

      // Only names registered in hash_tab, as alloc_and_set does, are found here.
      if (hash_tab.get_name_x(vname, ref x))
      {
        // The slot from the hash table gives the record, whose vid is handed back through the ref
        // parameter.
        id = v_info_tab[x].vid;
        return (0);
      }
      else return (-1);
    }

    //
    //	set_name.
    //
    public int set_name(UInt32 id, string name)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      // Only the record field changes; the name is not registered in hash_tab, so get_id_by_name
      // does not find it through this call.
      v_info.name = name;

      return (0);
    }

    //
    //	get_name.
    //
    public string get_name(UInt32 id)
    {
      // Read through class_V by id, not from this table's record.
      return (class_V.get_name(id));
    }

    public string get_name(UInt32 id, ref string name)
    {
      // Returns the same string it stores in the ref parameter.
      name = get_name(id);

      return name;
    }

    //
    //	set_format.
    //
    public int set_format(UInt32 id, int fmt)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      // The new format affects later set_nominal, set_min_value and set_max_value conversions and
      // the get_TV_INFO format match.
      v_info.format = fmt;

      return (0);
    }

    //
    //	get_format.
    //
    public int get_format(UInt32 id)
    {
      return (class_V.get_format(id));
    }
    
    //
    //	set_size.
    //
    public int set_size(UInt32 id, int sz)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      // Sets asize directly; resize_V_array is the method that goes through class_V_ope.
      v_info.asize = sz;

      return (0);
    }

    //
    //	get_size.
    //
    public int get_size(UInt32 id)
    {
      return (class_V.get_size(id));
    }

    //
    //  set_units.
    //
    public int set_units(UInt32 id, string units)
    {
      TV_INFO v_info = this.get_TV_INFO(id);
      if (v_info == null) return (-1);

      v_info.units = units;

      return (0);
    }

    //
    //  get_units.
    //
    public string get_units(UInt32 id)
    {
      return (class_V.get_units(id));
    }

    public string get_units(UInt32 id, ref string units)
    {
      // Stores the units in the ref parameter and also returns them.
      units = class_V.get_units(id);

      return units;
    }

    //
    //	set_value.
    //
    public int set_value(UInt32 id, IntPtr value)
    {
      Int32 rt;
      // Value setters do not touch this table; class_V resolves the id itself.
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, string value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, bool value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, SByte value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, Byte value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, Int16 value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, UInt16 value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, Int32 value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, UInt32 value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, Int64 value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, ulong value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, Single value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    public int set_value(UInt32 id, double value)
    {
      Int32 rt;
      rt = class_V.set_value(id, value);

      return (rt);
    }

    /// <summary>
    /// Array and buffer forms pass the element count on unchanged.
    /// </summary>
    public int set_value(UInt32 id, IntPtr value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, string value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, bool[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, SByte[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, byte[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, Int16[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, UInt16[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, Int32[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, UInt32[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, Int64[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, ulong[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, Single[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, double[] value, int size)
    {
      return class_V.set_value(id, value, size);
    }

    public int set_value(UInt32 id, int pos, IntPtr value)
    {
      return class_V.set_value(id, pos, value);
    }

    public int set_value(UInt32 id, int pos, string value)
    {
      // This overload takes pos before the value but passes it after, matching the class_V
      // argument order used by the other positional setters.
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, bool value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, SByte value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, Byte value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, Int16 value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, UInt16 value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, Int32 value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, UInt32 value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, Int64 value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, ulong value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, Single value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    public int set_value(UInt32 id, double value, int pos)
    {
      return class_V.set_value(id, value, pos);
    }

    //
    //	get_value.
    //
    public int get_value(UInt32 id, ref IntPtr value)
    {
      Int32 rt;
      // Value getters likewise read through class_V by id.
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref string value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref bool value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref SByte value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref Byte value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref Int16 value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref UInt16 value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref Int32 value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref UInt32 value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref Int64 value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref ulong value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref Single value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    public int get_value(UInt32 id, ref double value)
    {
      Int32 rt;
      rt = class_V.get_value(id, ref value);

      return (rt);
    }

    /// <summary>
    /// Fills the caller's buffer of size elements through class_V.
    /// </summary>
    public int get_value(UInt32 id, IntPtr value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, string value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, bool[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, SByte[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, byte[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, Int16[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, UInt16[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, Int32[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, UInt32[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, Int64[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, ulong[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, Single[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, double[] value, int size)
    {
      return class_V.get_value(id, value, size);
    }

    public int get_value(UInt32 id, int pos, IntPtr value)
    {
      return class_V.get_value(id, pos, value);
    }

    public int get_value(UInt32 id, ref bool value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref SByte value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref Byte value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref Int16 value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref UInt16 value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref Int32 value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref UInt32 value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref Int64 value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref ulong value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref Single value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    public int get_value(UInt32 id, ref double value, int pos)
    {
      return class_V.get_value(id, ref value, pos);
    }

    //
    //	set_nominal.
    //
    public int set_nominal(UInt32 id, IntPtr value)
    {
      int rt = 0;

      class_V.get_mutex();

      TV_INFO v_info = this.get_TV_INFO (id);
      // Both an unknown id and a null pointer return -1 with the nominal left unchanged.
      if (v_info == null || value == IntPtr.Zero)
      {
        rt = (-1);
      }
      else
      {
        // Reads one element from native memory and converts it to the record's current format, so
        // set_format must come first when the format changes.
        v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5512);
      }

      class_V.rls_mutex();

      return (rt);
    }

    //
    //	get_nominal.
    //
    public int get_nominal(UInt32 id, ref IntPtr value)
    {
      Int32 rt;
      // The read goes through class_V, not through the record updated by set_nominal.
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref string value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref bool value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref SByte value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref Byte value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref Int16 value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref UInt16 value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref Int32 value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref UInt32 value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref Int64 value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref ulong value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref Single value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    public int get_nominal(UInt32 id, ref double value)
    {
      Int32 rt;
      rt = class_V.get_nominal(id, ref value);

      return (rt);
    }

    //
    //	set_min_value.
    //
    public int set_min_value(UInt32 id, IntPtr value)
    {
      int rt = 0;

      class_V.get_mutex();

      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null || value == IntPtr.Zero)
      {
        rt = (-1);
      }
      else
      {
        // Same conversion as set_nominal, stored as the record's minimum.
        v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5513);
      }

      class_V.rls_mutex();

      return (rt);
    }

    //
    //	get_min.
    //
    public int get_min(UInt32 id, ref IntPtr value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref string value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref bool value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref SByte value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref Byte value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref Int16 value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref UInt16 value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref Int32 value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref UInt32 value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref Int64 value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref ulong value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref Single value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    public int get_min(UInt32 id, ref double value)
    {
      Int32 rt;
      rt = class_V.get_min(id, ref value);

      return (rt);
    }

    //
    //	set_max_value.
    //
    public int set_max_value(UInt32 id, IntPtr value)
    {
      int rt = 0;

      class_V.get_mutex();

      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null || value == IntPtr.Zero)
      {
        rt = (-1);
      }
      else
      {
        // Same conversion as set_nominal, stored as the record's maximum.
        v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5514);
      }

      class_V.rls_mutex();

      return (rt);
    }

    //
    //	get_max.
    //
    public int get_max(UInt32 id, ref IntPtr value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref string value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref bool value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref SByte value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref Byte value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref Int16 value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref UInt16 value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref Int32 value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref UInt32 value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref Int64 value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref ulong value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref Single value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    public int get_max(UInt32 id, ref double value)
    {
      Int32 rt;
      rt = class_V.get_max(id, ref value);

      return (rt);
    }

    //
    //	get_size_min_max.
    //
    public int get_size_min_max(UInt32 id, ref int min_size, ref int max_size)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      // Both limits come from the record as stored; nothing in this class writes them.
      min_size = v_info.min_asize;
      max_size = v_info.max_asize;

      return (0);
    }

    //
    //	check_val.
    //
    public int check_val(UInt32 id, IntPtr val)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      // Returns -1 for an unknown id; otherwise the result of class_V_ope's range check.
      return (class_V_ope.check_val_min_max(v_info, val));
    }

    //
    //	get_id_list.
    //
    public int get_id_list(UInt32[] list_buff, int max_buff)
    {
      int i;

      for (i = 0; i < id_count; i++)
      {
        // Stops at the caller's buffer size: with id_count 5 and max_buff 3, slots 0 to 2 are
        // copied and 3 is returned.
        if (i >= max_buff)
        {
          break;
        }

        // Reads slot i directly, which holds a record for every i below id_count because slots are
        // taken in order from 0.
        list_buff[i] = v_info_tab[i].vid;
      }

      return (i);
    }

    /// <summary>
    /// Same walk as get_id_list, also filling name_buff; both buffers must hold at least max_buff
    /// entries.
    /// </summary>
    public int get_id_name_list(UInt32[] list_buff, string[] name_buff, int max_buff)
    {
      int i;

      for (i = 0; i < id_count; i++)
      {
        if (i >= max_buff)
        {
          break;
        }

        list_buff[i] = v_info_tab[i].vid;
        name_buff[i] = v_info_tab[i].name;
      }

      return (i);
    }

    //
    //	resize_V_array.
    //
    public int resize_V_array(UInt32 id, int new_asize)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null) return (-1);

      return (class_V_ope.resize_V_array(v_info, new_asize));
    }

    //
    //	resize_V_Linklist
    //
    public int resize_V_Linklist(UInt32 id, int new_size)
    {
      TV_INFO v_top = this.get_TV_INFO (id);
      if (v_top == null) return (-1);

      // Only records whose format is 0 can be resized here; any other format returns -1.
      if (v_top.format != 0) return (-1);

      return (class_V_ope.resize_V_Linklist(v_top, new_size));
    }

    //
    //	add_V_Linklist.
    //
    public int add_V_Linklist(UInt32 id, UInt32 link_id)
    {
      // An unknown id gives a null v_top, which is passed on to class_V_ope as is.
      TV_INFO v_top = this.get_TV_INFO (id);

      return (class_V_ope.add_V_Linklist(v_top, link_id));
    }

    //
    //	set_V_Linklist.
    //
    public int set_V_Linklist(UInt32 id, UInt32 link_id, int pos)
    {
      // As in add_V_Linklist, a null v_top is passed on unchanged.
      TV_INFO v_top = this.get_TV_INFO (id);

      return (class_V_ope.set_V_Linklist(v_top, link_id, pos));
    }

    //
    //	set_V_Linklist_all.
    //
    public int set_V_Linklist_all(UInt32 id, UInt32[] vid_list, int size)
    {
      // The vid_list parameter hides the field of the same name, so this check and the call below
      // use the caller's array.
      if (vid_list == null) return (-1);

      TV_INFO v_top = this.get_TV_INFO (id);

      return (class_V_ope.set_V_Linklist_all(v_top, vid_list, size));
    }

    //
    //	delete_all_id.
    //
    public void delete_all_id()
    {
      int i;

      for (i = 0; i < id_count; i++)
      {
	// The record is cleared first because delete finds it through hash_tab, which no longer knows
	// the id after the next step.
	delete (vid_list[i]);

	// delete hash.
        hash_tab.hash_tab_delete(i, vid_list[i]);
	// Dropping the record reference leaves the slot empty for reuse once the free list is rebuilt
	// below.
	v_info_tab[i] = null;
      }

      // Every slot is free again, so the chain is rebuilt exactly as in the constructor and
      // allocation restarts at slot 0.
      id_count = 0;

      // rebuild free link.
      for (i = 0; i < max_count - 1; i++)
      {
        index_id_list[i] = i + 1;
      }
      index_id_list[max_count - 1] = -1;

      top_ptr = 0;
      bottom_ptr = max_count - 1;
      free_count = max_count;

      return;
    }

    //
    //	delete.
    //
    public void delete(UInt32 id)
    {
      TV_INFO v_info = this.get_TV_INFO (id);

      if (v_info != null)
      {
        // Only the record's contents are cleared; the slot, its hash entry and id_count stay, so
        // the id still resolves afterwards.
        v_info.clear();
      }
    }

    //
    //	set_limit_info.
    //
    public int set_limit_info(UInt32 id, TLIMIT_INFO info)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null)
      {
	return (-1);
      }

      // An existing limit is cleared before the format check, so a rejected call still leaves the
      // old limit cleared.
      if (v_info.limit != null)
      {
	v_info.limit.clear();
      }

      // ASCII, string-array, bool-array and link-list records cannot hold a limit and return -1.
      if
      (
	v_info.format == (int)class_V.V_FORMAT.FMT_ASCII
	||
	v_info.format == (int)class_V.V_FORMAT.FMT_ARRAY_STRING
        ||
        v_info.format == (int)class_V.V_FORMAT.FMT_ARRAY_BOOL
        ||
        v_info.format == (int)class_V.V_FORMAT.FMT_V_LINK_LIST
      )
      {
	return (-1);
      }

      TLIMIT_INFO.copy (ref v_info.limit, info);

      return 0;
    }

    //
    //	get_limit_info.
    //
    public int get_limit_info(UInt32 id, ref TLIMIT_INFO info)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info == null)
      {
	return (-1);
      }

      // A record with no limit, including one removed by del_limit_info, returns -1 and leaves
      // info unchanged.
      if (v_info.limit == null)
      {
	return (-1);
      }
      
      TLIMIT_INFO.copy (ref info, v_info.limit);

      return (0);
    }

    //
    //	del_limit_info.
    //
    public int del_limit_info(UInt32 id)
    {
      TV_INFO v_info = this.get_TV_INFO (id);
      if (v_info != null)
      {
        if (v_info.limit != null)
        {
          v_info.limit.clear();
          // Setting the reference to null is what makes get_limit_info report -1 afterwards.
          v_info.limit = null;
        }
      }

      // Returns 0 even when the id is unknown or no limit was set.
      return (0);
    }
  }
}
