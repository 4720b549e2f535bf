/*
 * Routes reads and writes of variables, addressed by a numeric id, to one of three stores:
 * EngAPI.M_EC, M_SV and M_DV. The store is chosen by a category code that put_v_categ records in a
 * static hash table. Most accessors first turn the id into a TV_INFO through get_TV_INFO, then
 * read or write that entry's native buffers (value, last_value, nominal, min, max) while holding
 * one static monitor, syncObject, which is shared by all three categories. The pointer form of
 * set_value also checks the range, flags the category's v_change, keeps a copy of the old value
 * and can run a limit check. The typed overloads wrap a scalar in a temporary native buffer, pass
 * it to the pointer form and free it afterward; negative return codes mean failure.
 */
using System;


namespace CYVADOR
{
    /// <summary>
    /// Every member is static and the constructor does nothing, so an instance of this class
    /// carries no state; callers use the class name directly.
    /// </summary>
    public class class_V
   {
        /// <summary>
        /// Maps each registered id to its category code. put_v_categ fills it and get_v_categ reads
        /// it, and get_TV_INFO depends on it. An id missing from this table cannot be reached
        /// through any accessor in this class, even if one of the three stores holds it.
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin();
        /// <summary>
        /// The single lock taken by get_mutex and released by rls_mutex for all three categories.
        /// Monitor is reentrant for the same thread, so nested entry does not deadlock, but every
        /// Enter must be matched by exactly one Exit on every return path.
        /// </summary>
        public static object syncObject = new object();

        public class_V()
        {

        }
          //register variable      
        public static bool put_v_categ(uint id, int categ)
        {
            // The boolean comes straight from put_id_x. categ is not checked against the three
            // known category codes here, so an unknown code is stored and later makes get_TV_INFO
            // fall through its switch and return null.
            return hash_tab.put_id_x(id, categ);

        }


        //return -1 fail
        public static int get_v_categ(uint id)
        {
            // val is written only when the lookup succeeds. Because -1 signals "not registered", a
            // valid category code must be non-negative, or get_TV_INFO's categ < 0 test would
            // treat it as missing.
            int val = 0;
            if (hash_tab.get_id_x(id, ref val) == false)
                return -1;
            return val;
        }

        //lock eng data
        public static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }
        //unlock eng data
        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        /// <summary>
        /// Sums the three stores' get_id_count results on every read; nothing is cached.
        /// get_id_name_list compares the caller's buffer size against this total.
        /// </summary>
        public static int id_count
        { get {
            return (EngAPI.M_EC.get_id_count() + EngAPI.M_SV.get_id_count() + EngAPI.M_DV.get_id_count());
        } }

        /// <summary>
        /// Two-step lookup: id to category through hash_tab, then category to store. It returns
        /// null for an unregistered id and for a category code that matches none of the three
        /// cases. It runs without taking syncObject, and most callers in this class do the lookup
        /// before they lock.
        /// </summary>
        public static TV_INFO get_TV_INFO(uint id)
        {
            int categ = get_v_categ(id);
            if (categ < 0) return null;
            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    return EngAPI.M_EC.get_TV_INFO(id);

                case TV_INFO.CATEG_SV:
                    return EngAPI.M_SV.get_TV_INFO(id);

                case TV_INFO.CATEG_DV:
                    return EngAPI.M_DV.get_TV_INFO(id);
            }
            return null;
        }

        /// <summary>
        /// Fails with -1 only when the id cannot be resolved. Otherwise it returns whatever
        /// TV_INFO.copy returns, with the copy from info into the entry done under the lock.
        /// </summary>
        public static int set(uint id, TV_INFO info)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            get_mutex();
            int ret=TV_INFO.copy(ref vinfo, info);
            rls_mutex();
            return ret;

        }

        /// <summary>
        /// Mirror of set: the resolved entry is the source and the caller's info is the
        /// destination, so the caller's object is filled from the shared entry while the lock is
        /// held.
        /// </summary>
        public static int get(uint id, ref TV_INFO info)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            get_mutex();
            int ret=TV_INFO.copy(ref info, vinfo);
            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Reads one field without the lock. The empty-string failure value means an unknown id
        /// cannot be told apart from an entry whose name is empty.
        /// </summary>
        public static string get_name(uint id)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return "";

            return vinfo.name;
        }
   
        /// <summary>
        /// -1 is the failure value, so callers must not expect a format code of -1 from a
        /// registered id.
        /// </summary>
        public static int get_format(uint id)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return vinfo.format;
        }

        /// <summary>
        /// Returns asize, the current element count, not max_asize. check_format uses the latter as
        /// its upper bound for writes.
        /// </summary>
        public static int get_size(uint id)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return vinfo.asize;
        }

        /// <summary>
        /// Same lookup-then-field pattern as get_name, and an empty result is just as ambiguous.
        /// </summary>
        public static string get_units(uint id)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return "";

            return vinfo.units;
        }

        //////////////////////// set_value ////////////////////////////////////////////////////

        static int[] check_list = new int[32];
        /// <summary>
        /// check_list and check_count are shared scratch state for set_limit_info and
        /// check_limit_id. set_limit_info resets check_count to zero, and check_limit_id appends
        /// each distinct id once, so afterwards check_count is the number of distinct ids seen.
        /// </summary>
        static int check_count = 0;

        /// <summary>
        /// The main write path. The overloads that take one scalar and no position end up here. The
        /// order is: resolve the id, range-check the new value, take the lock, detect a change
        /// against the stored value, save the old value into last_value, swap in the new buffer,
        /// optionally run limit checks, then release the lock.
        /// </summary>
        public static int set_value(uint id, IntPtr value)
        {
            // flag becomes 1 only when an earlier value existed and differs from the new one; it
            // gates the limit check further down.
            int flag = -1;
            IntPtr iptr = (IntPtr)0;
            TV_INFO vinfo = get_TV_INFO(id);
            // A zero pointer is rejected before the range check, so class_V_ope.check_val_min_max
            // never sees it.
            if (vinfo == null || value == (IntPtr)0) return -1;

            
            // Only the results -2 and -3 reject the write. Every other result, including any other
            // negative value, lets the write go on. ret is reused below for the store result.
            int ret = class_V_ope.check_val_min_max(vinfo, value);
            if (ret == -2 || ret == -3) return -1;          //check max_value,min_value

            // The lock is taken only after the lookup and the range check, so those two steps read
            // the entry unlocked.
            get_mutex();
            iptr = vinfo.value;

            // First write to an entry: it always counts as a change, but flag stays -1. So no
            // last_value copy and no limit check happen on the first write.
            if (iptr == (IntPtr)0)
            {
                set_v_change_flag(vinfo.categ, 1);          //set change_flag = 1 
            }
            else if (class_Reserved_V.check_clock_svid(vinfo.vid) != 0)         //except clock svid, if value change then set change_flag = 1 
            {
                // Reached only when a value is already stored and check_clock_svid returns nonzero
                // for the vid. When it returns 0, this whole branch is skipped, so that id never
                // touches the change flag, last_value or the limit check. A nonzero compare result
                // means the old and new buffers differ for this format and asize.
                int ret_val = TV_INFO.compare_vdval(iptr, value, vinfo.format, vinfo.asize);
                if (ret_val != 0)
                {
                    set_v_change_flag(vinfo.categ, 1);      //set change_flag = 1 

                    //check old value 
                    if (vinfo.last_value != (IntPtr)0) DSH_Malloc.FreeMemory(vinfo.last_value);

                    vinfo.last_value = class_data_lib.PtrToFormatData(vinfo.value, vinfo.format, vinfo.asize,654321);
                    flag = 1;
                }
            }

            // The old buffer is released and the field zeroed before vinfo.set_value stores the
            // new one. The caller keeps ownership of value, which is why the typed overloads free
            // their temporary buffer after this returns.
            DSH_Malloc.FreeMemory(vinfo.value);
            vinfo.value = (IntPtr)0;
            // ret now holds the store result, not the range-check result, and this is what the
            // method returns.
            ret=vinfo.set_value(value);

            // Limits are evaluated only when the store succeeded, the value changed, and
            // get_control_side() is SIDE_EQ. The check gets the new value through vinfo and the
            // previous one through last_value.
            if (ret == 0 && flag == 1 && EngAPI.get_control_side() == class_const.SIDE_EQ)
            {
                // Runs while the lock is still held, so the limit code sees the new value and
                // last_value without interference from other writers.
                class_LimitLib.do_v_limit_check(vinfo.vid, vinfo, vinfo.last_value);
            }

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Sets the static v_change of the class matching the category. An unrecognised category is
        /// ignored. Within this file it is only ever called with 1; nothing here resets the flag to
        /// 0.
        /// </summary>
        static void set_v_change_flag(int categ, int flag)
        {
            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    class_EC.v_change = flag;
                    break;

                case TV_INFO.CATEG_SV:
                    class_SV.v_change = flag;
                    break;

                case TV_INFO.CATEG_DV:
                    class_DV.v_change = flag;
                    break;
            }

        }

        /// <summary>
        /// Only entries of format ICODE_A accept a string. The text is converted to a native
        /// buffer, sent through the pointer form so it gets the same change tracking and range
        /// check, and the temporary buffer is freed afterward whatever the result.
        /// </summary>
        public static int set_value(uint id, string value)
        {
            if (value == null) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            if (vinfo.format != HSMS.ICODE_A) return -1;

            int ret = 0;
            IntPtr t = DSH_Malloc.StrToTasmMem(value, 2521);
            string ss = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(t);
            ret=set_value(id, t);
            DSH_Malloc.FreeMemory(t);
            return ret;
        }

        //////////////////////////int/////////////////////////////////////////////7
        public static int set_value(uint id, bool value)
        {
            // Unlike the other scalar overloads, this one allocates one byte up front instead of
            // letting set_value_to_ptr allocate. Convert.ToByte maps true to 1 and false to 0.
            IntPtr iptr = DSH_Malloc.AllocMem(1, 7300);
            byte data = Convert.ToByte(value);
            class_data_lib.set_value_to_ptr(ref iptr, data);
            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }
        public static int set_value(uint id, sbyte value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            // set_value_to_ptr receives a zero pointer by ref and is expected to fill it with a
            // buffer. The buffer is freed after the call.
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }
        public static int set_value(uint id, byte value)
        {
            // The cast is unchecked in the default context: 200 becomes -56 with the same bit
            // pattern 0xC8, and it is written through the sbyte overload.
            return set_value(id, (sbyte)value);
        }

        public static int set_value(uint id, short value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }
        public static int set_value(uint id, ushort value)
        {
            // Same bit-preserving cast as the byte overload: 40000 becomes -25536 and goes through
            // the short path.
            return set_value(id, (short)value);
        }
        public static int set_value(uint id, int value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }
        public static int set_value(uint id, uint value)
        {
            // Unchecked cast: 3000000000 becomes -1294967296 with the same 32 bits, then goes
            // through the int path.
            return set_value(id, (int)value);
        }

        public static int set_value(uint id, long value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }
        public static int set_value(uint id, ulong value)
        {
            // Values above long.MaxValue keep their 64 bits but read as negative in the long path.
            return set_value(id, (long)value);
        }

        public static int set_value(uint id, float value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);

            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }

        public static int set_value(uint id, double value)
        {
            IntPtr iptr;
            iptr = (IntPtr)0;
            class_data_lib.set_value_to_ptr(ref iptr, value);

            int ret = set_value(id, iptr);
            DSH_Malloc.FreeMemory(iptr);
            return ret;
        }


        //////////size +pos check ////////////////////////////////
        public static int check_format(uint id, int format, int size)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            //check format
            if (vinfo.format != format) return -1;
            //check size
            if (size > vinfo.max_asize) return -1;

            return 0;
        }

        public static int check_num_format(int fmt)
        {
            // Text (A) and list (L) formats count as non-numeric; every other format code returns
            // 0.
            if (fmt == HSMS.ICODE_A || fmt == HSMS.ICODE_L)
                return (-1);
            return (0);
        }

        public static int check_min_max_format(int fmt)
        {
            // Like check_num_format, but BOOLEAN is also excluded, because a range check makes no
            // sense for it.
            if (fmt == HSMS.ICODE_A || fmt == HSMS.ICODE_L ||
                 fmt == HSMS.ICODE_BOOLEAN)
                return (-1);
            return (0);
        }


        /// <summary>
        /// Partial write of a buffer. Unlike the scalar pointer form, it does no range check, no
        /// change flag, no last_value copy and no limit check.
        /// </summary>
        public static int set_value(uint id, IntPtr value, int size)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            // size may not exceed the current asize; -2 distinguishes this from an unknown id
            // (-1).
            if (size > vinfo.asize) return -2;

            get_mutex();
            int ret = vinfo.set_value(value, size);
            rls_mutex();

            if (ret < 0) return ret;

            // Worked case: asize 10 and size 4 gives 1 when the store succeeds; size 10 returns
            // the store's own non-negative result.
            if (vinfo.asize > size) ret = 1;    //정의된 array size와 상위에서 설정한. size가 다를 경우. caller에서 size직접 확인구현하지 않도록..
            return ret;
        }

        public static int set_value(uint id, string value, int size)
        {
            // Always returns -1 without resolving the id.
            return -1;
        }

        /// <summary>
        /// The array forms lock first, then resolve the id. The lookup result goes to class_V_ope
        /// without a null test here, so that method alone decides how an unknown id and an
        /// oversized size are reported.
        /// </summary>
        public static int set_value(uint id, bool[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, sbyte[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, byte[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Same lock-lookup-delegate pattern as the bool[] form; the element type of value picks
        /// the class_V_ope overload.
        /// </summary>
        public static int set_value(uint id, short[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, ushort[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, int[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, uint[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, long[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, ulong[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Same pattern again. Whatever class_V_ope returns is passed back unchanged, including any
        /// positive value.
        /// </summary>
        public static int set_value(uint id, float[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, double[] value, int size)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, size);

            rls_mutex();
            return ret;
        }


        //size == 1 , ptr
        public static int set_value(uint id, int pos, IntPtr value)
        {
            // An id that does not exist returns -1.
            get_mutex();

            // Here the lookup happens inside the lock, so the early return below has to release it
            // first.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null)
            {
                // Without this release, a failed lookup would leave syncObject held and block
                // every later accessor.
                rls_mutex();
                return -1;
            }
            // The range of pos is left to TV_INFO.set_value. No change tracking or limit check
            // happens on this path.
            int ret = (vinfo.set_value(pos, value));

            rls_mutex();
            return ret;
        }

        //size == 1 , string
        public static int set_value(uint id, int pos, string value)
        {
            // Always returns -1.
            return -1;
        }


        //size == 1 , bool
        public static int set_value(uint id, bool value, int pos)
        {
            // The (id, value, pos) argument order sets these apart from the (id, pos, IntPtr)
            // form: set_value(id, 5, 2) binds to the int-value overload, writing 5 at position 2.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;

        }

        public static int set_value(uint id, sbyte value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }


        /// <summary>
        /// The byte overload passes the value unchanged, unlike the non-positional byte form, which
        /// casts to sbyte.
        /// </summary>
        public static int set_value(uint id, byte value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, short value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, ushort value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// As with the other positional forms, a null lookup result is passed on, and class_V_ope
        /// decides the outcome.
        /// </summary>
        public static int set_value(uint id, int value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, uint value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, long value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, ulong value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }

        public static int set_value(uint id, float value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }
        public static int set_value(uint id, double value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.set_value(vinfo, value, pos);

            rls_mutex();
            return ret;
        }



        /////get_value////////////////////////////////////

        public static int get_value(uint id, ref IntPtr value)
        {
            // Any non-negative result is reduced to 0, so callers see only 0 for success or a
            // negative code. The lookup happens inside the lock here.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value);

            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref string value)
        {
            int ret = 0;

            // Unlike the pointer form, the id is resolved before the lock is taken; only the read
            // goes under it.
            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref bool value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            // Each scalar read picks a class_V_ope helper by bit width (bool, 8, 16, 32, 64).
            // Signed and unsigned share a helper name and are told apart by the ref type.
            ret = class_V_ope.get_value_bool(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }
        public static int get_value(uint id, ref sbyte value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_8(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref byte value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            // Overload resolution on ref byte picks the unsigned 8-bit get_value_8 variant.
            ret = class_V_ope.get_value_8(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref short value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_16(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref ushort value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_16(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref int value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            // Positive helper results are reduced to 0 below; negative failure codes pass through.
            ret = class_V_ope.get_value_32(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref uint value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_32(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref long value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_64(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }
        public static int get_value(uint id, ref ulong value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();
            ret = class_V_ope.get_value_64(vinfo, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref float value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            // The float and double reads check for a null entry themselves. They read vinfo.value
            // directly through get_ptr_to_value, with no format check, instead of going through
            // class_V_ope.
            if (vinfo == null) return -1;

            get_mutex();
            ret = class_data_lib.get_ptr_to_value(vinfo.value, ref value);
            rls_mutex();
            if (ret >= 0) ret = 0;
            return ret;
        }

        public static int get_value(uint id, ref double value)
        {
            int ret = 0;

            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            get_mutex();
            // The stored buffer is read as a double whatever the entry's format, so callers should
            // match the format before using this overload.
            ret = class_data_lib.get_ptr_to_value(vinfo.value, ref value);
            rls_mutex();

            if (ret >= 0) ret = 0;

            return ret;
        }


        //////////size +pos check ////////////////////////////////
        public static int check_get_format(uint id, int format, int size)
        {
            // A read pre-check with four conditions: the format matches, a buffer exists, and
            // min_asize <= size <= asize. Example: with min_asize 1 and asize 8, size 0 fails, 8
            // passes and 9 fails.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            //check format
            if (vinfo.format != format) return -1;
            //check ptr
            if (vinfo.value == (IntPtr)0) return -1;
            //check size
            if (size < vinfo.min_asize) return -1;
            if (size > vinfo.asize) return -1;
            return 0;
        }
        public static int get_value(uint id, IntPtr value, int size)
        {
            // The lookup happens before the lock, and the result goes unchecked to class_V_ope,
            // which returns its own code unchanged.
            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            int ret = class_V_ope.get_value(vinfo, value, size);
            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, bool[] value, int size)
        {
            // ICODE_BOOLEAN is the format bool arrays are checked against here. Each typed array read
            // below has its own format code. The caller's array must hold at least size elements.
            if (check_get_format(id, HSMS.ICODE_BOOLEAN, size) < 0) return -1;

            // The id is resolved a second time after check_get_format has passed, outside the
            // lock. The copy itself runs under it.
            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            // copy_memory is used for element types that Marshal.Copy has no overload for (bool,
            // sbyte, ushort, uint, ulong). Marshal.Copy covers byte, short, int, long, float and
            // double.
            class_data_lib.copy_memory(vinfo.value, value, size);
            rls_mutex();
            return 0;
        }
        public static int get_value(uint id, sbyte[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_I1, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            class_data_lib.copy_memory(vinfo.value, value, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, byte[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_U1, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            // Marshal.Copy counts elements, not bytes: size elements are copied from the native
            // buffer into the array starting at index 0.
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, short[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_I2, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            // For short[] this moves 2 * size bytes. check_get_format has already limited size to
            // asize.
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }
        public static int get_value(uint id, ushort[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_U2, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            class_data_lib.copy_memory(vinfo.value, value, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, int[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_I4, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }
        public static int get_value(uint id, uint[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_U4, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            class_data_lib.copy_memory(vinfo.value, value, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, long[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_I8, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, ulong[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_U8, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            class_data_lib.copy_memory(vinfo.value, value, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, float[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_F4, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }

        public static int get_value(uint id, double[] value, int size)
        {

            if (check_get_format(id, HSMS.ICODE_F8, size) < 0) return -1;

            TV_INFO vinfo = get_TV_INFO(id);
            get_mutex();

            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            rls_mutex();
            return 0;
        }

        //size == 1 , ptr
        public static int get_value(uint id, int pos, IntPtr value)
        {
            // List and text formats are rejected before the lock, because a single element at a
            // position does not apply to them. Everything else defers to TV_INFO.get_value for the
            // pos range.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            if (vinfo.format == HSMS.ICODE_L) return -1;
            if (vinfo.format == HSMS.ICODE_A) return -1;

            get_mutex();
            int ret = vinfo.get_value(pos, value);
            rls_mutex();
            return ret;

        }

        //size == 1 , string
        public static int get_value(uint id, string value, int pos)
        {
            // Always returns -1.
            return -1;
        }


        //size == 1 , bool
        public static int get_value(uint id, ref bool value, int pos)
        {
            // Positional reads lock before the lookup and return class_V_ope's result without
            // reducing it to 0, unlike the non-positional reads.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;

        }

        public static int get_value(uint id, ref sbyte value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref byte value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref short value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref ushort value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref int value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref uint value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }
        public static int get_value(uint id, ref long value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref ulong value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref float value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }

        public static int get_value(uint id, ref double value, int pos)
        {
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            int ret = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            return ret;
        }


        ///////////////////////check_value//////////////////////////////////////
        public static int check_value(uint id, IntPtr val)
        {
            // Compares the buffer against the entry's min and max, using its format and asize.
            // prilavel_check_min_max's result is returned as is; unlike set_value, this call only
            // tests and stores nothing.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            get_mutex();

            int ret = class_data_lib.prilavel_check_min_max(vinfo.format, val, vinfo.min, vinfo.max, vinfo.asize);
            rls_mutex();

            return ret;
        }


        public static int check_value(uint id, sbyte val)
        {
            // The value is checked against ICODE_I1 with size 1 first, then widened to short
            // before the temporary buffer is built; -5 stays -5.
            if (check_get_format(id, HSMS.ICODE_I1, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr((short)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }

        public static int check_value(uint id, byte val)
        {
            if (check_get_format(id, HSMS.ICODE_U1, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr(val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }


        public static int check_value(uint id, short val)
        {
            if (check_get_format(id, HSMS.ICODE_I2, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr(val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }
        public static int check_value(uint id, ushort val)
        {
            if (check_get_format(id, HSMS.ICODE_U2, 1) < 0) return -1;

            // Widened to int before it is wrapped, so 65535 keeps its positive value in the buffer
            // passed to the range check.
            IntPtr ival = class_data_lib.set_value_to_ptr((int)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }


        public static int check_value(uint id, int val)
        {
            if (check_get_format(id, HSMS.ICODE_I4, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr(val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }
        public static int check_value(uint id, uint val)
        {
            if (check_get_format(id, HSMS.ICODE_U4, 1) < 0) return -1;

            // Widened to long so that 3000000000 stays positive instead of turning negative
            // through an int reinterpretation.
            IntPtr ival = class_data_lib.set_value_to_ptr((long)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }


        public static int check_value(uint id, long val)
        {
            if (check_get_format(id, HSMS.ICODE_I8, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr(val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }
        public static int check_value(uint id, ulong val)
        {
            if (check_get_format(id, HSMS.ICODE_U8, 1) < 0) return -1;

            // Like the uint form, this one uses the long overload of set_value_to_ptr.
            IntPtr ival = class_data_lib.set_value_to_ptr((long)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }


        public static int check_value(uint id, float val)
        {
            if (check_get_format(id, HSMS.ICODE_F4, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr((float)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }

        public static int check_value(uint id, double val)
        {
            if (check_get_format(id, HSMS.ICODE_F8, 1) < 0) return -1;

            IntPtr ival = class_data_lib.set_value_to_ptr((double)val);
            int ret = check_value(id, ival);
            DSH_Malloc.FreeMemory(ival);

            return ret;
        }



        /////////////////nominal ///////////////////////////////////////////
        public static int set_nominal(uint id, IntPtr value)
        {
            // Locks before the lookup. On failure it returns -1 with the entry untouched, and the
            // lock is released on both paths through the single exit.
            int ret = 0;

            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null || value == (IntPtr)0)
                ret = -1;
            else
            {
                //put the value
                vinfo.nominal = class_data_lib.PtrToFormatData(value, vinfo.format, 1, 5565);
            }
            rls_mutex();

            return ret;
        }

        /// <summary>
        /// The nominal readers take no lock and leave the conversion to
        /// class_V_ope.get_nominal_value, chosen by the ref type.
        /// </summary>
        public static int get_nominal(uint id, ref IntPtr value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref string value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref bool value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);

        }

        public static int get_nominal(uint id, ref sbyte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref short value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            // The short overload reads vinfo.nominal directly through get_ptr_to_value instead of
            // class_V_ope, so it follows that helper's rules rather than get_nominal_value's.
            return class_data_lib.get_ptr_to_value(vinfo.nominal, ref value);
        }

        public static int get_nominal(uint id, ref ushort value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref int value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        public static int get_nominal(uint id, ref uint value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref long value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref ulong value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref float value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }

        public static int get_nominal(uint id, ref double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_nominal_value(vinfo, ref value);
        }


        /////////////////min///////////////////////////////////////////
        public static int get_min(uint id, ref IntPtr value)
        {
            // Like the nominal readers, the min readers take no lock and let class_V_ope convert
            // min into the caller's type.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref string value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref bool value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);

        }

        public static int get_min(uint id, ref sbyte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref short value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            // As with nominal, the short overload reads the raw min buffer directly.
            return class_data_lib.get_ptr_to_value(vinfo.min, ref value);
        }

        public static int get_min(uint id, ref ushort value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref int value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }
        public static int get_min(uint id, ref uint value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref long value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref ulong value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref float value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }

        public static int get_min(uint id, ref double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }


        /////////////////max///////////////////////////////////////////
        public static int get_max(uint id, ref IntPtr value)
        {
            // The max readers follow the same pattern, using vinfo.max.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref string value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref bool value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);

        }

        public static int get_max(uint id, ref sbyte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref short value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            // The short overload reads the raw max buffer directly, as for nominal and min.
            return class_data_lib.get_ptr_to_value(vinfo.max, ref value);
        }

        public static int get_max(uint id, ref ushort value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref int value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }
        public static int get_max(uint id, ref uint value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref long value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref ulong value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref float value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        public static int get_max(uint id, ref double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }

        ////////////////////////////////////////////////////////////////////////////
        public static int resize_V_array(uint vid, int new_size)
        {
            // ret starts at -1, so a category that matches none of the cases returns -1. The
            // resize itself is done by the owning store under the lock.
            int ret = -1;
            int categ = get_v_categ(vid);
            if (categ < 0) return -1;

            get_mutex();

            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    ret = EngAPI.M_EC.resize_V_array(vid, new_size);
                    break;
                case TV_INFO.CATEG_SV:
                    ret = EngAPI.M_SV.resize_V_array(vid, new_size);
                    break;
                case TV_INFO.CATEG_DV:
                    ret = EngAPI.M_DV.resize_V_array(vid, new_size);
                    break;
            }

            rls_mutex();
            return ret;
        }


        /// <summary>
        /// Same category dispatch as resize_V_array; the store's result is returned, or -1 when no
        /// case matches.
        /// </summary>
        public static int resize_V_Linklist(uint vid, int new_size)
        {
            int ret = -1;
            int categ = get_v_categ(vid);
            if (categ < 0) return -1;

            get_mutex();

            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    ret = EngAPI.M_EC.resize_V_Linklist(vid, new_size);
                    break;
                case TV_INFO.CATEG_SV:
                    ret = EngAPI.M_SV.resize_V_Linklist(vid, new_size);
                    break;
                case TV_INFO.CATEG_DV:
                    ret = EngAPI.M_DV.resize_V_Linklist(vid, new_size);
                    break;
            }

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Adds link_id through the owning store under the lock; an unregistered vid returns -1
        /// before locking.
        /// </summary>
        public static int add_V_Linklist(uint vid, uint link_id)
        {
            int ret = -1;
            int categ = get_v_categ(vid);
            if (categ < 0) return -1;

            get_mutex();

            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    ret = EngAPI.M_EC.add_V_Linklist(vid, link_id);
                    break;
                case TV_INFO.CATEG_SV:
                    ret = EngAPI.M_SV.add_V_Linklist(vid, link_id);
                    break;
                case TV_INFO.CATEG_DV:
                    ret = EngAPI.M_DV.add_V_Linklist(vid, link_id);
                    break;
            }

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Replaces the link at pos through the owning store. The range of pos is that store's
        /// concern.
        /// </summary>
        public static int set_V_Linklist(uint vid, uint link_id, int pos)
        {
            int ret = -1;
            int categ = get_v_categ(vid);
            if (categ < 0) return -1;

            get_mutex();

            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    ret = EngAPI.M_EC.set_V_Linklist(vid, link_id, pos);
                    break;
                case TV_INFO.CATEG_SV:
                    ret = EngAPI.M_SV.set_V_Linklist(vid, link_id, pos);
                    break;
                case TV_INFO.CATEG_DV:
                    ret = EngAPI.M_DV.set_V_Linklist(vid, link_id, pos);
                    break;
            }

            rls_mutex();
            return ret;
        }


        /// <summary>
        /// Passes the whole list and its size to the owning store in one locked call.
        /// </summary>
        public static int set_V_Linklist_all(uint vid, uint[] link_id_list, int size)
        {
            int ret = -1;
            int categ = get_v_categ(vid);
            if (categ < 0) return -1;

            get_mutex();

            switch (categ)
            {
                case TV_INFO.CATEG_EC:
                    ret = EngAPI.M_EC.set_V_Linklist_all(vid, link_id_list, size);
                    break;
                case TV_INFO.CATEG_SV:
                    ret = EngAPI.M_SV.set_V_Linklist_all(vid, link_id_list, size);
                    break;
                case TV_INFO.CATEG_DV:
                    ret = EngAPI.M_DV.set_V_Linklist_all(vid, link_id_list, size);
                    break;
            }

            rls_mutex();
            return ret;
        }

        public static int get_id_list(ref uint[] id_list)
        {
            // The array is sized to the total across the three stores, so the result has no spare
            // slots. Example: 3 EC ids and 2 SV ids give 5 entries, with EC at indexes 0-2 and SV
            // at 3-4. No lock is taken.
            int capa = EngAPI.M_EC.id_count + EngAPI.M_SV.id_count + EngAPI.M_DV.id_count;

            id_list = new uint[capa];
            int list_pos = 0;

            for (int i = 0; i < EngAPI.M_EC.id_count; i++)
            {
                id_list[list_pos] = EngAPI.M_EC.vid_list[i];
                list_pos++;
            }

            for (int i = 0; i < EngAPI.M_SV.id_count; i++)
            {
                id_list[list_pos] = EngAPI.M_SV.vid_list[i];
                list_pos++;
            }

            for (int i = 0; i < EngAPI.M_DV.id_count; i++)
            {
                id_list[list_pos] = EngAPI.M_DV.vid_list[i];
                list_pos++;
            }

            return capa;
        }

        /// <summary>
        /// The caller's arrays must hold at least id_count entries; otherwise -1. The scratch
        /// arrays are reused for each store, and list_pos carries on across stores so the results
        /// end up back to back in EC, SV, DV order.
        /// </summary>
        public static int get_id_name_list(uint[] id_list, string[] name_list, int list_size)
        {
            int capa = id_count;
            if (list_size < capa) return -1;         //list size error

            uint[] ec_id_list = new uint[list_size];
            string[] ec_name_list = new string[list_size];
            int list_pos = 0;

            int count = EngAPI.M_EC.get_id_name_list(ec_id_list, ec_name_list, list_size);
            for (int i = 0; i < count; i++)
            {
                id_list[list_pos] = ec_id_list[i];
                name_list[list_pos] = ec_name_list[i];
                list_pos++;
            }

            count = EngAPI.M_SV.get_id_name_list(ec_id_list, ec_name_list, list_size);
            for (int i = 0; i < count; i++)
            {
                id_list[list_pos] = ec_id_list[i];
                name_list[list_pos] = ec_name_list[i];
                list_pos++;
            }

            count = EngAPI.M_DV.get_id_name_list(ec_id_list, ec_name_list, list_size);
            for (int i = 0; i < count; i++)
            {
                id_list[list_pos] = ec_id_list[i];
                name_list[list_pos] = ec_name_list[i];
                list_pos++;
            }
            // Returns the total from id_count, not list_pos, so callers get the total count
            // whatever each store reported.
            return capa;
        }

        ////////////////////////////limit_info ///////////////////////////////////////////////////////
        public static int set_limit_info(uint vid, TLIMIT_INFO info)
        {
            // An empty limit list means "remove limits". Because del_limit_info always returns 0,
            // this also returns 0 for an unregistered vid.
            if (info.limitid_count == 0)            //if no limit id,delete current limit_info
            {
                del_limit_info(vid);
                return (0);
            }

            // Rejects duplicates before the lookup: ids {5, 7, 5} give check_count 2, which is not
            // 3, so the call returns -1.
            check_count = 0;
            for (int i = 0; i < info.limitid_count; i++)
                check_limit_id(info.limitid_list[i].limit_id);

            if (check_count != info.limitid_count) return -1;

            int ret = 0;
            TV_INFO vinfo = get_TV_INFO(vid);
            if (vinfo == null) return -1;

            get_mutex();

            // Any earlier limit is cleared before the format test, so formats that reject limits
            // still lose an existing limit object's contents.
            if (vinfo.limit != null) vinfo.limit.clear();
            // Formats L, A, J and BOOLEAN cannot carry limits and return -1. Every other format gets a
            // copy of info.
            switch (vinfo.format)
            {
                case HSMS.ICODE_L:
                case HSMS.ICODE_A:
                case HSMS.ICODE_J:
                case HSMS.ICODE_BOOLEAN:
                    ret = -1;
                    break;
                default:
                    TLIMIT_INFO.copy(ref vinfo.limit, info);
                    break;
            }
            rls_mutex();
            return ret;
        }

        /// <summary>
        /// Linear search through the first check_count entries. The id is appended only when it is
        /// not already present, so repeated ids never raise check_count.
        /// </summary>
        public static void check_limit_id(int id)
        {
            for (int i = 0; i < check_count; i++)
            {
                if (id == check_list[i]) return;
            }
            check_list[check_count++] = id;
        }

        /// <summary>
        /// -1 when the id is unknown and also when it has no limit, which that test checks before
        /// locking. Otherwise the limit data is copied into info under the lock.
        /// </summary>
        public static int get_limit_info(uint vid, ref TLIMIT_INFO info)
        {
            TV_INFO vinfo = get_TV_INFO(vid);
            if (vinfo == null) return (-1);

            if (vinfo.limit == null) return -1;

            get_mutex();
            TLIMIT_INFO.copy(ref info, vinfo.limit);
            rls_mutex();
            return (0);
        }

        /// <summary>
        /// Always returns 0. The entry's limit is cleared and then dropped, so get_limit_info later
        /// reports -1 for this vid.
        /// </summary>
        public static int del_limit_info(uint vid)
        {
            TV_INFO vinfo = get_TV_INFO(vid);
            get_mutex();
            if (vinfo != null)
            {
                if (vinfo.limit != null)
                {
                    vinfo.limit.clear();
                    vinfo.limit = null;
                }
            }
            rls_mutex();
            return (0);
        }

        public static int get_limit_vid_list(ref TVID_LIST vid_list)
        {
            // Uses the same format exclusions as set_limit_info (A, J, BOOLEAN, L). The array is
            // sized for every id, so slots past count stay 0; callers should read only count
            // entries.
            int capa = EngAPI.M_EC.id_count + EngAPI.M_SV.id_count + EngAPI.M_DV.id_count;

            vid_list.id_list = new uint[capa];
            int list_pos = 0;
            uint id;
            // This placeholder is replaced by the store's lookup on the first pass of any loop.
            TV_INFO vinfo = new TV_INFO();

            for (int i = 0; i < EngAPI.M_EC.id_count; i++)
            {
                id = EngAPI.M_EC.vid_list[i];
                vinfo = EngAPI.M_EC.get_TV_INFO(id);

                if ((vinfo.format != HSMS.ICODE_A) && (vinfo.format != HSMS.ICODE_J) && 
                    (vinfo.format != HSMS.ICODE_BOOLEAN) && (vinfo.format != HSMS.ICODE_L))
                    vid_list.id_list[list_pos++] = id;
            }

            for (int i = 0; i < EngAPI.M_SV.id_count; i++)
            {
                id = EngAPI.M_SV.vid_list[i];
                vinfo = EngAPI.M_SV.get_TV_INFO(id);

                if ((vinfo.format != HSMS.ICODE_A) && (vinfo.format != HSMS.ICODE_J) &&
                    (vinfo.format != HSMS.ICODE_BOOLEAN) && (vinfo.format != HSMS.ICODE_L))
                    vid_list.id_list[list_pos++] = id;
            }

            for (int i = 0; i < EngAPI.M_DV.id_count; i++)
            {
                id = EngAPI.M_DV.vid_list[i];
                vinfo = EngAPI.M_DV.get_TV_INFO(id);

                if ((vinfo.format != HSMS.ICODE_A) && (vinfo.format != HSMS.ICODE_J) &&
                    (vinfo.format != HSMS.ICODE_BOOLEAN) && (vinfo.format != HSMS.ICODE_L))
                    vid_list.id_list[list_pos++] = id;
            }

            vid_list.count = list_pos;
            return (list_pos);
        }

        //link vid

        public static int set_vid_list_all(uint vid, uint[] vid_list, int count)
        {
            // Only list-format (L) entries have link slots, and count may not exceed the capacity
            // link_v_size. The old links are cleared before the new ones are written, all under
            // the lock.
            TV_INFO vinfo = get_TV_INFO(vid);
            if (vinfo == null) return -1;

            if (vinfo.format != HSMS.ICODE_L) return -1;
            if (count > vinfo.link_v_size) return -1;

            int ret = 0;
            get_mutex();
            del_vid_list(vinfo);

            for (int i = 0; i < count; i++)
            {
                vinfo.link_vid_list[i] = vid_list[i];
                // get_name does not take the lock, so calling it while syncObject is held involves
                // no nested acquisition. It stores "" for a linked id that cannot be resolved.
                vinfo.link_vname_list[i] = get_name(vid_list[i]);
            }
            vinfo.link_v_count = count;

            rls_mutex();
            return ret;
        }

        /// <summary>
        /// pos must be below link_v_count, so this can only overwrite an existing link, never add
        /// one. The id and its resolved name are updated together.
        /// </summary>
        public static int set_vid_list(uint vid, uint vidx, int pos)
        {
            TV_INFO vinfo = get_TV_INFO(vid);
            if (vinfo == null) return -1;

            if (vinfo.format != HSMS.ICODE_L) return -1;
            if (pos >= vinfo.link_v_count) return -1;
            get_mutex();

            vinfo.link_vid_list[pos] = vidx;
            vinfo.link_vname_list[pos] = get_name(vidx);

            rls_mutex();
            return 0;
        }

        /// <summary>
        /// Takes no lock itself. set_vid_list_all calls it while holding syncObject. It blanks each
        /// used slot's id and name and sets the count to 0, but keeps the capacity link_v_size.
        /// </summary>
        public static void del_vid_list(TV_INFO vinfo)
        {
            if (vinfo.format != HSMS.ICODE_L) return;
            if (vinfo.link_vid_list == null || vinfo.link_v_size == 0) return;
            if (vinfo.link_v_count == 0) return;

            for (int i = 0; i < vinfo.link_v_count; i++)
            {
                vinfo.link_vid_list[i] = 0;
                vinfo.link_vname_list[i] = "";
            }
            vinfo.link_v_count = 0;
        }
    }
}
