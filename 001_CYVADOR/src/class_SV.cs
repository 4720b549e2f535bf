using System;
using System.Linq;

namespace CYVADOR
{
    /// <summary>
    /// Table of variables addressed by VID. Entries live in v_info_tab at indices taken from a free
    /// chain, and hash_tab maps a VID (and, for alloc_and_set, a name) to that index. The class
    /// also runs a clock thread that keeps a reserved variable set to the current time.
    /// </summary>
    public class class_SV : IDisposable
    {
        //輸出要求(v_change)がある場合は、trueにする
        public static int v_change = 0;
        /// <summary>
        /// Static, so every instance shares one lookup table, and Dispose on any instance
        /// terminates it for all of them.
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin() ;

        //  variable and structure for V table
        private bool disposed ;

        // max of vid
        public int max_count = 0 ;
        //V information
        public TV_INFO[] v_info_tab ;
        //V data index
        private int top_ptr = 0;
        private int bottom_ptr = 0;
        //unregistered number
        private int free_count = 0 ;

        /// <summary>
        /// Number of allocated entries. Indices are handed out 0, 1, 2, ..., so these entries
        /// occupy v_info_tab[0..id_count-1], which get_id_list, get_id_name_list and delete_all_id
        /// rely on.
        /// </summary>
        public int id_count = 0;
        /// <summary>
        /// Free chain: index_id_list[i] holds the next free index after i, and -1 ends the chain.
        /// </summary>
        public int[] index_id_list;      // registered lddressee index list
        /// <summary>
        /// vid_list[i] is the VID stored at index i, kept so delete_all_id can remove each hash
        /// entry.
        /// </summary>
        public uint[] vid_list;          // registered vid list

        // clock thread
        private System.Threading.Thread clock_thread;

        // Constructor
        public class_SV()
        {
        }
        // Constructor
        public class_SV(int max_id)
        {
            max_count = max_id;

            ///** Initialize variable **/
            vid_list = new uint[max_id];
            v_info_tab = new TV_INFO[max_id];
            index_id_list = new int[max_count];   // registered lddressee index list
            // Links every slot to the next one. With max_id 4 the chain is 0 → 1 → 2 → 3 → -1,
            // top_ptr is 0 and free_count is 4, so the first four allocations get indices 0, 1, 2,
            // 3 in that order.
            for (int ii = 0; ii < max_count - 1; ii++)
            {
                index_id_list[ii] = ii + 1;
            }
            // max_id must be at least 1. With 0, writing the -1 terminator at index_id_list[-1]
            // throws IndexOutOfRangeException.
            index_id_list[max_count-1] = -1;

            top_ptr = 0;
            bottom_ptr = max_count-1;
            id_count = 0;
            free_count = max_count;
        }
        // destructor
        ~class_SV()
        {
            // The finalizer routes to Dispose. The disposed flag and SuppressFinalize keep the
            // cleanup from running twice.
            Dispose();
        }
        // destructor
        // Safe to explicitly call twice
        public void Dispose()
        {
            if (!disposed)
            {
                // Waits only when the clock thread was started and has not already been asked to
                // stop. After stop_clock_thread, abort_flag is 1 and no wait happens here.
                if (abort_flag == 0 && clock_thread != null)
                {
                    stop_clock_thread();

                    // The clock thread sets abort_flag to 2 once its loop has ended. Waiting for
                    // that before delete_all_id keeps the thread from looking up or writing the
                    // reserved variable while entries are being removed.
                    while (abort_flag != 2)
                    {
                        System.Threading.Thread.Sleep(2);
                    }
                }
                //  delete caps record
                delete_all_id();
                //  terminate hash table (shared by every instance: one made without a table leaves it)
                if (vid_list != null) hash_tab.terminate_hash_tab();

                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        // Start clock refresh service
        public void start_clock_thread()
        {
            // Reset to 0 first, because a value left at 1 or 2 by an earlier stop would end the
            // new thread's loop at once.
            abort_flag = 0;
            clock_thread = new System.Threading.Thread(new System.Threading.ThreadStart(clock_refresh_thread));
            clock_thread.Start();
        }
        /// <summary>
        /// Only requests the stop. The thread notices it within about 10 ms and then sets
        /// abort_flag to 2, so callers that must know the thread has ended poll for that value, as
        /// Dispose does.
        /// </summary>
        public void stop_clock_thread()
        {
            abort_flag = 1;
        }
        // state judgment of clock refresh service (active or stop)
        public int get_active_flag()
        {
            return (active_flag);
        }
        // clock refresh service
        private void clock_refresh_thread()
        {
            active_flag = 1;
            // The first time update comes one second after start.
            System.Threading.Thread.Sleep(1000);
            EngAPI.OutLog(" <thread>  clock_refresh_thread() start");
            uint vid = uint.MaxValue;
            TV_INFO v_info = new TV_INFO();
           
            int hold_flag = 0;

            while (abort_flag == 0)
            {
                //  get V pointer
                if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_CLOCK, ref vid) == 0)
                {
                    DateTime dt = DateTime.Now;

                    // 16 digits: year, month, day, hour, minute, second and hundredths of a
                    // second, with no separators. The reserved variable receives it as a string.
                    string now_str = dt.ToString("yyyyMMddHHmmssff");

                    v_info = this.get_TV_INFO(vid);

                    // If the reserved VID is not registered in this table, nothing is written but
                    // the loop keeps running.
                    if (v_info != null)
                    {
                        if (hold_flag == 0)
                        {
                            this.set_value(vid, now_str);
                        }
                    }

                    // Two 10 ms sleeps instead of one 20 ms sleep, so a stop request is seen
                    // within about 10 ms. The refresh period is about 20 ms plus the time the
                    // update takes.
                    for (int i = 0; i < 2; i++)
                    {
                        System.Threading.Thread.Sleep(10);
                        if (abort_flag != 0) break;
                    }
                }
            }
            System.Threading.Thread.Sleep(2);
            abort_flag = 2;

            EngAPI.OutLog(" <thread>  Clock refresh Service thread() end");
            //  state judgment of clock refresh service (active or stop)
            active_flag = 0;
        }
        // V number of ID register states
        public int get_id_count()
        {
            return (this.id_count);
        }
        // V number
        public int get_x(uint id)
        {
            // Returns the table index for a VID, or -1 when hash_tab does not know the VID.
            int index = 0;
            if (hash_tab.get_id_x(id, ref index))
            {
                return (index);
            }
            return (-1);
        }
        // get V information
        public TV_INFO get_TV_INFO(uint id)
        {
            // Returns the stored entry itself, so changes made through it change the variable.
            // Takes no lock.
            int index = 0;

            if (!hash_tab.get_id_x(id, ref index))
            {
                return (null);
            }

            return (v_info_tab[index]);
        }
        public TV_INFO get_TV_INFO(uint id, int fmt)
        {
            int index = 0;

            if (!hash_tab.get_id_x(id, ref index))
            {
                return (null);
            }

            // A format mismatch is reported as null, the same as an unknown VID.
            if (v_info_tab[index].format != fmt)
            {
                return (null);
            }

            return (v_info_tab[index]);
        }
        // clear V data
        public void clear(uint id)
        {
            // Unknown VIDs are ignored. A found entry keeps its index and registration, and only
            // its contents are cleared.
            TV_INFO v_info = get_TV_INFO(id);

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
        //----------------------------------------------------------------------------
        //V allocation
        //input argument:
        //      id -- VID
        //return value:   vector index  (succeed)
        //              <0              (error)
        public int allocate_id(uint id)
        {
            // Takes the head of the free chain and fails with -1 once all max_count slots are in
            // use.
            if (this.free_count == 0) return (-1);

            class_V.get_mutex();

            int index = this.top_ptr;

            // hash_tab must accept the mapping before any state changes. On refusal, the free
            // chain, the counters and the table are left untouched and -1 is returned.
            if (hash_tab.put_x_id(index, id))
            {
                // Moves the chain head to the next free index.
                this.top_ptr = this.index_id_list[index];
                this.free_count--;
                this.id_count++;

                v_info_tab[index] = new TV_INFO(id);
                // categ 1 is recorded on the entry and is also passed to class_V.put_v_categ for
                // this VID.
                v_info_tab[index].categ = TV_INFO.CATEG_SV;
                vid_list[index] = id;
                class_V.put_v_categ(id, TV_INFO.CATEG_SV);

            }
            else
            {
                index = -1;
            }

            class_V.rls_mutex();

            return index;
        }

        //allocate varibales (VID)
        //Input:
        //      id   -- VID
        //      src_info -- copy source V information
        //return value:   vector index  (succeed)
        //              <0              (error)
        public int alloc_and_set(uint id, TV_INFO src_info)
        {
            // Same allocation as allocate_id. The name is then registered in hash_tab so
            // get_id_by_name can find it, and src_info is copied in, so src_info must not be null.
            // valid is set only when the copy returns 0, and the return value is the index either
            // way, so check valid to tell whether the copy succeeded.
            int ret;
            int index;

            if (this.free_count == 0) return (-1);

            class_V.get_mutex();

            index = this.top_ptr;

            if (hash_tab.put_x_id(index, id))
            {
                this.top_ptr = this.index_id_list[index];
                this.free_count--;
                this.id_count++;

                v_info_tab[index] = new TV_INFO(id);

                vid_list[index] = id;
                class_V.put_v_categ(id, TV_INFO.CATEG_SV);

                hash_tab.put_x_name(index, src_info.name);

                // get_TV_INFO takes no lock, so calling it here does not take the class_V mutex a
                // second time.
                TV_INFO v_info = this.get_TV_INFO(id);

                if (v_info == null) ret = -1;
                else
                {
                    ret = TV_INFO.copy(ref v_info, src_info);
                    if (ret == 0) v_info.valid = true;
                }
            }
            else
            {
                index = -1;
            }

            class_V.rls_mutex();

            return (index);
        }
        //copy its V information (VID)
        //Input:
        //      id   -- VID
        //      src_info -- copy source V information
        //return value:   0   (succeed)
        //              <0              (error)
        public int set(uint id, TV_INFO src_info)
        {
            // Copies src_info into the existing entry under the class_V mutex. Returns -1 for an
            // unknown VID, otherwise the copy result, and marks the entry valid only on 0.
            class_V.get_mutex();

            int ret;

            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info == null) ret = -1;
            else
            {
                ret = TV_INFO.copy(ref v_info, src_info);
                if (ret == 0) v_info.valid = true;
            }

            class_V.rls_mutex();

            return (ret);
        }

        //  obtains V information from VID
        //input argument:
        //      id -- VID
        //      v_info -- information pointer to obtain
        //return value:   0 (succeed)
        //              <0 (error)
        public int get(uint id, ref TV_INFO dst_info)
        {
            // dst_info is cleared before the lookup, so on -1 the caller gets a cleared object
            // rather than old data. dst_info must not be null.
            dst_info.clear();

            class_V.get_mutex();

            int ret;

            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info == null) ret = -1;
            else ret = TV_INFO.copy(ref dst_info, v_info);

            class_V.rls_mutex();

            return (ret);
        }

        //  V name -> get VID
        //input argument:
        //      vname -- V name (string)
        //      id -- VID        (Output value)
        //Output:
        //      ret = <0          (error)
        public int get_id_by_name(string vname, ref uint id)
        {
            int index = 0;

            // Names resolve through hash_tab, which only alloc_and_set fills. set_name changes the
            // stored name without touching that index.
            if (hash_tab.get_name_x(vname, ref index))
            {
                id = v_info_tab[index].vid;
                return (0);
            }
            else
            {
                return (-1);
            }
        }
        //set NAME to V (VID)
        //input argument:
        //      id -- VID
        //      name -- V name (string)
        //Output:
        //      ret = <0          (error)
        public int set_name(uint id, string name)
        {
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            v_info.name = name;

            return (0);
        }
        //get NAME of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = !null        (Ok)
        //            null         (error)
        public string get_name(uint id)
        {
            return (class_V.get_name(id));
        }
        //get NAME of V (VID)
        //input argument:
        //      id -- VID
        //      name   -- NAME of V
        //Output:
        //      ret = !null        (Ok)
        //            null         (error)
        public string get_name(uint id, ref string name)
        {
            name = this.get_name(id);
            return (name);
        }
        //set FORMAT TYPE to V (VID)
        //input argument:
        //      id -- VID
        //      fmt -- FORMAT TYPE
        //Output:
        //      ret = <0          (error)
        public int set_format(uint id, int fmt)
        {
            // Set the format before set_nominal, set_min_value and set_max_value, which read their
            // pointer according to this format.
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            v_info.format = fmt;

            return (0);
        }
        //get FORMAT TYPE of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = <0          (error)
        public int get_format(uint id)
        {
            return (class_V.get_format(id));
        }
        //set ARRAY COUNT to V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = <0          (error)
        public int set_size(uint id, int sz)
        {
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            v_info.asize = sz;

            return (0);
        }
        //get ARRAY COUNT of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = <0          (error)
        public int get_size(uint id)
        {
            return (class_V.get_size(id));
        }
        //set UNITS to V (VID)
        //input argument:
        //      id -- VID
        //          units -- UNITS of V
        //Output:
        //      ret = <0          (error)
        public int set_units(uint id, string units)
        {
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            v_info.units = units;

            return (0);
        }
        //get UNITS of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = !null        (Ok)
        //              null       (error)
        public string get_units(uint id)
        {
            return (class_V.get_units(id));
        }
        //get UNITS of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = !null        (Ok)
        //            null         (error)
        public string get_units(uint id, ref string units)
        {
            units = class_V.get_units(id);
            return (units);
        }
        //set VALUE to V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = <0          (error)
        public int set_value(uint id, System.IntPtr value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, string value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, bool value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, sbyte value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, byte value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, short value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, UInt16 value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, int value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, uint value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, Int64 value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, UInt64 value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, float value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }
        public int set_value(uint id, double value)
        {
            int ret;
            ret = class_V.set_value(id, value);
            return ret;
        }

        public int set_value(uint id, System.IntPtr value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, string value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, bool[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, sbyte[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, byte[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, short[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, UInt16[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, int[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, uint[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, Int64[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, UInt64[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, float[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }
        public int set_value(uint id, double[] value, int size)      //Arrey
        {
            return (class_V.set_value(id, value, size));
        }

        /// <summary>
        /// Unlike the typed single-element overloads, pos comes before value in this signature.
        /// class_V.set_value receives value first and then pos.
        /// </summary>
        public int set_value(uint id, int pos, System.IntPtr value)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        /// <summary>
        /// The (value, pos) overloads write one element, and the (value, size) overloads above
        /// write a whole array. For string and IntPtr, the two-argument form with an int takes
        /// size, not pos.
        /// </summary>
        public int set_value(uint id, bool value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, sbyte value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, byte value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, short value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, UInt16 value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, int value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, uint value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, Int64 value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, UInt64 value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, float value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        public int set_value(uint id, double value, int pos)      //Arrey
        {
            return (class_V.set_value(id, value, pos));
        }
        //get VALUE of V (VID)
        //input argument:
        //      id -- VID
        //Output:
        //      ret = !null        (Ok)
        //            null         (error)
        public int get_value(uint id, ref System.IntPtr value)
        {
            // Returns the int status from class_V, and the value comes back through the ref
            // argument.
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref string value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref bool value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref sbyte value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref byte value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref short value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref UInt16 value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref int value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref uint value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref Int64 value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref UInt64 value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref float value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }
        public int get_value(uint id, ref double value)
        {
            int ret;
            ret = class_V.get_value(id, ref value);
            return ret;
        }

        public int get_value(uint id, System.IntPtr value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, ref string value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, bool[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, sbyte[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, byte[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, short[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, UInt16[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, int[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, UInt32[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, Int64[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, UInt64[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, float[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }
        public int get_value(uint id, double[] value, int size)      //Arrey
        {
            return (class_V.get_value(id, value, size));
        }

        /// <summary>
        /// This overload passes pos before value to class_V.get_value, which is the reverse of the
        /// pointer overload of set_value.
        /// </summary>
        public int get_value(uint id, int pos, System.IntPtr value)      //Arrey
        {
            return (class_V.get_value(id, pos, value));
        }
        public int get_value(uint id, ref bool value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref sbyte value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref byte value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref short value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref UInt16 value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref int value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref uint value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref Int64 value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref UInt64 value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref float value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        public int get_value(uint id, ref double value, int pos)      //Arrey
        {
            return (class_V.get_value(id, ref value, pos));
        }
        //  Set the NOMINAL VALUE of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- value set as being NOMINAL VALUE of V information
        //       *format of Value depends on VID / Format of V information *
        //Output:
        //      ret = <0          (error)
        public int set_nominal(uint id, System.IntPtr value)
        {
            int ret = 0;

            class_V.get_mutex();

            TV_INFO v_info = this.get_TV_INFO(id);

            // A zero pointer and an unknown VID both give -1. Otherwise one item is read from the
            // pointer in the entry's current format and stored as the nominal value, with the
            // whole step under the class_V mutex.
            if (v_info == null || value == System.IntPtr.Zero)
            {
                ret = -1;
            }
            else
            {
                v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5554);
            }

            class_V.rls_mutex();

            return ret;
        }
        //  Obtain a value of the NOMINAL VALUE of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- Retention area of a NOMINAL VALUE
        //Output:
        //      ret = <0          (error)
        public int get_nominal(uint id, ref System.IntPtr value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref string value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref bool value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref sbyte value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref byte value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref short value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref UInt16 value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref int value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref uint value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref Int64 value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref UInt64 value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref float value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        public int get_nominal(uint id, ref double value)
        {
            int ret;
            ret = class_V.get_nominal(id, ref value);
            return ret;
        }
        //  Set Lower Limit Value of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- a value set as a Lower Limit Value of V information
        //         *format of Value depends on VID / Format of V information *
        //Output:
        //      ret = <0          (error)
        public int set_min_value(uint id, System.IntPtr value)
        {
            int ret = 0;

            class_V.get_mutex();

            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info == null || value == System.IntPtr.Zero)
            {
                ret = -1;
            }
            else
            {
                // Same rules as set_nominal, storing the lower limit.
                v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5555);
            }

            class_V.rls_mutex();

            return ret;

        }
        //  Obtain a value of Lower Limit of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- Retention area of Lower Limit Value
        //Output:
        //      ret = <0          (error)
        public int get_min(uint id, ref System.IntPtr value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref string value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref bool value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref sbyte value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref byte value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref short value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref UInt16 value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref int value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref uint value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref Int64 value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref UInt64 value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref float value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        public int get_min(uint id, ref double value)
        {
            int ret;
            ret = class_V.get_min(id, ref value);
            return ret;
        }
        //  Set Upper Limit Value of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- a value set as Upper Limit Value of  V information
        //      * format of Value depends on VID / Format of V information *
        //Output:
        //      ret = <0          (error)
        public int set_max_value(uint id, System.IntPtr value)
        {
            int ret = 0;

            class_V.get_mutex();

            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info == null || value == System.IntPtr.Zero)
            {
                ret = -1;
            }
            else
            {
                // Same rules as set_nominal, storing the upper limit.
                v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5556);
            }

            class_V.rls_mutex();

            return ret;
        }
        //  Obtain a value of Upper Limit of V information (VID).
        //  input argument:
        //      id -- VID
        //      value -- Retention area of Upper Limit Value
        //Output:
        //      ret = <0          (error)
        public int get_max(uint id, ref System.IntPtr value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref string value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref bool value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref sbyte value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref byte value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref short value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref UInt16 value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref int value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref uint value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref Int64 value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref UInt64 value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref float value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        public int get_max(uint id, ref double value)
        {
            int ret;
            ret = class_V.get_max(id, ref value);
            return ret;
        }
        //  To get the V information format of Min Size and Max Size
        public int get_size_min_max(uint id, ref int min_size, ref int max_size)
        {
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            // The entry's array size limits. For an unknown VID, -1 is returned and both outputs
            // are left unchanged.
            min_size = v_info.min_asize;
            max_size = v_info.max_asize;

            return (0);
        }
        //  value check of vid ( between Upper Limit Value and Lower Limit Value or Not)
        public int check_val(uint id, System.IntPtr val)
        {
            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info == null)
            {
                return (-1);
            }

            // An unknown VID gives -1 before the range check runs.
            return (class_V_ope.check_val_min_max(v_info, val));
        }

        //  To obtain a list of V information
        //  list_buff: VID list
        //  max_buff: Return maximum  (number of boot List_buff)
        // Return value: number of v_id
        public int get_id_list(uint[] list_buff, int max_buff)
        {
            // Copies min(id_count, max_buff) VIDs in index order, so list_buff must hold at least
            // that many. With id_count 5 and max_buff 3, indices 0 to 2 are copied and 3 is
            // returned.
            int ii = 0;

            for (; ii < this.id_count; ii++)
            {
                if (ii >= max_buff) break;

                list_buff[ii] = v_info_tab[ii].vid;
            }

            return (ii);
        }
        //  To obtain a list of V information (Includes NAME).
        //  list_buff: VID list
        //  name_buff: NAME list
        //  max_buff: Return maximum (number of boot List_buff, name_buff)
        // Return value: number of v_id
        public int get_id_name_list(uint[] list_buff, string[] name_buff, int max_buff)
        {
            // Same count rule as get_id_list, so both buffers must hold at least that many
            // entries.
            int ii = 0;

            for (; ii < this.id_count; ii++)
            {
                if (ii >= max_buff) break;

                list_buff[ii] = v_info_tab[ii].vid;
                name_buff[ii] = v_info_tab[ii].name;
            }

            return (ii);
        }

        //  To expand the V array.
        //  Input:
        //      id - V-ID
        //      new_asize - array number (size) of arrays after expansion
        //  Return Value:
        //                  0(success)
        //                  -1 (error)
        public int resize_V_array(uint id, int new_asize)
        {
            TV_INFO v_info = this.get_TV_INFO(id);
            if (v_info == null) return (-1);

            return (class_V_ope.resize_V_array(v_info, new_asize));
        }

        //  Change V info of V Linklist format
        //  input 
        //      id : VID
        //  Return Value:
        //                  0(success)
        //                  -1 (error)
        public int resize_V_Linklist(uint id, int new_size)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null) return (-1);

            // Only entries whose format is 0 can be resized here, and any other format returns -1.
            if (v_info.format != HSMS.ICODE_L) return (-1);

            return (class_V_ope.resize_V_Linklist(v_info, new_size));
        }
        // inset VID to V Linklist
        public int add_V_Linklist(uint id, uint link_id)
        {
            TV_INFO v_info = get_TV_INFO(id);
            // The lookup result is passed on without a null check, so an unknown VID reaches
            // class_V_ope.add_V_Linklist as null.
            return (class_V_ope.add_V_Linklist(v_info, link_id));
        }
        // inset VID to V Linklist
        public int set_V_Linklist(uint id, uint link_id, int pos)
        {
            TV_INFO v_info = (get_TV_INFO(id));
            return (class_V_ope.set_V_Linklist(v_info, link_id, pos));
        }

        //  set VIDs to V list
        //  input : 
        //      id  : VID of V list
        //      vid_list : set VID list
        //      size : number of vid_list
        //  return : set array size
        public int set_V_Linklist_all(uint id, uint[] vid_list, int size)
        {
            // A null list is refused before the lookup. An unknown VID is passed on as null, as in
            // add_V_Linklist.
            if (vid_list == null) return -1;

            TV_INFO v_info = get_TV_INFO(id);

            return (class_V_ope.set_V_Linklist_all(v_info, vid_list, size));
        }

        //  V-ID allocation cancellation (the information that corresponds is all deleted)
        public void delete_all_id()
        {
            // Relies on entries filling indices 0 to id_count-1. delete must run before
            // hash_tab_delete, because delete finds the entry through hash_tab. The slot is set to
            // null afterwards.
            for (int ii = 0; ii < this.id_count; ii++)
            {
                this.delete(this.vid_list[ii]);
                hash_tab.hash_tab_delete(ii, this.vid_list[ii]);

                v_info_tab[ii] = null;
            }
            this.id_count = 0;

            for (int ii = 0; ii < this.max_count - 1; ii++)
            {
                this.index_id_list[ii] = ii + 1;
            }
            if (this.max_count > 0) this.index_id_list[this.max_count - 1] = -1;
            this.top_ptr = 0;
            this.bottom_ptr = this.max_count - 1;
            this.free_count = this.max_count;
        }
        //  memory void V information
        public void delete(uint id)
        {
            // Clears the contents only, and the VID stays mapped to its index.
            TV_INFO v_info = this.get_TV_INFO(id);

            if (v_info != null) v_info.clear();
        }
        //  set limit information struct
        //      id : VID
        //  returun: 0 (success)
        //          -1 (error)
        public int set_limit_info(uint id, TLIMIT_INFO info)
        {
            int ret = 0;

            ret = class_V.set_limit_info(id, info);

            return ret;
        }

        // get limit information by VID 
        //      id : VID
        //     info: get infomation.
        //  returun:    0 : success
        //              -1: error
        public int get_limit_info(uint id, ref TLIMIT_INFO info)
        {
            int ret = 0;

            ret = class_V.get_limit_info(id, ref info);

            return ret;
        }
        // delete limit information by VID 
        //      id : VID
        //  returun:    0 : success
        //              -1: error
        public int del_limit_info(uint id)
        {
            return (class_V.del_limit_info(id));
        }
        /// <summary>
        /// 0 means running, 1 means stop requested, 2 means the clock loop has finished. Static, so
        /// all instances share one value.
        /// </summary>
        private static int abort_flag = 0;
        /// <summary>
        /// Set to 1 by the clock thread on entry and back to 0 as its last step. Read through
        /// get_active_flag.
        /// </summary>
        private static int active_flag = 0;
    }
}
