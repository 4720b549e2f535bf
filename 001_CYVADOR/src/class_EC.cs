/*
 * Keeps a fixed-capacity table of TV_INFO records, one per id, and lets callers reach them by id
 * or by name. Slots come from a singly linked free chain, index_id_list with top_ptr as its head,
 * and the static hash_tab maps each id, and optionally a name, to its slot. Lookups by id go
 * through hash_tab.get_id_x before v_info_tab is indexed. Allocation, set, get and the nominal,
 * minimum and maximum setters hold class_V's mutex, while most value, nominal, min, max and limit
 * readers forward to class_V. delete_all_id, also run by Dispose, clears every record and rebuilds
 * the chain.
 */
using System;

namespace CYVADOR
{
	public partial class class_EC : IDisposable
	{
		/// <summary>
		/// Set once Dispose has done its work, so later calls return at once.
		/// </summary>
		private bool disposed = false;
		/// <summary>
		/// Capacity fixed by the constructor; it sizes vid_list, v_info_tab and index_id_list
		/// alike.
		/// </summary>
		public int max_count = 0;
		/// <summary>
		/// Indexed by slot number, the value hash_tab returns for an id, not by the id itself.
		/// </summary>
		public class_EC.TV_INFO[] v_info_tab;
		/// <summary>
		/// Head of the free chain: the slot the next allocate_id or alloc_and_set hands out, or -1
		/// once the chain is used up.
		/// </summary>
		private int top_ptr;
		private int bottom_ptr;
		/// <summary>
		/// Slots still free; both allocators return -1 without touching the chain when this is 0.
		/// </summary>
		private int free_count;
		/// <summary>
		/// Number of allocated slots; the list readers and delete_all_id use it as the bound of
		/// slots 0 to id_count - 1.
		/// </summary>
		public int id_count;
		/// <summary>
		/// For a free slot, the index of the next free slot; -1 ends the chain.
		/// </summary>
		public int[] index_id_list;
		/// <summary>
		/// Id held by each slot, so delete_all_id can walk slots and still know which id to remove
		/// from hash_tab.
		/// </summary>
		public uint[] vid_list;
		public static int v_change = 0;
		/// <summary>
		/// Static, so every class_EC instance reads and writes the same id and name mapping.
		/// </summary>
		public static class_hash_bin hash_tab = new class_hash_bin();

		/// <summary>
		/// Builds the chain 0 → 1 → … → max_id - 1 → -1; for max_id 3 that is index_id_list [1, 2,
		/// -1] with top_ptr 0 and free_count 3. max_id must be at least 1: with 0 the write at
		/// index max_count - 1 is index -1 and throws IndexOutOfRangeException.
		/// </summary>
		public class_EC(int max_id)
		{
			this.max_count = max_id;
			this.vid_list = new uint[max_id];
			this.v_info_tab = new class_EC.TV_INFO[max_id];
			this.index_id_list = new int[this.max_count];
			for (int i = 0; i < this.max_count - 1; i++)
			{
				this.index_id_list[i] = i + 1;
			}
			this.index_id_list[this.max_count - 1] = -1;
			this.top_ptr = 0;
			this.bottom_ptr = this.max_count - 1;
			this.id_count = 0;
			this.free_count = this.max_count;
		}

		/// <summary>
		/// Finalizer path; Dispose suppresses it once it has run, so the cleanup happens once.
		/// </summary>
		~class_EC()
		{
			this.Dispose();
		}

		public void Dispose()
		{
			if (!this.disposed)
			{
				this.delete_all_id();
				// Because hash_tab is static, this terminates the table that all instances share.
				class_EC.hash_tab.terminate_hash_tab();
				GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}

		public int get_id_count()
		{
			return this.id_count;
		}

		/// <summary>
		/// Returns the slot bound to id, or -1 when hash_tab has no entry for it.
		/// </summary>
		public int get_x(uint id)
		{
			int x = 0;
			if (class_EC.hash_tab.get_id_x(id, ref x))
			{
				return x;
			}
			return -1;
		}

		public class_EC.TV_INFO get_TV_INFO(uint id)
		{
			int x = 0;
			if (!class_EC.hash_tab.get_id_x(id, ref x))
			{
				return null;
			}
			return this.v_info_tab[x];
		}

		/// <summary>
		/// Returns null both for an unknown id and for a known id whose record format differs from
		/// fmt.
		/// </summary>
		public class_EC.TV_INFO get_TV_INFO(uint id, int fmt)
		{
			int x = 0;
			if (!class_EC.hash_tab.get_id_x(id, ref x))
			{
				return null;
			}
			if (this.v_info_tab[x].format != fmt)
			{
				return null;
			}
			return this.v_info_tab[x];
		}

		/// <summary>
		/// Clears the record's contents only; the slot and the hash_tab entry stay, so the id still
		/// resolves.
		/// </summary>
		public void clear(uint id)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info != null)
			{
				v_info.clear();
			}
		}

		public void clear(class_EC.TV_INFO v_info)
		{
			if (v_info == null)
			{
				return;
			}
			v_info.clear();
		}

		/// <summary>
		/// Returns the slot number given to id, or -1 when no slot is free or hash_tab will not
		/// take the pair; free_count is tested before the mutex is taken.
		/// </summary>
		public int allocate_id(uint id)
		{
			if (this.free_count == 0)
			{
				return -1;
			}
			class_V.get_mutex();
			int x = this.top_ptr;
			// The slot is claimed only after hash_tab accepts the slot–id pair; on refusal top_ptr
			// and the counters stay as they were, so the same slot is offered next time.
			if (class_EC.hash_tab.put_x_id(x, id))
			{
				// Trace with chain [1, 2, -1]: the first call takes slot 0 and moves top_ptr to 1,
				// the third takes slot 2 and leaves top_ptr -1 with free_count 0, so a fourth call
				// returns -1 at the free_count test.
				this.top_ptr = this.index_id_list[x];
				this.free_count--;
				this.id_count++;
				this.v_info_tab[x] = new class_EC.TV_INFO(id);
				this.v_info_tab[x].categ = TV_INFO.CATEG_EC;
				this.vid_list[x] = id;
				// The category is recorded in class_V as well as on the record.
				class_V.put_v_categ(id, TV_INFO.CATEG_EC);
			}
			else
			{
				x = -1;
			}
			class_V.rls_mutex();
			return x;
		}

		/// <summary>
		/// Like allocate_id, but also registers src_info.name in hash_tab so get_id_by_name can
		/// find the slot; apart from that name nothing is read from src_info, so it must not be
		/// null, and the new record's categ and name fields are left as TV_INFO(id) sets them.
		/// </summary>
		public int alloc_and_set(uint id, class_EC.TV_INFO src_info)
		{
			if (this.free_count == 0)
			{
				return -1;
			}
			class_V.get_mutex();
			int x = this.top_ptr;
			if (class_EC.hash_tab.put_x_id(x, id))
			{
				this.top_ptr = this.index_id_list[x];
				this.free_count--;
				this.id_count++;
				this.v_info_tab[x] = new class_EC.TV_INFO(id);
				this.vid_list[x] = id;
				class_V.put_v_categ(id, TV_INFO.CATEG_EC);
				class_EC.hash_tab.put_x_name(x, src_info.name);
			}
			else
			{
				x = -1;
			}
			class_V.rls_mutex();
			return x;
		}

		/// <summary>
		/// Copies src_info into the record already allocated for id, under the mutex; returns -1
		/// for an unknown id, otherwise the result of TV_INFO.copy, and marks the record valid only
		/// when that result is 0.
		/// </summary>
		public int set(uint id, class_EC.TV_INFO src_info)
		{
			class_V.get_mutex();
			int num;
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				num = -1;
			}
			else
			{
				num = class_EC.TV_INFO.copy(ref v_info, src_info);
				if (num == 0)
				{
					v_info.valid = true;
				}
			}
			class_V.rls_mutex();
			return num;
		}

		/// <summary>
		/// dst_info is cleared before the lookup, so for an unknown id the caller gets a cleared
		/// object and -1; dst_info itself must not be null, as clear is called on it.
		/// </summary>
		public int get(uint id, ref class_EC.TV_INFO dst_info)
		{
			dst_info.clear();
			class_V.get_mutex();
			int num;
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				num = -1;
			}
			else
			{
				num = class_EC.TV_INFO.copy(ref dst_info, v_info);
			}
			class_V.rls_mutex();
			return num;
		}

		/// <summary>
		/// Resolves only names registered in hash_tab through alloc_and_set; set_name changes the
		/// record's field but not that mapping. On success id receives the record's vid and 0 is
		/// returned.
		/// </summary>
		public int get_id_by_name(string vname, ref uint id)
		{
			int x = 0;
			if (class_EC.hash_tab.get_name_x(vname, ref x))
			{
				id = this.v_info_tab[x].vid;
				return 0;
			}
			return -1;
		}

		/// <summary>
		/// Writes the record field directly and without the mutex; -1 for an unknown id.
		/// </summary>
		public int set_name(uint id, string name)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			v_info.name = name;
			return 0;
		}

		/// <summary>
		/// The readers here ask class_V, while set_name, set_format, set_size and set_units write
		/// this table's record.
		/// </summary>
		public string get_name(uint id)
		{
			return class_V.get_name(id);
		}

		/// <summary>
		/// Fills the ref argument and returns the same string.
		/// </summary>
		public string get_name(uint id, ref string name)
		{
			name = this.get_name(id);
			return name;
		}

		public int set_format(uint id, int fmt)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			v_info.format = fmt;
			return 0;
		}

		public int get_format(uint id)
		{
			return class_V.get_format(id);
		}

		public int set_size(uint id, int sz)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			v_info.asize = sz;
			return 0;
		}

		public int get_size(uint id)
		{
			return class_V.get_size(id);
		}

		public int set_units(uint id, string units)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			v_info.units = units;
			return 0;
		}

		public string get_units(uint id)
		{
			return class_V.get_units(id);
		}

		public string get_units(uint id, ref string units)
		{
			units = class_V.get_units(id);
			return units;
		}

		/// <summary>
		/// Each set_value overload passes its arguments unchanged to class_V and returns its
		/// status; the forms are a single value, an array or pointer with a size, and a single
		/// value with a position.
		/// </summary>
		public int set_value(uint id, IntPtr value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, string value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, bool value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, sbyte value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, byte value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, short value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, ushort value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, int value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, uint value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, long value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, ulong value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, float value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, double value)
		{
			int num = class_V.set_value(id, value);
			return num;
		}

		public int set_value(uint id, IntPtr value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, string value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, bool[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, sbyte[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, byte[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, short[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, ushort[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, int[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, uint[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, long[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, ulong[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, float[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		public int set_value(uint id, double[] value, int size)
		{
			int num = class_V.set_value(id, value, size);
			return num;
		}

		/// <summary>
		/// For the IntPtr form the position comes before the value, the reverse of the typed
		/// element forms below.
		/// </summary>
		public int set_value(uint id, int pos, IntPtr value)
		{
			int num = class_V.set_value(id, pos, value);
			return num;
		}

		public int set_value(uint id, bool value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, sbyte value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, byte value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, short value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, ushort value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, int value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, uint value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, long value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, ulong value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, float value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		public int set_value(uint id, double value, int pos)
		{
			int num = class_V.set_value(id, value, pos);
			return num;
		}

		/// <summary>
		/// The get_value overloads mirror the set_value forms and also return class_V's status; the
		/// scalar forms receive their result through ref.
		/// </summary>
		public int get_value(uint id, IntPtr value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref string value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref bool value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref sbyte value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref byte value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref short value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref ushort value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref int value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref uint value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref long value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref ulong value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref float value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, ref double value)
		{
			int num = class_V.get_value(id, ref value);
			return num;
		}

		public int get_value(uint id, IntPtr value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, string value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, bool[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, sbyte[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, byte[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, short[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, ushort[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, int[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, uint[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, long[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, ulong[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, float[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		public int get_value(uint id, double[] value, int size)
		{
			int num = class_V.get_value(id, value, size);
			return num;
		}

		/// <summary>
		/// As with set_value, the IntPtr element form takes the position before the pointer.
		/// </summary>
		public int get_value(uint id, int pos, IntPtr value)
		{
			int num = class_V.get_value(id, pos, value);
			return num;
		}

		public int get_value(uint id, ref bool value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref sbyte value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref byte value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref short value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref ushort value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref int value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref uint value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref long value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref ulong value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref float value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		public int get_value(uint id, ref double value, int pos)
		{
			int num = class_V.get_value(id, ref value, pos);
			return num;
		}

		/// <summary>
		/// Under the mutex, returns -1 for an unknown id or a zero pointer; otherwise reads one
		/// element at value in the record's current format, so the format must be set first, and a
		/// later set_format does not reconvert the stored nominal.
		/// </summary>
		public int set_nominal(uint id, IntPtr value)
		{
			int num = 0;
			class_V.get_mutex();
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null || value == IntPtr.Zero)
			{
				num = -1;
			}
			else
			{
				v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5515);
			}
			class_V.rls_mutex();
			return num;
		}

		/// <summary>
		/// Reading the nominal goes through class_V, not through the record set above.
		/// </summary>
		public int get_nominal(uint id, ref IntPtr value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref string value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref bool value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref sbyte value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref byte value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref short value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref ushort value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref int value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref uint value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref long value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref ulong value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref float value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		public int get_nominal(uint id, ref double value)
		{
			int num = class_V.get_nominal(id, ref value);
			return num;
		}

		/// <summary>
		/// Same pattern as set_nominal, storing the converted element as the record's min.
		/// </summary>
		public int set_min_value(uint id, IntPtr value)
		{
			int num = 0;
			class_V.get_mutex();
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null || value == IntPtr.Zero)
			{
				num = -1;
			}
			else
			{
				v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5516);
			}
			class_V.rls_mutex();
			return num;
		}

		/// <summary>
		/// Each get_min overload forwards to class_V and returns its status.
		/// </summary>
		public int get_min(uint id, ref IntPtr value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref string value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref bool value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref sbyte value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref byte value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref short value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref ushort value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref int value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref uint value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref long value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref ulong value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref float value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		public int get_min(uint id, ref double value)
		{
			int num = class_V.get_min(id, ref value);
			return num;
		}

		/// <summary>
		/// Same pattern as set_nominal, storing the converted element as the record's max.
		/// </summary>
		public int set_max_value(uint id, IntPtr value)
		{
			int num = 0;
			class_V.get_mutex();
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null || value == IntPtr.Zero)
			{
				num = -1;
			}
			else
			{
				v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5517);
			}
			class_V.rls_mutex();
			return num;
		}

		/// <summary>
		/// Each get_max overload forwards to class_V and returns its status.
		/// </summary>
		public int get_max(uint id, ref IntPtr value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref string value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref bool value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref sbyte value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref byte value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref short value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref ushort value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref int value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref uint value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref long value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref ulong value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref float value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		public int get_max(uint id, ref double value)
		{
			int num = class_V.get_max(id, ref value);
			return num;
		}

		/// <summary>
		/// On -1 for an unknown id, min_size and max_size are left unchanged.
		/// </summary>
		public int get_size_min_max(uint id, ref int min_size, ref int max_size)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			min_size = v_info.min_asize;
			max_size = v_info.max_asize;
			return 0;
		}

		/// <summary>
		/// Hands the record and the pointer to class_V_ope.check_val_min_max and returns its
		/// result; -1 for an unknown id.
		/// </summary>
		public int check_val(uint id, IntPtr val)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			return class_V_ope.check_val_min_max(v_info, val);
		}

		/// <summary>
		/// Copies vids of slots 0 to id_count - 1 by position and returns how many were written;
		/// with id_count 5 and max_size 3 it writes three and returns 3. id_list must hold at least
		/// that many entries.
		/// </summary>
		public int get_id_list(uint[] id_list, int max_size)
		{
			int i;
			for (i = 0; i < this.id_count; i++)
			{
				if (i >= max_size)
				{
					break;
				}
				// With the chain laid out by the constructor, allocations fill slots 0, 1, 2, … in
				// order, which this positional walk relies on.
				id_list[i] = this.v_info_tab[i].vid;
			}
			return i;
		}

		/// <summary>
		/// Same walk as get_id_list, also copying each record's name field; both arrays need room
		/// for the returned count.
		/// </summary>
		public int get_id_name_list(uint[] id_list, string[] name_list, int max_size)
		{
			int i;
			for (i = 0; i < this.id_count; i++)
			{
				if (i >= max_size)
				{
					break;
				}
				id_list[i] = this.v_info_tab[i].vid;
				name_list[i] = this.v_info_tab[i].name;
			}
			return i;
		}

		/// <summary>
		/// Returns -1 for an unknown id, otherwise class_V_ope's result.
		/// </summary>
		public int resize_V_array(uint id, int new_asize)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			return class_V_ope.resize_V_array(v_info, new_asize);
		}

		/// <summary>
		/// Only records with format 0 are resized; any other format, like an unknown id, gives -1.
		/// </summary>
		public int resize_V_Linklist(uint id, int new_size)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			if (v_info.format != 0)
			{
				return -1;
			}
			return class_V_ope.resize_V_Linklist(v_info, new_size);
		}

		/// <summary>
		/// No id check is made here; for an unknown id get_TV_INFO returns null and that is what
		/// class_V_ope receives.
		/// </summary>
		public int add_V_Linklist(uint id, uint link_id)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			return class_V_ope.add_V_Linklist(v_info, link_id);
		}

		public int set_V_Linklist(uint id, uint link_id, int pos)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			return class_V_ope.set_V_Linklist(v_info, link_id, pos);
		}

		/// <summary>
		/// A null vid_list is rejected with -1 before the id is looked up.
		/// </summary>
		public int set_V_Linklist_all(uint id, uint[] vid_list, int size)
		{
			if (vid_list == null)
			{
				return -1;
			}
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			return class_V_ope.set_V_Linklist_all(v_info, vid_list, size);
		}

		/// <summary>
		/// Empties the whole table: clears each occupied record, drops its hash_tab entry and slot,
		/// then restores the constructor's chain and counters.
		/// </summary>
		public void delete_all_id()
		{
			for (int i = 0; i < this.id_count; i++)
			{
				// delete resolves the id through hash_tab, so it must run before hash_tab_delete;
				// in the other order get_TV_INFO would return null and the record would not be
				// cleared.
				this.delete(this.vid_list[i]);
				class_EC.hash_tab.hash_tab_delete(i, this.vid_list[i]);
				this.v_info_tab[i] = null;
			}
			this.id_count = 0;
			// Rebuilds the chain exactly as the constructor does, so the next allocation starts
			// again at slot 0.
			for (int i = 0; i < this.max_count - 1; i++)
			{
				this.index_id_list[i] = i + 1;
			}
			this.index_id_list[this.max_count - 1] = -1;
			this.top_ptr = 0;
			this.free_count = this.max_count;
		}

		/// <summary>
		/// Clears only the record's contents; slot, hash_tab entry, id_count and free_count are
		/// unchanged.
		/// </summary>
		public void delete(uint id)
		{
			class_EC.TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info != null)
			{
				v_info.clear();
			}
		}

		/// <summary>
		/// The limit info methods forward to class_V and return its status.
		/// </summary>
		public int set_limit_info(uint id, class_EC.TLIMIT_INFO info)
		{
			int num = 0;
			num = class_V.set_limit_info(id, info);
			return num;
		}

		public int get_limit_info(uint id, ref class_EC.TLIMIT_INFO info)
		{
			int num = 0;
			num = class_V.get_limit_info(id, ref info);
			return num;
		}

		public int del_limit_info(uint id)
		{
			return class_V.del_limit_info(id);
		}
	}
}
