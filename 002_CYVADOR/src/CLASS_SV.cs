/*
 * Keeps a fixed-capacity table of TV_INFO records tagged CATEG_SV. Slots are handed out from a
 * free chain and found by id or name through the static hash_tab, which every instance shares.
 * Metadata such as name, format, size, units, limits and link lists is written on the local
 * record. Most reads and all typed value access are forwarded to class_V. Allocation, whole-record
 * set/get and nominal/min/max writes run between class_V.get_mutex and class_V.rls_mutex. A
 * background thread started by start_clock_thread writes the current time into the reserved clock
 * id about every 0.1 s until stop_clock_thread, and Dispose waits for it, clears every slot and
 * terminates the shared hash table.
 */
using System;
using System.Windows.Forms;
using System.Threading;

namespace CYVADOR
{
	public class class_SV : IDisposable
	{
		public static int v_change = 0;
		/// <summary>
		/// Static, so every instance and the clock thread share one mapping of slot index to id and
		/// of name to slot; Dispose of any instance terminates it for all of them.
		/// </summary>
		public static class_hash_bin hash_tab = new class_hash_bin();

		public int max_count;
		/// <summary>
		/// Slot table indexed by the value hash_tab returns for an id; entries stay null until
		/// their slot is allocated.
		/// </summary>
		public TV_INFO[] v_info_tab;
		/// <summary>
		/// top_ptr is the head of the free chain in index_id_list, and becomes -1 once the last
		/// slot is handed out.
		/// </summary>
		private int top_ptr;
		private int bottom_ptr;
		private int free_count;
		public int id_count;
		/// <summary>
		/// Free chain: index_id_list[i] is the next free slot after i, and -1 ends it. Allocation
		/// only pops from the head, so slots are used in order 0, 1, 2 and so on.
		/// </summary>
		public int[] index_id_list;
		/// <summary>
		/// vid_list[i] is the id allocated in slot i; delete_all_id reads it to know which ids to
		/// remove.
		/// </summary>
		public uint[] vid_list;
		private bool disposed = false;

		// SVlock timer thread ------
		private static int abort_flag = 0;
		/// <summary>
		/// abort_flag above and active_flag are static and shared by all instances. abort_flag is 0
		/// while the clock thread should run, 1 once a stop is asked and 2 after the thread leaves
		/// its loop; active_flag is 1 from the start of the thread body until it ends.
		/// </summary>
		private static int active_flag = 0;
		/// <summary>
		/// Set only by start_clock_thread; Dispose waits for the thread only when this is non-null.
		/// </summary>
		private Thread thread;

		/// <summary>
		/// Leaves every array null and free_count 0, so allocate_id and alloc_and_set return -1 at
		/// once on such an instance.
		/// </summary>
		public class_SV()
		{
		}

		public class_SV(int max_id)
		{
			// max_id must be at least 1, since the chain end at max_count-1 is written
			// unconditionally.
			max_count = max_id;
			vid_list = new uint[max_id];
			v_info_tab = new TV_INFO[max_id];
			index_id_list = new int[max_count];

			// Example with max_id 4: the chain becomes 1, 2, 3, -1 with top_ptr 0, so the first
			// four allocations take slots 0 to 3.
			for(int i=0; i<max_count-1; i++)  {
				index_id_list[i] = i+1;
			}
			index_id_list[max_count-1] = -1;	// 최종 id index -1
			top_ptr = 0;		// 첫번째 link_id 저장 위치
			bottom_ptr = max_count-1;		// 마지막 id 저장 위치
			id_count = 0;
			free_count = max_count;
		}

		/// <summary>
		/// Runs the same Dispose path, including the wait for the clock thread, unless Dispose
		/// already ran and suppressed finalization.
		/// </summary>
		~class_SV()
		{
			Dispose();
		}

		public void Dispose()
		{
			if(disposed == false)
			{
				// The clock thread is waited for only when edit mode is 0, this instance started
				// it and no stop has been requested yet. The wait ends when the thread sets
				// abort_flag to 2, so slots are not cleared while it may still write the clock value.
				if(EngAPI.get_edit_mode() == 0) {
					if(abort_flag == 0 && thread != null) {
						stop_clock_thread();
						while(abort_flag != 2)
							Thread.Sleep(2);
					}
				}
				// delete_all_id must come before terminate_hash_tab, because it looks up each id
				// through hash_tab to clear its record.
				delete_all_id();

				hash_tab.terminate_hash_tab();
				GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		public void start_clock_thread()
		{
			// Resetting abort_flag first matters: an earlier stop leaves it at 1 or 2, which would
			// end the new loop at once. Each call creates and starts a new thread.
			abort_flag = 0;
			thread = new Thread(new ThreadStart(clock_refresh_thread));
			thread.Start();
		}

		public void stop_clock_thread()
		{
			abort_flag = 1;		// 약0.1초뒤에 종료 , 최대
		}

		public int get_active_flag()
		{
			// Lets callers poll whether a clock thread body is still running, since
			// stop_clock_thread returns without waiting.
			return active_flag;
		}

		/// <summary>
		/// Each pass resolves the reserved clock id and formats DateTime.Now as yyyyMMddHHmmssff,
		/// 16 characters ending in hundredths of a second. It writes that string with set_value and
		/// then waits about 0.1 s.
		/// </summary>
		private void clock_refresh_thread()
		{
			uint sv_id = uint.MaxValue;
			TV_INFO v_info = new TV_INFO();
			int i;
			int sflag = 0;
			string str;

			active_flag = 1;
			Thread.Sleep(1000);		// BCS에서 값을 update할 시간
			
			EngAPI.OutLog(" <thread>  clock_refresh_thread() start");

			while (abort_flag == 0)
			{
				// When the reserved id can't be resolved, the loop goes round again at once,
				// without the wait below.
				if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_CLOCK, ref sv_id) != 0) continue;

                DateTime nowtime = DateTime.Now;
				str = nowtime.ToString("yyyyMMddHHmmssff");

				// The time is written only when the id is allocated in this instance's table.
				v_info = get_TV_INFO(sv_id);
				if (v_info != null)
				{
					if (sflag == 0)
						set_value(sv_id, str);
				}

				// wait 0.1 sec
				for (i = 0; i < 10; i++)	// 0.1 sec interval
				{
					// Ten 10 ms sleeps are used instead of one 100 ms sleep, so a stop request is
					// seen within about 10 ms.
					Thread.Sleep(10);
					if (abort_flag != 0) break;
				}
			}
			Thread.Sleep(2);
			// Setting 2 releases the wait in Dispose; active_flag is cleared only after that.
			abort_flag = 2;
			EngAPI.OutLog(" <thread>  Clock refresh Service thread() end");
			active_flag = 0;
		}
		//  ------------- SV clock --------------

		public int get_id_count()
		{
			return id_count;
		}

		public int get_x(uint id)
		{
			int index = 0;

			// Returns the slot index for id from hash_tab, or -1 when the id is unknown.
			if(hash_tab.get_id_x(id, ref index))
				return index;
			return -1;
		}

		public TV_INFO get_TV_INFO(uint id)
		{
			int index = 0;

			if(!hash_tab.get_id_x(id, ref index))
				return null;
			return v_info_tab[index];
		}

		public TV_INFO get_TV_INFO(uint id, int fmt)
		{
			int index = 0;

			if(!hash_tab.get_id_x(id, ref index))
				return null;

			// Also returns null when the record exists but its format differs from fmt, so a null
			// result covers both cases.
			if(v_info_tab[index].format != fmt)
				return null;

			return v_info_tab[index];
		}

		public void clear(uint id)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info != null) {
				v_info.clear();
			}
		}

		public void clear(TV_INFO v_info)
		{
			if(v_info == null) return;
			v_info.clear();
		}

		public int allocate_id(uint id)
		{
			// The free_count test comes before the mutex, so a full table returns -1 without
			// locking. Under the mutex the head slot is offered to hash_tab.put_x_id; only when it
			// accepts does top_ptr move along the chain and the counters change, otherwise nothing
			// is touched and -1 is returned. Example with max 3 on a fresh table: calls return 0,
			// 1, 2, then top_ptr is -1 and free_count 0.
			if(free_count == 0) return -1;

			class_V.get_mutex();

			int index = top_ptr;
			if(hash_tab.put_x_id(index, id)) {
				top_ptr = index_id_list[index];
				free_count--;
				id_count++;
				v_info_tab[index] = new TV_INFO(id);
				v_info_tab[index].categ = TV_INFO.CATEG_SV;

				vid_list[index] = id;
				// class_V is given the category as well, since the get_ methods and all value
				// access go through class_V.
				class_V.put_v_categ(id, TV_INFO.CATEG_SV);
			}
			else
				index = -1;

			class_V.rls_mutex();

			return index;
		}

		public int alloc_and_set(uint id, TV_INFO src_info)
		{
			if(free_count == 0) return -1;

			class_V.get_mutex();

			int index = top_ptr;
			// Same slot steps as allocate_id, but categ is not set on the new record. Only
			// src_info.name is taken: it is entered in the hash_tab name index that get_id_by_name
			// searches, while the record's own fields stay as TV_INFO(id) made them.
			if(hash_tab.put_x_id(index, id)) {
				top_ptr = index_id_list[index];
				free_count--;
				id_count++;
				v_info_tab[index] = new TV_INFO(id);
				vid_list[index] = id;
				class_V.put_v_categ(id, TV_INFO.CATEG_SV);
				hash_tab.put_x_name(index, src_info.name);
			}
			else
				index = -1;

			class_V.rls_mutex();

			return index;
		}

		public int set(uint id, TV_INFO src_info)
		{
			class_V.get_mutex();

			int ret_val;

			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				ret_val = -1;
			else {
				// Copies all of src_info into the record. valid is set only when TV_INFO.copy
				// returns 0, and that code is returned; an unknown id gives -1.
				ret_val = TV_INFO.copy(ref v_info, src_info);
				if(ret_val == 0) v_info.valid = true;
			}

			class_V.rls_mutex();

			return ret_val;
		}

		public int get(uint id, ref TV_INFO dst_info)
		{
			// dst_info must be non-null. It is cleared before the lock, so an unknown id returns
			// -1 with dst_info left cleared.
			dst_info.clear();

			class_V.get_mutex();

			int ret_val;

			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				ret_val = -1;
			else
				ret_val = TV_INFO.copy(ref dst_info, v_info);

			class_V.rls_mutex();

			return ret_val;
		}

//////////////

		public int get_id_by_name(string vname, ref uint id)
        {
            int index = 0;
			// Looks up the name index filled by hash_tab.put_x_name and returns the id stored in
			// that slot's record.
			if(hash_tab.get_name_x(vname, ref index)) {
				id = v_info_tab[index].vid;
				return 0;
			}
			else
                return -1;  // variable naming error
        }

		public int set_name(uint id, string name)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
			// Changes only the record's name field; the hash_tab name index read by get_id_by_name
			// is not touched here.
			v_info.name = name;
			return 0;
		}

		public string get_name(uint id)
		{
			// Reads through class_V, not this table, as do get_format, get_size and get_units
			// below.
			return class_V.get_name(id);
		}

		public string get_name(uint id, ref string name)
		{
			// Returns the same string it stores in name.
			name = get_name(id);

			return name;
		}

		public int set_format(uint id, int fmt)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
			v_info.format = fmt;
			return 0;
		}

		public int get_format(uint id)
		{
			return class_V.get_format(id);
		}

		public int set_size(uint id, int sz)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
			v_info.asize = sz;
			return 0;
		}

		public int get_size(uint id)
		{
			return class_V.get_size(id);
		}

		public int set_units(uint id, string units)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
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


///////////////////////////////////////////////////////
/// SET VALUE
///  value at index
		public int set_value(uint id, IntPtr value)
		{
			// Each set_value overload below hands its arguments unchanged to the class_V overload
			// of the same shape, with no lock or lookup here. The scalar forms take (id, value),
			// and the array and pointer forms add a size.
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, string value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, bool value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, sbyte value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, byte value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, Int16 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, UInt16 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, Int32 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, UInt32 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, Int64 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, UInt64 value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, float value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

		public int set_value(uint id, double value)
		{
			int ret_val = class_V.set_value(id, value);

			return ret_val;
		}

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

		public int set_value(uint id, Int16[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}

		public int set_value(uint id, UInt16[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}

		public int set_value(uint id, Int32[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}

		public int set_value(uint id, UInt32[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}

		public int set_value(uint id, Int64[] value, int size)
		{
			return class_V.set_value(id, value, size);
		}

		public int set_value(uint id, UInt64[] value, int size)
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

		public int set_value(uint id, int pos, IntPtr value)
		{
			// Positional forms: the IntPtr one takes pos before the pointer, the typed ones take
			// pos after the value; both orders are passed on as given.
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

		public int set_value(uint id, Int16 value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}

		public int set_value(uint id, UInt16 value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}

		public int set_value(uint id, Int32 value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}

		public int set_value(uint id, UInt32 value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}

		public int set_value(uint id, Int64 value, int pos)
		{
			return class_V.set_value(id, value, pos);
		}

		public int set_value(uint id, UInt64 value, int pos)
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
///
////////////////////////////////////////////////////////////////////////////
		
		
		
///////////////////////////////////////////////////////////////
///  value at index
		public int get_value(uint id, ref IntPtr value)
		{
			// The get_value overloads mirror set_value and forward to class_V. ref forms receive a
			// single value, array and IntPtr forms fill a caller buffer up to size, and forms with
			// pos read one element.
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref string value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref bool value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref sbyte value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref byte value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref Int16 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref UInt16 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref Int32 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref UInt32 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref Int64 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref UInt64 value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref float value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

		public int get_value(uint id, ref double value)
		{
			int ret_val = class_V.get_value(id, ref value);

			return ret_val;
		}

///////  get value pointer

		public int get_value(uint id, IntPtr value, int size)
		{
			return class_V.get_value(id, value, size);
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

		public int get_value(uint id, Int16[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}

		public int get_value(uint id, UInt16[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}

		public int get_value(uint id, Int32[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}

		public int get_value(uint id, UInt32[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}

		public int get_value(uint id, Int64[] value, int size)
		{
			return class_V.get_value(id, value, size);
		}

		public int get_value(uint id, UInt64[] value, int size)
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

		/// <summary>
		/// Same argument order as the positional set_value: pos before the pointer, here and in
		/// the call.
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

		public int get_value(uint id, ref Int16 value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}

		public int get_value(uint id, ref UInt16 value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}

		public int get_value(uint id, ref Int32 value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}

		public int get_value(uint id, ref UInt32 value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}

		public int get_value(uint id, ref Int64 value, int pos)
		{
			return class_V.get_value(id, ref value, pos);
		}

		public int get_value(uint id, ref UInt64 value, int pos)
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
		//
		//////////////////////////////////////////////
		
		
		//////////////////////////////////////////////////////////////////////////////

		public int set_nominal(uint id, IntPtr value)
		{
			int ret_val = 0;

			class_V.get_mutex();

			TV_INFO v_info = get_TV_INFO(id);
			// Under the mutex, the pointed-to data is converted by class_data_lib.PtrToFormatData
			// as one element of the record's format and stored as nominal. Returns -1 for an
			// unknown id or a null pointer, else 0.
			if(v_info == null || value == IntPtr.Zero)
				ret_val = -1;
			else {
				v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5554);
			}

			class_V.rls_mutex();

			return ret_val;
		}

		public int get_nominal(uint id, ref IntPtr value)
		{
			// Reads of nominal, min and max go through class_V, like get_value.
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref string value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref bool value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref sbyte value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref byte value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref Int16 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref UInt16 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref Int32 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref UInt32 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref Int64 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref UInt64 value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref float value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

		public int get_nominal(uint id, ref double value)
		{
			int ret_val = class_V.get_nominal(id, ref value);

			return ret_val;
		}

/////////////////////////////////////////

		public int set_min_value(uint id, IntPtr value)
		{
			int ret_val = 0;

			class_V.get_mutex();

			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null || value == IntPtr.Zero)
				ret_val = -1;
			else {
				// Same steps as set_nominal, with the converted value stored in min.
				v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5555);
			}

			class_V.rls_mutex();

			return ret_val;
		}

		public int get_min(uint id, ref IntPtr value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref string value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref bool value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref sbyte value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref byte value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref Int16 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref UInt16 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref Int32 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref UInt32 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref Int64 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref UInt64 value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref float value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

		public int get_min(uint id, ref double value)
		{
			int ret_val = class_V.get_min(id, ref value);

			return ret_val;
		}

/////////////////////////////////////

		public int set_max_value(uint id, IntPtr value)
		{
			int ret_val = 0;

			class_V.get_mutex();

			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null || value == IntPtr.Zero)
				ret_val = -1;
			else {
				// Same steps as set_nominal, with the converted value stored in max.
				v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5556);
			}

			class_V.rls_mutex();

			return ret_val;
		}

		public int get_max(uint id, ref IntPtr value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref string value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref bool value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref sbyte value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref byte value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref Int16 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref UInt16 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref Int32 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref UInt32 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref Int64 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref UInt64 value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref float value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_max(uint id, ref double value)
		{
			int ret_val = class_V.get_max(id, ref value);

			return ret_val;
		}

		public int get_size_min_max(uint id, ref int min_size, ref int max_size)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
			// Read from the local record without taking the mutex.
			min_size = v_info.min_asize;
			max_size = v_info.max_asize;

			return 0;
		}

		public int check_val(uint id, IntPtr val)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;

			// Returns -1 for an unknown id, else whatever class_V_ope.check_val_min_max returns
			// for val.
			return class_V_ope.check_val_min_max(v_info, val);
		}

		public int get_id_list(uint[] list_buff, int max_buff)
		{
			int i;
			// Copies the ids of slots 0 to id_count-1, which are the allocated ones since slots
			// are taken in chain order, stopping at max_buff, and returns the count copied.
			// Example: id_count 5 with max_buff 3 copies slots 0 to 2 and returns 3. list_buff
			// must hold max_buff entries.
			for(i=0; i<id_count; i++) {
				if(i>= max_buff)
					break;
				list_buff[i] = v_info_tab[i].vid;
			}
			return i;
		}

		public int get_id_name_list(uint[] list_buff, string[] name_buff, int max_buff)
		{
			int i;
			// Same walk, also filling name_buff from each record's name field.
			for(i=0; i<id_count; i++) {
				if(i>= max_buff)
					break;
				list_buff[i] = v_info_tab[i].vid;
				name_buff[i] = v_info_tab[i].name;
			}
			return i;
		}

		public int resize_V_array(uint id, int new_asize)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;

			return class_V_ope.resize_V_array(v_info, new_asize);
		}

		public int resize_V_Linklist(uint id, int new_size)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;
			// Only format 0 records are resized as link lists; any other format returns -1.
			if(v_info.format != 0)
				return -1;
			return class_V_ope.resize_V_Linklist(v_info, new_size);
		}

		public int add_V_Linklist(uint id, uint link_id)
		{
			TV_INFO v_info = get_TV_INFO(id);
			// The lookup result, null for an unknown id, is passed on unchanged here and in the
			// two methods below; the return value comes from class_V_ope.
			return class_V_ope.add_V_Linklist(v_info, link_id);
		}

		public int set_V_Linklist(uint id, uint link_id, int pos)
		{
			TV_INFO v_info = get_TV_INFO(id);
			return class_V_ope.set_V_Linklist(v_info, link_id, pos);
		}

		public int set_V_Linklist_all(uint id, uint[] vid_list, int size)
		{
			// vid_list here is the parameter, not the field.
			if(vid_list == null)
				return -1;
			TV_INFO v_info = get_TV_INFO(id);
			return class_V_ope.set_V_Linklist_all(v_info, vid_list, size);
		}

		public void delete_all_id()
		{
			// hash_tab & data stack memory free
			for(int i=0; i<id_count; i++) {
				// delete runs before hash_tab_delete because it finds the record through hash_tab;
				// in the other order the record would not be found and would not be cleared.
				delete(vid_list[i]);
				hash_tab.hash_tab_delete(i, vid_list[i]);
				v_info_tab[i] = null;
			}
			// id_count and the free chain are reset. The arrays keep their length.
			id_count = 0;
			for(int i=0; i<max_count-1; i++)  {
				index_id_list[i] = i+1;
			}
			if(max_count > 0)
				index_id_list[max_count-1] = -1;
			top_ptr = 0;
			bottom_ptr = max_count-1;
			free_count = max_count;
		}

		public void delete(uint id)
		{
			// Clears the record's contents only: the slot stays allocated, its hash_tab entry
			// stays and id_count is unchanged.
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info != null) {
				v_info.clear();
			}
		}

		public int set_limit_info(uint id, TLIMIT_INFO info)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;

			// Any old limit is cleared before the format check, so a rejected format still loses
			// its previous limit.
			if(v_info.limit != null)
				v_info.limit.clear();

			// Formats L, BOOLEAN, A and J take no limit and return -1.
			switch(v_info.format) {
				case HSMS.ICODE_L:
				case HSMS.ICODE_BOOLEAN:
				case HSMS.ICODE_A:
				case HSMS.ICODE_J:
					return -1;
			}

			// copy receives the record's limit field by ref.
			TLIMIT_INFO.copy(ref v_info.limit, info);
			return 0;
		}
		public int get_limit_info(uint id, ref TLIMIT_INFO info)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info == null)
				return -1;

			// Also returns -1 when the id exists but no limit was set.
			if(v_info.limit == null)
				return -1;

			TLIMIT_INFO.copy(ref info, v_info.limit);
			return 0;
		}
		public int del_limit_info(uint id)
		{
			TV_INFO v_info = get_TV_INFO(id);
			if(v_info != null) {
				if(v_info.limit != null) {
					v_info.limit.clear();
					v_info.limit = null;
				}
			}

			// Returns 0 whether or not the id or a limit existed.
			return 0;
		}
	}


}
