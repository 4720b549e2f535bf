/*
 * Stores up to max_count EC variables, each a TV_INFO held in a fixed slot of v_info_tab. Slots
 * are handed out from a singly linked free list (index_id_list, headed by top_ptr), and the static
 * hash_tab maps each id, and optionally a name, to its slot; every lookup by id goes through
 * get_TV_INFO and that hash. Allocation and set/get of whole records run inside class_V's mutex,
 * and most value, nominal, min and max accessors forward straight to class_V. Operations on
 * arrays, link lists and min/max checks are passed on to class_V_ope once the TV_INFO has been
 * found.
 */
using System;
using BelviRen;

namespace CYVADOR
{
	public class class_EC : IDisposable
	{
		private bool disposed = false;
        /// <summary>
        /// Static flag shared by all instances: set reassigns it to 1 after each successful copy,
        /// and nothing in this class resets it.
        /// </summary>
        public static int
			v_change = 0;

		// EC ハッシュテーブル
		public static class_hash_bin hash_tab = new class_hash_bin();

		/// <summary>
		/// Capacity fixed by the constructor; the three arrays are all allocated with this length.
		/// </summary>
		public int
		max_count;	//EC の最大数

		#region -outside_data-------------------------------------------------------
		// id のリストの配列
		public int[] index_id_list;
		// 登録 id の配列
		public uint[] vid_list;

		/////////////////////////////
		//	inside_data
		////////////////////////////

		// 配列の最初と最後
		private int
			top_ptr,	//最初
			bottom_ptr;	//最後

		/// <summary>
		/// Also marks the end of occupied slots: because slots are taken in index order from 0,
		/// slots 0 to id_count - 1 are the registered ones, which get_id_list relies on.
		/// </summary>
		public int id_count;	// 登録数
		/// <summary>
		/// Counts free slots; allocation refuses when it reaches 0, and nothing in this class
		/// increases it again.
		/// </summary>
		private int
			free_count;	// 未登録数

		// EC の情報格納エリア
		public TV_INFO[] v_info_tab;
		#endregion

		#region ---class_EC method
		/// <summary>
		/// Builds the free list so that each slot points to the next one; for max_id = 3,
		/// index_id_list is {1, 2, -1}, top_ptr 0 and bottom_ptr 2, so allocations return slots 0,
		/// 1, 2 in that order.
		/// </summary>
		public class_EC(int max_id)
		{
			int i;

			this.max_count = max_id;
			this.vid_list = new uint[max_id];
			this.v_info_tab = new TV_INFO[max_id];
			this.index_id_list = new int[this.max_count];

			for (i = 0; i < this.max_count - 1; i++)
			{
				this.index_id_list[i] = i + 1;
			}
			// -1 ends the free list; max_id must be at least 1, since with 0 this write to index
			// -1 throws IndexOutOfRangeException.
			this.index_id_list[this.max_count - 1] = -1;
			this.top_ptr = 0;
			this.bottom_ptr = this.max_count - 1;
			this.id_count = 0;
			this.free_count = this.max_count;
		}
		~class_EC()
		{
			this.Dispose();
        }
		/// <summary>
		/// Clears every registered variable first, while their hash entries still exist, and then
		/// terminates hash_tab; since hash_tab is static, this affects every class_EC instance.
		/// </summary>
		public void Dispose()
		{
			if (this.disposed == false)
			{
				this.delete_all_id();
				hash_tab.terminate_hash_tab();
				GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}

		// [*]登録数を返す
		public int get_id_count()
		{
			return this.id_count;
		}

		// [*]id から格納先の index を返す
		public int get_x(uint id)
		{
			int x = 0;

			// Returns -1 when the id is not in the hash, otherwise the slot index in v_info_tab.
			if (hash_tab.get_id_x(id, ref x) == true)
			{
				return x;
			}
			else return -1;
		}
		// [*]id から TV_INFO を返す
		// 引数チェック無し
		public TV_INFO get_TV_INFO(uint id)
		{
			int x = 0;

			if (hash_tab.get_id_x(id, ref x) == false)
				return null;
			return this.v_info_tab[x];
		}
		// [*]id から TV_INFO を返す
		// 引数のフォーマット形式も同一チェックする
		public TV_INFO get_TV_INFO(uint id, int fmt)
		{
			// Returns null either when the id is unknown or when the stored format differs from
			// fmt, so callers cannot tell the two cases apart.
			int x = 0;

			if (hash_tab.get_id_x(id, ref x) == false)
				return null;
			if (v_info_tab[x].format != fmt)
				return null;
			return this.v_info_tab[x];
		}
		// [*]変数のクリア
		public void clear(uint id)
		{
			// An unknown id is ignored silently.
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info != null)
			{
				v_info.clear();
			}
		}
		public void clear(TV_INFO v_info)
		{
			if (v_info == null) return;
			v_info.clear();
		}
		// [*]変数の新規登録
		// 戻り値要注意 -1 がエラー
		public int allocate_id(uint id)
		{
			int index;

			// The first check skips taking the mutex when the table is full; the second repeats it
			// under the lock, because another thread may take the last slot in between.
			if (this.free_count == 0) return -1;
			class_V.get_mutex();
			if (this.free_count == 0)
			{
				class_V.rls_mutex();
				return -1;
			}
			index = this.top_ptr;

			// If the hash refuses the id, nothing else changes, the free list head stays put and
			// -1 is returned.
			if (hash_tab.put_x_id(index, id) == true)
			{
				// Pops the slot off the free list: top_ptr moves to the next free index, e.g. from
				// 0 to 1 after the first allocation.
				this.top_ptr = this.index_id_list[index];
				this.free_count -= 1;
				this.id_count += 1;
				//指定した index に ID を割り付ける
				v_info_tab[index] = new TV_INFO(id);
				// Marks the record as an EC category both in the TV_INFO and in class_V's registry
				// under the same id.
				v_info_tab[index].categ = TV_INFO.CATEG_EC;
				this.vid_list[index] = id;	//ID 一覧を作る
				class_V.put_v_categ(id, TV_INFO.CATEG_EC);
			}
			else
			{
				index = -1;
			}
			class_V.rls_mutex();

			return index;
		}
		/// <summary>
		/// Allocates a slot the same way as allocate_id; of src_info only the name is used here,
		/// and the new TV_INFO's categ field is left as the TV_INFO constructor sets it.
		/// </summary>
		public int alloc_and_set(uint id, TV_INFO src_info)
		{
			int index;

			if (this.free_count == 0) return -1;
			class_V.get_mutex();
			if (this.free_count == 0)
			{
				class_V.rls_mutex();
				return -1;
			}
			index = this.top_ptr;

			if (hash_tab.put_x_id(index, id) == true)
			{
				this.top_ptr = this.index_id_list[index];
				this.free_count -= 1;
				this.id_count += 1;
				//指定した index に ID を割り付ける
				this.v_info_tab[index] = new TV_INFO(id);
				this.vid_list[index] = id;	//ID 一覧を作る
				class_V.put_v_categ(id, TV_INFO.CATEG_EC);
				// Registers the name in the hash at the same slot, so get_id_by_name can later
				// resolve it to this id.
				hash_tab.put_x_name(index, src_info.name);
			}
			else
			{
				index = -1;
			}
			class_V.rls_mutex();

			return index;
		}
		// [完]変数の情報を登録する
		// 変数は削除しない
		// TV_INFO のメモリ内容を上書きする
		// 存在しない ID の set() はエラー
		public int set(uint id, TV_INFO src_info)
		{
			// Despite its name this local holds the result: -1 for an unknown id, otherwise the
			// value returned by TV_INFO.copy.
			int id_count;   // 登録数

			TV_INFO v_info;

			class_V.get_mutex();
			v_info = this.get_TV_INFO(id);

			if (v_info == null)
			{
				id_count = -1;
			}
			else
			{
				// copy writes into the existing TV_INFO object, so references to it held elsewhere
				// see the new content; only a 0 result marks the record valid.
				id_count = TV_INFO.copy(ref v_info, src_info);
				if (id_count == 0) v_info.valid = true;
				if (id_count == 0) v_change = 1;	// a host's S2F15 lands here: written at the next backup
			}
			class_V.rls_mutex();

			return id_count;
		}
		// [完]登録ID属性の取得
		// 存在しない ID の get() はエラー
		public int get(uint id, ref TV_INFO dst_info)
		{
			// dst_info must be non-null because it is cleared before the lock is taken; on an
			// unknown id it is left cleared and -1 is returned.
			dst_info.clear();
			int id_count;
			class_V.get_mutex();
			TV_INFO v_info;

			v_info = this.get_TV_INFO(id);

			if (v_info == null)
			{
				id_count = -1;
			}
			else
			{
				id_count = TV_INFO.copy (ref dst_info, v_info);
			}
			class_V.rls_mutex();
			return id_count;
		}
		// [完]変数の属性<name>から ID を取得する
		public int get_id_by_name(string vname, ref uint id)
		{
			int index = 0;

			// Only names registered in hash_tab can be found; returns 0 and writes id on success,
			// -1 otherwise, leaving id unchanged.
			if (hash_tab.get_name_x(vname, ref index) == true)
			{
				id = v_info_tab[index].vid;
				return 0;
			}
			else return -1;
		}
		// [完]属性<name>の格納
		public int set_name(uint id, string name)
		{
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info == null)
				return -1;

			v_info.name = name;

			return 0;
		}
		// [完]属性<name>の取得
		public string get_name(uint id)
		{
			// Attribute reads go to class_V by id rather than to v_info_tab, while the matching
			// setters in this class write the TV_INFO directly.
			return class_V.get_name(id);
		}
		public string get_name(uint id, ref string name)
		{
			// Writes the result into name and also returns the same string.
			name = this.get_name(id);
			return name;
		}
		// [完]属性<format>の格納
		public int set_format(uint id, int fmt)
		{
			// Setters like this one return -1 for an unknown id and 0 after the field is replaced;
			// they do not take the mutex.
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info == null)
				return -1;
			v_info.format = fmt;

			return 0;
		}
		// [完]属性<format>の読み出し
		public int get_format(uint id)
		{
			return class_V.get_format(id);
		}
		// [完]変数属性<array size>の格納
		public int set_size(uint id, int sz)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
				return -1;
			v_info.asize = sz;
			return 0;
		}
		// [完]変数属性<array size>の読み出し
		public int get_size(uint id)
		{
			return class_V.get_size(id);
		}
		// [完]属性<units>の格納
		public int set_units(uint id, string units)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
				return -1;
			v_info.units = units;
			return 0;
		}
		// [完]属性<units>の読み出し
		public string get_units(uint id)
		{
			return class_V.get_units(id);
		}
		public string get_units(uint id, ref string units)
		{
			units = class_V.get_units(id);
			return units;
		}
		#endregion

		#region Class_EC:set_value
		/// <summary>
		/// Every overload in these regions forwards to class_V with its arguments unchanged: array
		/// forms take a size, single element forms take a position, and the two-argument forms take
		/// only the value.
		/// </summary>
		public int set_value(uint id, IntPtr value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, string value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, bool[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, sbyte[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, byte[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, short[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, ushort[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, int[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, uint[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, long[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, ulong[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, float[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		public int set_value(uint id, double[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}
		/// <summary>
		/// pos comes before value so this overload does not clash with set_value(uint, IntPtr, int
		/// size). class_V receives the arguments in the same order.
		/// </summary>
		public int set_value(uint id, int pos, IntPtr value)
		{
			return class_V.set_value(id, pos, value);
		}
		public int set_value(uint id, bool value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, sbyte value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, byte value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, short value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, ushort value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, int value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, uint value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, long value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, ulong value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, float value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		public int set_value(uint id, double value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}
		#endregion
		#region Class_EC:get_value()
		public int get_value(uint id, ref string value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, string value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, bool[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, sbyte[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, byte[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, short[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, ushort[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, int[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, uint[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, long[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, ulong[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, float[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, double[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		public int get_value(uint id, IntPtr value, int size)
		{
			return class_V.get_value(id, value, size);
		}
		/// <summary>
		/// pos comes before value so this overload does not clash with get_value(uint, IntPtr, int
		/// size). class_V receives the arguments in the same order.
		/// </summary>
		public int get_value(uint id, int pos, IntPtr value)
		{
			return class_V.get_value(id, pos, value);
		}
		public int get_value(uint id, ref bool value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref sbyte value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref byte value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref short value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref ushort value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref int value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref uint value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref long value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref ulong value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref float value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int get_value(uint id, ref double value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}
		public int set_value(uint id, IntPtr value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, string value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, bool value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, sbyte value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, byte value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, short value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, ushort value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, int value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, uint value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, long value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, ulong value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, float value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int set_value(uint id, double value)
		{
			int ret = class_V.set_value(id, value);
			return ret;
		}
		public int get_value(uint id, IntPtr value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref bool value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref sbyte value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref byte value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref short value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref ushort value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref int value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref uint value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref long value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref ulong value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref float value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		public int get_value(uint id, ref double value)
		{
			int ret = class_V.get_value(id, ref value);
			return ret;
		}
		#endregion

		#region Class_EC:nominal, min, max value
		// 定格値の格納：直接文字列では格納できない
		// 警告：set_value は変化回数の加算を行うが、本関数では行わない
		public int set_nominal(uint id, IntPtr value)
		{
			// Reads exactly one item of the variable's current format from value into nominal; the
			// format must be set before calling, since it decides how the bytes are read.
			int ret = 0;
			class_V.get_mutex();
			TV_INFO v_info = this.get_TV_INFO(id);

			// Both an unknown id and a zero pointer give -1; in either case nominal is left as it
			// was.
			if (v_info == null||value == IntPtr.Zero) ret = -1; 
			else
			{
				v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5515);
			}
			
			class_V.rls_mutex();
			return ret;
		}
		public int get_nominal(uint id, ref IntPtr value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref string value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref bool value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref sbyte value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref byte value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref short value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref ushort value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref int value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref uint value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref long value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref ulong value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref float value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int get_nominal(uint id, ref double value)
		{
			int ret = class_V.get_nominal(id, ref value);
			return ret;
		}
		public int set_min_value(uint id, IntPtr value)
		{
			int ret = 0;
			class_V.get_mutex();
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info == null || value == IntPtr.Zero) ret = -1;
			else
			{
				// Same conversion as set_nominal, stored in min; set_max_value below does the same
				// for max.
				v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5516);
			}

			class_V.rls_mutex();
			return ret;
		}
		public int get_min(uint id, ref IntPtr value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref string value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref bool value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref sbyte value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref byte value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref short value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref ushort value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref int value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref uint value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref long value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref ulong value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref float value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int get_min(uint id, ref double value)
		{
			int ret = class_V.get_min(id, ref value);
			return ret;
		}
		public int set_max_value(uint id, IntPtr value)
		{
			int ret = 0;
			class_V.get_mutex();
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info == null || value == IntPtr.Zero) ret = -1;
			else
			{
				v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5517);
			}

			class_V.rls_mutex();
			return ret;
		}
		public int get_max(uint id, ref IntPtr value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref string value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref bool value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref sbyte value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref byte value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref short value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref ushort value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref int value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref uint value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref long value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref ulong value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref float value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		public int get_max(uint id, ref double value)
		{
			int ret = class_V.get_max(id, ref value);
			return ret;
		}
		#endregion
		#region Class_EC:get_size_min_max
		/// <summary>
		/// Returns the stored array size bounds through the two refs; on an unknown id they are
		/// left untouched and -1 is returned.
		/// </summary>
		public int get_size_min_max(uint id, ref int min_size, ref int max_size)
		{
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info == null)
				return -1;
			min_size = v_info.min_asize;
			max_size = v_info.max_asize;
			return 0;
		}
		#endregion
		#region Class_EC:check
		// [*]min/max チェック
		public int check_val(uint id, IntPtr val)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
				return -1;

			// The range test itself is done by class_V_ope against this variable's TV_INFO.
			return class_V_ope.check_val_min_max(v_info, val);
		}
		#endregion
		#region Class_EC:get_id_list
		// [完]全登録 ID リストを作成する
		public int get_id_list(uint[] id_list,int max_size)
		{
			int i;

			// Copies ids from slots 0 upward and returns how many were written; with id_count 5
			// and max_size 3 it returns 3, and id_list must have at least that many elements.
			for (i=0;i<this.id_count;i++)
			{
				//渡された uint 配列の大きさ以上なら
				if (i >= max_size)
				{
					break;
				}
				id_list[i] = this.v_info_tab[i].vid; 
			}
			return i;
		}
		#endregion
		#region -- get_id_name_list
		/// <summary>
		/// Same walk as get_id_list, filling two parallel arrays; both must hold at least
		/// min(id_count, max_size) elements.
		/// </summary>
		public int get_id_name_list(uint[] id_list, string[] name_list, int max_size)
		{
			int i;

			for (i = 0; i < this.id_count; i++)
			{
				//渡された uint 配列の大きさ以上なら
				if (i >= max_size)
				{
					break;
				}
				id_list[i] = this.v_info_tab[i].vid;
				name_list[i] = this.v_info_tab[i].name;
			}
			return i;
		}
		#endregion
		#region  class_EC:resize_v_array
		// [*] ID の V 配列の再割付け
		// 配列型でない場合、
		// 配列領域自身は割付次第再割付する。
		// link_para_array の場合は、指定サイズを厳守
		public int resize_V_array(uint id, int new_asize)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
				return -1;

			// Returns -1 for an unknown id, otherwise the result of class_V_ope.resize_V_array.
			return class_V_ope.resize_V_array(v_info, new_asize);
		}
		#endregion
		#region Class_EC:resize_V_Lnklist
		public int resize_V_Linklist(uint id, int new_size)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
				return -1;
			// Only list-format variables (HSMS.ICODE_L) can be resized this way; other formats
			// return -1.
			if (v_info.format != HSMS.ICODE_L)
				return -1;

			return class_V_ope.resize_V_Linklist(v_info, new_size);
		}
		#endregion
		#region Class_EC: add / set_V_Linklist*
		public int add_V_Linklist(uint id, uint link_id)
		{
			// An unknown id gives a null TV_INFO, which is passed on as is; class_V_ope decides
			// the outcome. set_V_Linklist below does the same.
			TV_INFO v_info = this.get_TV_INFO(id);
			return class_V_ope.add_V_Linklist(v_info, link_id);
		}
		public int set_V_Linklist(uint id, uint link_id, int pos)
		{
			TV_INFO v_info = this.get_TV_INFO(id);

			return class_V_ope.set_V_Linklist(v_info, link_id, pos);
		}
		public int set_V_Linklist_all(uint id, uint[] vid_list, int size)
		{
			TV_INFO v_info;
			
			// A null id array is rejected before the lookup; a null TV_INFO from an unknown id is
			// still passed on.
			if (vid_list == null)
				return -1;
			v_info = this.get_TV_INFO(id);
			return class_V_ope.set_V_Linklist_all(v_info, vid_list, size);
		}
		#endregion
		#region Class_EC:_delete
		// [*] 変数の削除
		public void delete_all_id()
		{
			for (int i = 0; i < this.id_count; i++)
			{
				// delete must run before hash_tab_delete, because it finds the TV_INFO through the
				// hash entry that the next step removes.
				this.delete (this.vid_list[i]);
				hash_tab.hash_tab_delete(i, this.vid_list[i]);
				this.v_info_tab[i] = null;
			}
			// Only id_count is reset; the free list head and free_count keep their values.
			this.id_count = 0;
		}
		//[*] 変数を削除する
		public void delete(uint id)
		{
			// Empties the record but keeps the id registered in the hash and its slot occupied.
			TV_INFO v_info = this.get_TV_INFO(id);

			if (v_info != null)
			{
				v_info.clear();
			}
		}
		#endregion

		#region Class_EC:limit-info
		// [*]<limit-info>の設定
		public int set_limit_info(uint id, TLIMIT_INFO info)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info == null)
			{
				return -1;
			}
			// The old limit is cleared before the format test, so a call rejected for its format
			// still leaves the previous limit cleared.
			if (v_info.limit != null)
			{
				v_info.limit.clear();
			}
			switch (v_info.format)
			{
			// List, ASCII, J and boolean variables cannot hold a limit; -1 is returned for them.
			case HSMS.ICODE_L:
			case HSMS.ICODE_A:
			case HSMS.ICODE_J:
			case HSMS.ICODE_BOOLEAN:
				return -1;
			default:
				break;
			}
			TLIMIT_INFO.copy(ref v_info.limit, info);
			return 0;
		}
		// [*]<limit-info>の読み出し
		public int get_limit_info(uint id, ref TLIMIT_INFO info)
		{
			TV_INFO v_info = this.get_TV_INFO (id);
			if (v_info == null)
				return -1;
			// Returns -1 both for an unknown id and for a variable that has no limit.
			if (v_info.limit == null) return -1;

			TLIMIT_INFO.copy(ref info, v_info.limit);
			return 0;
		}
		// [*]変数の<limit-info>のクリア
		public int del_limit_info(uint id)
		{
			TV_INFO v_info = this.get_TV_INFO(id);
			if (v_info != null)
			{
				if (v_info.limit != null)
				{
					/* 変数に格納されている<limit-info>を無くす */
					v_info.limit.clear();
					v_info.limit = null;
				}
			}
			// Always 0, even when the id is unknown or no limit was set.
			return 0;
		}
		#endregion
		#region class_EC:class EC method END
		#endregion
	}
}
