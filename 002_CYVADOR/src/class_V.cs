/*
 * Resolves a numeric variable id to its TV_INFO record, then reads or writes that record's value,
 * nominal, limits, link list and alarm info. hash_tab maps the id to a category code, and
 * get_TV_INFO switches on that code to ask EngAPI.M_EC, M_SV or M_DV for the record; nearly every
 * public method starts with that lookup. Typed scalar setters pack their argument into unmanaged
 * memory and pass it to set_value(id, IntPtr). Array, indexed and most getter overloads hand the
 * record to class_V_ope or class_data_lib. Most value writes, resizes and link-list edits hold the
 * single static Monitor on syncObject through get_mutex and rls_mutex, while many plain reads run
 * without it, and most methods report -1 when the id has no category, the record is missing or the
 * format does not match.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{   
    /// <summary>
    /// Every method and field is static, so all callers share hash_tab and syncObject; the empty
    /// constructor creates an object with no state of its own.
    /// </summary>
    public class class_V
    {
        /// <summary>
        /// Shared id-to-category table that put_v_categ fills and get_v_categ reads. get_TV_INFO
        /// can find a record only after its id has been registered here.
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin();

        /// <summary>
        /// Lock object behind get_mutex and rls_mutex. Monitor is reentrant, so a thread that
        /// already holds it may enter again. Each Enter needs a matching Exit on the same thread:
        /// an Enter without an Exit leaves every other locked caller blocked, and an Exit from a
        /// thread that does not own the lock throws SynchronizationLockException.
        /// </summary>
        public static Object syncObject = new Object();
        public class_V() { }

        //
        //정보제공 변수 ID 관리
        //4만개 바이너리 해쉬 테이블에서 O(n)만에 검색
        //
        public static bool put_v_categ(UInt32 id, Int32 categ)
        {
            // The boolean from put_id_cx is passed back unchanged. The stored code must be one of
            // the TF_V_CATEG values that get_TV_INFO switches on; any other code registers the id,
            // but later lookups for it return null.
            return hash_tab.put_id_cx(id, categ);
        }

        public static Int32 get_v_categ(UInt32 id)
        {
            // categ is filled through ref only on a hit; on a miss -1 is returned instead. Callers
            // test categ < 0, so a category stored as a negative number behaves exactly like an
            // unregistered id.
            Int32 categ = 0;
            //
            //id, index
            //
            if (hash_tab.get_id_x(id, ref categ) == true)
                return categ;
            else
                return -1;
        }

        /// <summary>
        /// Blocks until this thread owns syncObject. Callers pair it with rls_mutex around the
        /// lookup and the change they make, so two locked callers never work on a record at the
        /// same time.
        /// </summary>
        public static void get_mutex()
        {
             System.Threading.Monitor.Enter(syncObject);
        }

        /// <summary>
        /// Releases one level of ownership taken by get_mutex. Calling it without an earlier
        /// get_mutex on the same thread throws.
        /// </summary>
        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        public static Int32 get_id_count()
        {
            // Sum of the three category counts; for example, 120, 40 and 15 give 175.
            // get_id_name_list uses this total as the smallest list size it accepts.
            return (EngAPI.M_EC.get_id_count() + EngAPI.M_SV.get_id_count() + EngAPI.M_DV.get_id_count());
        }

        //-----------------------------------------------------------------
        //    ID ==>  TV_INFO 가져오기
        //-----------------------------------------------------------------
        public static TV_INFO get_TV_INFO(UInt32 id)
        {
            // Two-step lookup: the category comes from hash_tab, then the matching EngAPI store
            // returns the record. For an id registered with V_SV, only EngAPI.M_SV.get_TV_INFO is
            // asked. No lock is taken here; methods that change the record take syncObject
            // themselves.
            Int32 categ = get_v_categ(id);

            // A negative category means hash_tab has no entry for the id, so no store is asked at
            // all.
            if (categ < 0)
                return null;

            switch (categ)
            {                
                case (Int32)TF_V_CATEG.V_EC:
                    return EngAPI.M_EC.get_TV_INFO(id);                    
                case (Int32)TF_V_CATEG.V_SV:
                    return EngAPI.M_SV.get_TV_INFO(id);                    
                case (Int32)TF_V_CATEG.V_DV:
                    return EngAPI.M_DV.get_TV_INFO(id);
            }

            // Reached when the id is registered with a code that matches none of the three cases.
            // Callers then see the same null as for an unknown id.
            return null;
        }
        //-----------------------------------------------------------------
        //
        //    정보변수 정보 관련
        //    MMI    
        //
        //------------------------------------------------------------------

        //
        //id를 입력하면 TV_INFO를 통해 정보데이터를 넣어준다.
        //
        public static Int32 set(UInt32 id, TV_INFO info)
        {
            // The stored record is the first, ref argument of TV_INFO.copy and the caller's info
            // is the second, the reverse of get below. The result of copy is returned as is, and
            // no lock is taken.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return TV_INFO.copy(ref vinfo, info);
        }

        public static Int32 get(UInt32 id, ref TV_INFO info)
        {
            // Here the caller's info is the first, ref argument and the stored record the second,
            // so data flows from the store into the caller. -1 means the id did not resolve.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return TV_INFO.copy(ref info, vinfo);
        }

        public static string get_name(UInt32 id)
        {
            // An unknown id gives an empty string rather than null; set_vid_list_all and
            // set_vid_list store that string as the linked name.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return "";
            return vinfo.name;
        }

        //
        //변수의 형식을 알아낸다. 상으로 경보여부, 관계식 전개할때. 
        //getvformat()
        //어셈블러를 통해 연산할때 필요
        //
        public static Int32 get_format(UInt32 id)
        {
            // Returns the TF_PRILAVEL_DATATYPE code stored for the variable. check_format,
            // check_get_format and the text getters compare against this same field.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return vinfo.format;
        }

        //변수의 크기
        public static Int32 get_size(UInt32 id)
        {
            // asize is the element count that set_value(id, IntPtr, size) and check_get_format
            // compare sizes against. An unknown id gives -1.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;
            return vinfo.asize;
        }
        //단위 얻기
        public static string get_units(UInt32 id)
        {
            // An unknown id gives an empty string, as get_name does.
            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return "";
            return vinfo.units;
        }
        //---------------------------------------------------------------------
        //
        //변수에 값을 넣기 : set_data_to_hs(), GUI
        //
        //-----------------------------
        //스칼라 값 set안쓸거니까 
        //문자열 long
        //
        public static Int32 set_value(UInt32 id, IntPtr value)
        {
            // Stays 0 unless a changed value is detected below. It is never returned; it only
            // decides whether the limit check runs after the store.
            Int32 ret = 0;
            // Overwritten from vinfo.value under the lock before it is used.
            IntPtr old_value = new IntPtr();
            TV_INFO vinfo = get_TV_INFO(id);

            // Rejected before any lock is taken, so an unknown id or a zero pointer never waits on
            // syncObject.
            if (vinfo == null || value == IntPtr.Zero)
            {
                return -1;
            }

            //LIMIT 최대 최소 점검
            Int32 logic = class_V_ope.check_val_min_max(vinfo, value);
            // Only -2 and -3 from check_val_min_max stop the write; any other result, other
            // negatives included, lets it continue. The check runs before get_mutex, so it reads
            // the limits without holding syncObject.
            if (logic == -2 || logic == -3)
            {
                //1. 타입이 넘버가 아닌 경우
                //2. 최소 최대치 초과한 경우
                return -1;
            }

            // Held from reading the current pointer through the limit check. No other locked
            // caller can then free or replace vinfo.value in between.
            get_mutex();

            // Only the pointer is copied. The memory it points to is freed further down, so
            // old_value must not be read after that point.
            old_value = vinfo.value;

            // A zero pointer means no value has been stored yet. Marking the category changed here
            // leaves ret at 0, and that is what skips the limit check further down.
            if (old_value == IntPtr.Zero)
            {
                //처음 변경되는 값이라면.....리미트 체크 안한다.
                set_v_change_flag(vinfo.categ, (Int32)TF_V_CHANGE_FLAG.V_CHANGE);      //변수 컨테이너 변경
            }
            else
            {
                // Change detection runs only when check_clock_svid returns non-zero for this vid.
                // When it returns 0, neither the change flag nor last_value is touched, but the
                // new value is still stored below.
                if (class_Reserved_V.check_clock_svid(vinfo.vid) != 0)
                {
                    // compare_vdval compares the old and new buffers using the variable's format
                    // and asize. Non-zero means they differ; zero means the write repeats the
                    // current value and nothing is flagged.
                    Int32 ret_value = TV_INFO.compare_vdval(old_value, value, vinfo.format, vinfo.asize);
                    if (ret_value != 0)
                    {
                        // Only a real difference marks the category's v_change. Rewriting the same
                        // value leaves the flag as it was.
                        set_v_change_flag(vinfo.categ, (Int32)TF_V_CHANGE_FLAG.V_CHANGE);      //변수 컨테이너 변경                        
                        //
                        //last value 처리
                        //
                        if (vinfo.last_value != IntPtr.Zero)
                        {
                            // The previous snapshot is released before it is replaced, so each
                            // write that detects a change frees exactly one older last_value.
                            PRILAVEL_Malloc.FreeMemory(vinfo.last_value);
                        }

                        // last_value becomes a fresh copy of the value being replaced, taken
                        // before vinfo.value is freed below. do_v_limit_check later receives it as
                        // the previous value to compare against; the last argument is passed
                        // through as is.
                        vinfo.last_value = class_data_lib.PtrToFormatData(vinfo.value, vinfo.format, vinfo.asize, 654321);
                        // Marks that a real change happened, so the limit check after the store
                        // may run.
                        ret = (Int32)TF_RET_VALUE.SIMULATOR_TIME_RESET_SET;
                    }
                }
            }

            // The current buffer is freed and the field is cleared before vinfo.set_value runs, so
            // on this path set_value always starts with vinfo.value at zero.
            PRILAVEL_Malloc.FreeMemory(vinfo.value);
            vinfo.value = IntPtr.Zero;
            //NOMINAL은 값 고정
            logic = vinfo.set_value(value);

            // The limit check needs both a successful store (logic 0) and a detected change. A
            // first write, a repeat of the current value, or a vid for which check_clock_svid
            // returned 0 all skip it, and so does any control side other than MMISIMULATOR.
            if (logic == 0 && ret == (Int32)TF_RET_VALUE.SIMULATOR_TIME_RESET_SET)
            {
                //경보 체크 MMI에서 수치값 변경....지역변수라서 걸림.
                if (EngAPI.get_control_side() == (Int32)SV.MMISIMULATOR)
                {
                    //경보점검
                    class_LimitLib.do_v_limit_check(vinfo.vid, vinfo, vinfo.last_value);
                }
            }

            // Released on every path that took the lock in this method; the early returns above
            // all happen before get_mutex.
            rls_mutex();

            // The caller gets the code from vinfo.set_value, not SIMULATOR_TIME_RESET_SET, so a
            // successful write reads the same whether or not a change was detected.
            return logic;            
        }

        /// <summary>
        /// Writes the static v_change of class_EC, class_SV or class_DV, chosen by the record's
        /// category code. A code outside the three cases changes nothing. The only caller in this
        /// class does this while holding syncObject.
        /// </summary>
        private static void set_v_change_flag(int categ, Int32 flag)
        {
            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    class_EC.v_change = flag;
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    class_SV.v_change = flag;
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    class_DV.v_change = flag;
                    break;
            }
        }
        //----------------------------
        //
        //STRING를 입력받아서 데이터 입력...버퍼에 넣자....그러면 삭제안하네...
        //
        public static Int32 set_value(UInt32 id, String value)
        {
            // A null string is refused before any lookup.
            if (value == null)
            {
                return -1;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            if (vinfo == null) return -1;

            //유형이 맞지 않으면 리턴
            if (vinfo.format != (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR)
            {
                // Only CHAR variables accept text. Every other format returns -1 before any memory
                // is allocated.
                return -1;
            }
                       
            Int32 ret = 0;
            // The text is copied into unmanaged memory so it can go through the same pointer path
            // as the numeric setters. The second argument is passed through as is.
            IntPtr val = PRILAVEL_Malloc.StrToTasmMem(value, 2521);
                        
            // Uses the full scalar path: the min/max call, change detection and the limit check
            // all apply to text writes too.
            ret = set_value(id, val);
            // The temporary buffer is freed whatever set_value returned.
            PRILAVEL_Malloc.FreeMemory(val);

            return ret;
        }               
        //----------------------------
        //
        //BOOL변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Boolean value)
        {
            // A one-byte unmanaged buffer holds the boolean. The second argument is passed through
            // as is.
            IntPtr val = PRILAVEL_Malloc.AllocMem(1, 7300);
            // Convert.ToByte maps true to 1 and false to 0, so the stored byte is always 0 or 1.
            byte bm = Convert.ToByte(value);

            class_data_lib.set_value_to_ptr(ref val, bm);

            // Uses the scalar pointer path, so check_val_min_max and change detection also run for
            // booleans. The buffer is freed on the next line whatever the result.
            Int32 logic = set_value(id, val);
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //SBYTE변수 입력하기
        //
        public static Int32 set_value(UInt32 id, SByte value)
        {
            // Starts as a zero pointer. set_value_to_ptr receives it by ref and supplies the
            // buffer that set_value reads and FreeMemory later releases.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            // Same scalar path as the boolean setter. The freeing on the next line runs after
            // success and failure alike.
            Int32 logic = set_value(id, val);
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //UBYTE변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Byte value)
        {
            // The cast keeps the bit pattern: in an unchecked context 200 becomes -56, so the byte
            // handed to the SByte setter is the same one the caller passed.
            Int32 logic = set_value(id, (SByte)value);

            return logic;
        }
        //----------------------------
        //
        //INT16변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Int16 value)
        {
            // Same pattern as the SByte setter, with a two-byte value written by set_value_to_ptr.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            Int32 logic = set_value(id, val);
            // Freed after every call, whatever set_value returned.
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //UINT16변수 입력하기
        //
        public static Int32 set_value(UInt32 id, UInt16 value)
        {
            // Reinterpreted as Int16 with the same 16 bits, so 40000 becomes -25536, then stored
            // through the Int16 setter.
            Int32 logic = set_value(id, (Int16)value);

            return logic;
        }
        //----------------------------
        //
        //INT변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Int32 value)
        {
            // Same pattern as the SByte setter, with a four-byte Int32.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            Int32 logic = set_value(id, val);
            // Freed after every call, whatever set_value returned.
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //UINT변수 입력하기
        //
        public static Int32 set_value(UInt32 id, UInt32 value)
        {
            // Reinterpreted as Int32 with the same 32 bits, so 3000000000 becomes -1294967296,
            // then stored through the Int32 setter.
            Int32 logic = set_value(id, (Int32)value);

            return logic;
        }
        //----------------------------
        //
        //LONG변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Int64 value)
        {
            // Same pattern, with an eight-byte Int64.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            Int32 logic = set_value(id, val);
            // Freed after every call, whatever set_value returned.
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //ULONG변수 입력하기
        //
        public static Int32 set_value(UInt32 id, UInt64 value)
        {
            // Values above Int64.MaxValue keep their 64 bits and read as negatives, so
            // 9223372036854775808 becomes -9223372036854775808 before the Int64 setter.
            Int32 logic = set_value(id, (Int64)value);

            return logic;
        }
        //----------------------------
        //
        //FLOAT변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Single value)
        {
            // Same pattern, with a four-byte Single.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            Int32 logic = set_value(id, val);
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }
        //----------------------------
        //
        //DOUBLE변수 입력하기
        //
        public static Int32 set_value(UInt32 id, Double value)
        {
            // Same pattern, with an eight-byte Double.
            IntPtr val = new IntPtr();

            class_data_lib.set_value_to_ptr(ref val, value);

            Int32 logic = set_value(id, val);
            PRILAVEL_Malloc.FreeMemory(val);

            return logic;
        }

        //
        //형식 검사해서 리턴해준다. set
        //
        public static Int32 check_format(UInt32 id, Int32 format, Int32 size)
        {
            // Returns 0 only when the id resolves, the format code matches exactly and size is no
            // more than max_asize. With max_asize 10, size 10 passes and 11 gives -1. No lower
            // bound is tested, so size 0 passes.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            if (vinfo.format != format)
                return -1;

            // Writes are limited by max_asize, whereas check_get_format limits reads by min_asize
            // and asize.
            if (size > vinfo.max_asize)
                return -1;               

            return 0;
        }

        /// <summary>
        /// Only CHAR and NONE count as non-numeric. Every other format code, BOOL and unlisted
        /// values included, returns 0.
        /// </summary>
        public static Int32 check_num_format(Int32 fmt)
        {
            switch (fmt)
            {
                case (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR:
                case (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_NONE:
                    return -1;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// Same as check_num_format but also refuses BOOL: booleans count as numeric there, yet
        /// have no min/max range here.
        /// </summary>
        public static Int32 check_min_max_format(Int32 fmt)
        {
            if ((fmt == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR) ||
                (fmt == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_NONE) ||
                (fmt == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_BOOL))
                return -1;
            else
                return 0;
        }

        /// <summary>
        /// C#에서 배열은 포인터로 들어간다.
        /// 배열 항목
        /// </summary>
        /// <param name="id"></param>
        /// <param name="value"></param>
        /// <param name="size"></param>
        /// <returns></returns>
        public static Int32 set_value(UInt32 id, IntPtr value, Int32 size)
        {
            // size is a count of elements and is compared against asize, the variable's current
            // length.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Too many elements is refused before the lock with ARRAY_SIZE_OVERFLOW_FAIL instead
            // of -1, so callers can tell it apart from an unknown id.
            if (size > vinfo.asize)
                return (Int32)TF_RET_VALUE.ARRAY_SIZE_OVERFLOW_FAIL;

            //
            get_mutex();
            //
            Int32 logic = vinfo.set_value(value, size);
            //
            rls_mutex();
            //

            if (logic < 0)
                return logic;

            // A short write still stores the data but turns a non-negative result into
            // ARRAY_SIZE_OVERFLOW_ZERO. With asize 8, size 5 returns that code and size 8 returns
            // what vinfo.set_value gave. Unlike the scalar pointer setter, this path runs no
            // min/max call, change flag or limit check.
            if (vinfo.asize > size)
                logic = (Int32)TF_RET_VALUE.ARRAY_SIZE_OVERFLOW_ZERO;

            return logic;
        }

        public static Int32 set_value(UInt32 id, String value, Int32 size)
        {           
            return -1;
        }

        /// <summary>
        /// Lookup and write happen inside one hold of syncObject, so resize_V_array, which takes
        /// the same lock, cannot change the record between them. Size and format handling are left
        /// to class_V_ope.set_value.
        /// </summary>
        public static Int32 set_value(UInt32 id, Boolean[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked lookup-and-delegate pattern as the Boolean[] overload, for SByte elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, SByte[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Byte elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Byte[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Int16 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Int16[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for UInt16 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, UInt16[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Int32 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Int32[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);            
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for UInt32 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, UInt32[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Int64 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Int64[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for UInt64 elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, UInt64[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Single elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Single[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        /// <summary>
        /// Same locked pattern, for Double elements.
        /// </summary>
        public static Int32 set_value(UInt32 id, Double[] value, Int32 size)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, size);
            //
            rls_mutex();
            //
            return logic;
        }

        //----------------------------
        //
        //배열 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Int32 pos, IntPtr value)
        {
            // The lock is taken before the lookup, so the failure branch below has to release it
            // itself.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
            {
                // Without this release an unknown id would leave syncObject held and block every
                // later locked call.
                rls_mutex();
                return -1;
            }

            // pos is an element index into the stored array; range handling is left to
            // TV_INFO.set_value.
            Int32 logic = vinfo.set_value(pos, value);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //STRING인덱스 pos값에 1바이트씩 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Int32 pos, String value)
        {
            return -1;
        }
        //----------------------------
        //
        //BOOL 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Boolean value, Int32 pos)
        {
            // Same locked pattern as set_value(id, pos, IntPtr), but class_V_ope.set_value writes
            // the element from a typed value. In these overloads the value comes before pos, while
            // the IntPtr form takes pos first.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //SBYTE 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, SByte value, Int32 pos)
        {
            // Same locked indexed write, for an SByte element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UBYTE 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Byte value, Int32 pos)
        {
            // Same locked indexed write, for a Byte element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //INT16 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Int16 value, Int32 pos)
        {
            // Same locked indexed write, for an Int16 element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UINT16 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, UInt16 value, Int32 pos)
        {
            // Same locked indexed write, for a UInt16 element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;

        }
        //----------------------------
        //
        //INT32 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Int32 value, Int32 pos)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            // A call with two Int32 arguments after the id, such as set_value(id, 7, 2), binds to
            // this overload and writes 7 at index 2 rather than storing a scalar.
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UINT32 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, UInt32 value, Int32 pos)
        {
            // Same locked indexed write, for a UInt32 element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //INT64 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Int64 value, Int32 pos)
        {
            // Same locked indexed write, for an Int64 element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UINT64 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, UInt64 value, Int32 pos)
        {
            // Same locked indexed write, for a UInt64 element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //FLOAT 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Single value, Int32 pos)
        {
            // Same locked indexed write, for a Single element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //DOUBLE 인덱스 pos값에 데이터넣기
        //
        public static Int32 set_value(UInt32 id, Double value, Int32 pos)
        {
            // Same locked indexed write, for a Double element.
            get_mutex();
            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.set_value(vinfo, value, pos);
            //
            rls_mutex();
            //
            return logic;
        }

        //--------------------------------------------------------------
        //
        //값 가져오기
        //
        public static Int32 get_value(UInt32 id, ref IntPtr value)
        {
            // No lock and no format test here; conversion into the caller's pointer is left to
            // class_V_ope.get_value.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_V_ope.get_value(vinfo, ref value);
        }
        //----------------------------
        //
        //STRING가져오기
        //
        public static Int32 get_value(UInt32 id, ref String value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Text reads require a CHAR variable; any other format returns -1 before class_V_ope
            // is called.
            if (vinfo.format != (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR)
            {
                return -1;
            }

            return class_V_ope.get_value(vinfo, ref value);
        }
        //----------------------------
        //
        //B O O L 가져오기
        //
        public static Int32 get_value(UInt32 id, ref Boolean value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // The boolean is read as one byte from the start of the stored buffer, and
            // Convert.ToBoolean gives true for any non-zero byte. There is no format test, so for
            // other formats the first byte of whatever is stored is read.
            Byte bm = 0;
            if (class_data_lib.get_ptr_to_value(vinfo.value, ref bm) < 0)
                return -1;
            value = Convert.ToBoolean(bm);
            return 0;
        }
        //----------------------------
        //
        //SBYTE 가져오기
        //
        public static Int32 get_value(UInt32 id, ref SByte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            Byte bm = 0;
            if (class_data_lib.get_ptr_to_value(vinfo.value, ref bm) < 0)
                return -1;
            // The cast keeps the bits, so a stored 255 comes back as -1.
            value = (SByte)bm;
            return 0;
        }
        //----------------------------
        //
        //UBYTE 가져오기
        //
        public static Int32 get_value(UInt32 id, ref Byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Reads straight from vinfo.value with no format test and no lock, as the other scalar
            // getters here do. The return code is whatever get_ptr_to_value gives.
            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }
        //----------------------------
        //
        //INT16가져오기
        //
        public static Int32 get_value(UInt32 id, ref Int16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Direct two-byte read; the code from get_ptr_to_value is returned unchanged.
            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }
        //----------------------------
        //
        //UINT16가져오기
        //
        public static Int32 get_value(UInt32 id, ref UInt16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Read as Int16 and then reinterpreted, so a stored -1 comes back as 65535.
            Int16 bm = 0;
            if (class_data_lib.get_ptr_to_value(vinfo.value, ref bm) < 0)
                return -1;
            value = (UInt16)bm;
            return 0;
        }
        //----------------------------
        //
        //INT32가져오기
        //
        public static Int32 get_value(UInt32 id, ref Int32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }
        //----------------------------
        //
        //UINT32가져오기
        //
        public static Int32 get_value(UInt32 id, ref UInt32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Read as Int32 and then reinterpreted, so a stored -1 comes back as 4294967295.
            Int32 bm = 0;

            if (class_data_lib.get_ptr_to_value(vinfo.value, ref bm) < 0)
                return -1;
            value = (UInt32)bm;
            return 0;
        }
        //----------------------------
        //
        //INT64가져오기
        //
        public static Int32 get_value(UInt32 id, ref Int64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }
        //----------------------------
        //
        //UINT64가져오기
        //
        public static Int32 get_value(UInt32 id, ref UInt64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Read as Int64 and then reinterpreted, so a stored -1 comes back as
            // 18446744073709551615.
            Int64 bm = 0;
            if (class_data_lib.get_ptr_to_value(vinfo.value, ref bm) < 0)
                return -1;
            value = (UInt64)bm;
            return 0;
        }
        //----------------------------
        //
        //FLOAT 가져오기
        //
        public static Int32 get_value(UInt32 id, ref Single value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }
        //----------------------------
        //
        //DOUBLE 가져오기
        //
        public static Int32 get_value(UInt32 id, ref Double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_data_lib.get_ptr_to_value(vinfo.value, ref value);
        }

        /// <summary>
        /// Shared gate for the typed array reads and for check_value, which always passes size 1.
        /// With min_asize 2 and asize 4, sizes 2 to 4 pass while 1 and 5 return -1, so such a
        /// variable fails every scalar check_value.
        /// </summary>
        public static Int32 check_get_format(UInt32 id, Int32 format, Int32 size)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            if (vinfo.format != format)
            {
                return -1;
            }

            if (vinfo.value == IntPtr.Zero)
            {
                return -1;
            }

            // Reads need at least min_asize elements of room and may not ask for more than the
            // asize elements stored. A read of a size smaller than min_asize or larger than asize
            // is refused, and so is a read before any value has been stored, when value is zero.
            if (size < vinfo.min_asize)
            {
                return -1;
            }

            if (size > vinfo.asize)
            {
                return -1;
            }

            return 0;
        }
        //----------------------------
        //
        //배열 형식의 변수를 처음부터 끝까지 다음 배열에 씀
        //
        public static Int32 get_value(UInt32 id, IntPtr value, Int32 size)
        {
            // No null test and no lock here; whatever get_TV_INFO returned is handed straight to
            // class_V_ope.get_value together with the caller's buffer and size.
            TV_INFO vinfo = get_TV_INFO(id);

            return class_V_ope.get_value(vinfo, value, size);
        }
        //----------------------------
        //
        //BOOLEAN 가져오기
        //
        public static Int32 get_value(UInt32 id, Boolean[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_BOOL, size) < 0)
            {
                return 0;
            }

            // The record is looked up again after check_get_format, and the copy starts at the
            // beginning of vinfo.value.
            TV_INFO vinfo = get_TV_INFO(id);
            // class_data_lib.copy_memory handles the Boolean, SByte, UInt16, UInt32 and UInt64
            // arrays because Marshal.Copy has no overloads for those element types. size elements
            // go into the start of value.
            class_data_lib.copy_memory(vinfo.value, value, size);

            return 0;
        }
        //----------------------------
        //
        //SBYTE 가져오기
        //
        public static Int32 get_value(UInt32 id, SByte[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT8, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Same copy_memory path, for SByte elements.
            class_data_lib.copy_memory(vinfo.value, value, size);

            return 0;
        }
        //----------------------------
        //
        //UBYTE 가져오기
        //
        public static Int32 get_value(UInt32 id, Byte[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT8, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy copies size elements into value from index 0. The array must hold at
            // least size elements, or Marshal.Copy throws ArgumentOutOfRangeException.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //INT16 가져오기
        //
        public static Int32 get_value(UInt32 id, Int16[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT16, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy into Int16 elements, with the same array-length rule.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //UINT16 가져오기
        //
        public static Int32 get_value(UInt32 id, UInt16[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT16, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // copy_memory path for UInt16 elements.
            class_data_lib.copy_memory(vinfo.value, value, size);

            return 0;
        }
        //----------------------------
        //
        //INT32가져오기
        //
        public static Int32 get_value(UInt32 id, Int32[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT32, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy into Int32 elements, with the same array-length rule.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //UINT32가져오기
        //
        public static Int32 get_value(UInt32 id, UInt32[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT32, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // copy_memory path for UInt32 elements.
            class_data_lib.copy_memory(vinfo.value, value, size);

            return 0;
        }
        //----------------------------
        //
        //INT64가져오기
        //
        public static Int32 get_value(UInt32 id, Int64[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT64, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy into Int64 elements, with the same array-length rule.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //UINT64가져오기
        //
        public static Int32 get_value(UInt32 id, UInt64[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT64, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // copy_memory path for UInt64 elements.
            class_data_lib.copy_memory(vinfo.value, value, size);

            return 0;
        }
        //----------------------------
        //
        //FLOAT 가져오기
        //
        public static Int32 get_value(UInt32 id, Single[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_FLOAT, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy into Single elements, with the same array-length rule.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //DOUBLE 가져오기
        //
        public static Int32 get_value(UInt32 id, Double[] value, Int32 size)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_DOUBLE, size) < 0)
            {
                return 0;
            }

            TV_INFO vinfo = get_TV_INFO(id);
            // Marshal.Copy into Double elements, with the same array-length rule.
            Marshal.Copy(vinfo.value, value, 0, size);

            return 0;
        }
        //----------------------------
        //
        //각 인덱스 위치에 값을 넣어준다.
        //
        public static Int32 get_value(UInt32 id, Int32 pos, IntPtr value)
        {
            // The lookup and null test happen outside the lock, which is held only for the element
            // read itself.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            get_mutex();
            // pos range handling is left to TV_INFO.get_value, which writes the element into the
            // caller's buffer.
            Int32 logic = vinfo.get_value(pos, value);
            rls_mutex();

            return logic;
        }
        //----------------------------
        //
        //STRING 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, String value, Int32 pos)
        {
            return -1;
        }
        //----------------------------
        //
        //BOOL 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Boolean value, Int32 pos)
        {
            // The lock covers both the lookup and the indexed read, so a resize under the same
            // lock cannot come between them. The element is converted by class_V_ope.get_value.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //SBYTE 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref SByte value, Int32 pos)
        {
            // Same locked indexed read, for an SByte element.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UBYTE 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Byte value, Int32 pos)
        {
            // Same locked indexed read, for a Byte element.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //INT16 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Int16 value, Int32 pos)
        {
            // Same locked indexed read, for an Int16 element.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UINT16 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref UInt16 value, Int32 pos)
        {
            // Same locked indexed read, for a UInt16 element.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();

            return logic;
        }
        //----------------------------
        //
        //INT32 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Int32 value, Int32 pos)
        {
            // Same locked indexed read, for an Int32 element.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);

            rls_mutex();

            return logic;
        }
        //----------------------------
        //
        //UINT32 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref UInt32 value, Int32 pos)
        {
            // Same locked indexed read, for a UInt32 element.
            get_mutex();
            
            TV_INFO vinfo = get_TV_INFO(id);
            
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            
            rls_mutex();
           
            return logic;
        }
        //----------------------------
        //
        //INT64 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Int64 value, Int32 pos)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            //
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //UINT64 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref UInt64 value, Int32 pos)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            //
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            //
            rls_mutex();
            //
            return logic;

        }
        //----------------------------
        //
        //FLOAT 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Single value, Int32 pos)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            //
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            //
            rls_mutex();
            //
            return logic;
        }
        //----------------------------
        //
        //DOUBLE 인덱스에 있는 값을 가져온다.
        //
        public static Int32 get_value(UInt32 id, ref Double value, Int32 pos)
        {
            //
            get_mutex();
            //
            TV_INFO vinfo = get_TV_INFO(id);
            //
            Int32 logic = class_V_ope.get_value(vinfo, ref value, pos);
            //
            rls_mutex();
            //
            return logic;
        }        

        //-----------------------------------------------------------------
        //
        //변수 값 검사해주기
        //
        //-----------------------------------------------------------------

        //
        //변수 값에 대해서 min max를 넘어갔는지 체크
        //
        public static Int32 check_value(UInt32 id, IntPtr val)
        {
            // No format test and no lock here. The typed overloads below test the format first and
            // then call this with a temporary buffer of their own.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Returns the raw result of prilavel_check_min_max against the stored min, max and
            // asize. The pointer is only read here, and the caller frees it.
            return class_data_lib.prilavel_check_min_max(vinfo.format, val, vinfo.min, vinfo.max, vinfo.asize);
        }

        //----------------------------
        //
        //값 SBYTE 체크
        //
        public static Int32 check_value(UInt32 id, SByte val)
        {
            // check_get_format with size 1 also requires a stored value. Before the first write,
            // every typed check_value therefore returns -1, even though only the limits are
            // compared.
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT8, 1) < 0)
            {
                return -1;
            }

            // The value is widened to Int16 before it is written out, so -5 stays -5 in a two-byte
            // buffer.
            IntPtr m_val = class_data_lib.set_value_to_ptr((Int16)val);

            Int32 logic = check_value(id, m_val);
            // The temporary buffer is freed whatever the check returned.
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 UBYTE 체크
        //
        public static Int32 check_value(UInt32 id, Byte val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT8, 1) < 0)
            {
                return -1;
            }

            // Written as a single byte without widening.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 INT16 체크
        //
        public static Int32 check_value(UInt32 id, Int16 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT16, 1) < 0)
            {
                return -1;
            }

            // Written at its own two-byte width.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 UINT16 체크
        //
        public static Int32 check_value(UInt32 id, UInt16 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT16, 1) < 0)
            {
                return -1;
            }

            // Widened to Int32, so 65535 stays 65535 rather than turning negative.
            IntPtr m_val = class_data_lib.set_value_to_ptr((Int32)val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 INT32 체크
        //
        public static Int32 check_value(UInt32 id, Int32 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT32, 1) < 0)
            {
                return -1;
            }

            // Written at its own four-byte width.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 UINT32 체크
        //
        public static Int32 check_value(UInt32 id, UInt32 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT32, 1) < 0)
            {
                return -1;
            }

            // Widened to Int64, so 4000000000 keeps its value.
            IntPtr m_val = class_data_lib.set_value_to_ptr((Int64)val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 INT64 체크
        //
        public static Int32 check_value(UInt32 id, Int64 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_INT64, 1) < 0)
            {
                return -1;
            }

            // Written at its own eight-byte width.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 UINT64 체크
        //
        public static Int32 check_value(UInt32 id, UInt64 val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_UINT64, 1) < 0)
            {
                return -1;
            }

            // Reinterpreted as Int64, so values above Int64.MaxValue arrive negative;
            // 9223372036854775808 becomes -9223372036854775808.
            IntPtr m_val = class_data_lib.set_value_to_ptr((Int64)val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 FLOAT 체크
        //
        public static Int32 check_value(UInt32 id, Single val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_FLOAT, 1) < 0)
            {
                return -1;
            }

            // Written as a four-byte Single.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }
        //----------------------------
        //
        //값 DOUBLE 체크
        //
        public static Int32 check_value(UInt32 id, Double val)
        {
            if (check_get_format(id, (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_DOUBLE, 1) < 0)
            {
                return -1;
            }

            // Written as an eight-byte Double.
            IntPtr m_val = class_data_lib.set_value_to_ptr(val);

            Int32 logic = check_value(id, m_val);
            PRILAVEL_Malloc.FreeMemory(m_val);
            return logic;
        }

        //-----------------------------------------------------------------
        //
        //    변수 NOMINAL값 설정
        //
        //-----------------------------------------------------------------

        public static Int32 set_nominal(UInt32 id, IntPtr value)
        {
            // ret stays 0 on success. The single exit point lets both branches reach rls_mutex.
            Int32 ret = 0;

            // Taken before the lookup, unlike the nominal readers below, which take no lock.
            get_mutex();

            TV_INFO vinfo = get_TV_INFO(id);

            // A zero pointer is refused as well as an unknown id.
            if (vinfo == null || value == IntPtr.Zero)
            {
                ret = -1;
            }
            else
            {
                // PtrToFormatData is given a count of 1, so only the first element of the caller's
                // buffer becomes the nominal, even for an array variable. The last argument is
                // passed through as is.
                vinfo.nominal = class_data_lib.PtrToFormatData(value, vinfo.format, 1, 5565);                
            }
            rls_mutex();
            return ret;
        }
        //----------------------------
        //
        //스칼라 가져오기
        //
        public static Int32 get_nominal(UInt32 id, ref IntPtr value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Pointer form of the nominal read; the copy into value is done by
            // class_V_ope.get_nominal_value.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //문자열
        //
        public static Int32 get_nominal(UInt32 id, ref String value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Text form of the nominal read, with no format test at this level.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //BOOLEAN
        //
        public static Int32 get_nominal(UInt32 id, ref Boolean value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Boolean nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //SBYTE
        //
        public static Int32 get_nominal(UInt32 id, ref SByte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // SByte nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UBYTE
        //
        public static Int32 get_nominal(UInt32 id, ref Byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Byte nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT16
        //
        public static Int32 get_nominal(UInt32 id, ref Int16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // The Int16 overload reads vinfo.nominal directly through get_ptr_to_value instead of
            // class_V_ope, as the Int16 get_min and get_max overloads do.
            return class_data_lib.get_ptr_to_value(vinfo.nominal, ref value);
        }
        //----------------------------
        //
        //UINT16
        //
        public static Int32 get_nominal(UInt32 id, ref UInt16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt16 nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT32
        //
        public static Int32 get_nominal(UInt32 id, ref Int32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int32 nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT32
        //
        public static Int32 get_nominal(UInt32 id, ref UInt32 value)
        {

            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt32 nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT64
        //
        public static Int32 get_nominal(UInt32 id, ref Int64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int64 nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT64
        //
        public static Int32 get_nominal(UInt32 id, ref UInt64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt64 nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);

        }
        //----------------------------
        //
        //FLOAT
        //
        public static Int32 get_nominal(UInt32 id, ref Single value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Single nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //----------------------------
        //
        //DOUBLE
        //
        public static Int32 get_nominal(UInt32 id, ref Double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Double nominal through class_V_ope.
            return class_V_ope.get_nominal_value(vinfo, ref value);
        }
        //-----------------------------------------------------------------
        //
        //    변수 최소값 설정
        //
        //-----------------------------------------------------------------
        //----------------------------
        //
        //스칼라 값
        //
        public static Int32 get_min(UInt32 id, ref IntPtr value)
        {
            // Reads the stored minimum; none of these overloads writes it. No lock is taken.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //문자열
        //
        public static Int32 get_min(UInt32 id, ref String value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Text form of the minimum, with no format test here.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //BOOLEAN
        //
        public static Int32 get_min(UInt32 id, ref Boolean value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Boolean minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //SBYTE
        //
        public static Int32 get_min(UInt32 id, ref SByte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // SByte minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UBYTE
        //
        public static Int32 get_min(UInt32 id, ref Byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Byte minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT16
        //
        public static Int32 get_min(UInt32 id, ref Int16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Direct read of vinfo.min, bypassing class_V_ope, as in the Int16 nominal getter.
            return class_data_lib.get_ptr_to_value(vinfo.min, ref value);
        }
        //----------------------------
        //
        //UINT16
        //
        public static Int32 get_min(UInt32 id, ref UInt16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt16 minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT32
        //
        public static Int32 get_min(UInt32 id, ref Int32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int32 minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT32
        //
        public static Int32 get_min(UInt32 id, ref UInt32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt32 minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT64
        //
        public static Int32 get_min(UInt32 id, ref Int64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int64 minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT64
        //
        public static Int32 get_min(UInt32 id, ref UInt64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt64 minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //FLOAT
        //
        public static Int32 get_min(UInt32 id, ref Single value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Single minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //----------------------------
        //
        //DOUBLE
        //
        public static Int32 get_min(UInt32 id, ref Double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Double minimum through class_V_ope.
            return class_V_ope.get_min_value(vinfo, ref value);
        }
        //-----------------------------------------------------------------
        //
        //    변수 최대값 설정
        //
        //-----------------------------------------------------------------
        //---------------------------
        //
        //스칼라
        //
        public static Int32 get_max(UInt32 id, ref IntPtr value)
        {
            // Reads the stored maximum; none of these overloads writes it. No lock is taken.
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //문자열 설정
        //
        public static Int32 get_max(UInt32 id, ref String value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Text form of the maximum, with no format test here.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //BOOLEAN
        //
        public static Int32 get_max(UInt32 id, ref Boolean value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Boolean maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //SBYTE
        //
        public static Int32 get_max(UInt32 id, ref SByte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // SByte maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UBYTE
        //
        public static Int32 get_max(UInt32 id, ref Byte value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Byte maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT16
        //
        public static Int32 get_max(UInt32 id, ref Int16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Direct read of vinfo.max, bypassing class_V_ope.
            return class_data_lib.get_ptr_to_value(vinfo.max, ref value);
        }
        //----------------------------
        //
        //UINT16
        //
        public static Int32 get_max(UInt32 id, ref UInt16 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt16 maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT32
        //
        public static Int32 get_max(UInt32 id, ref Int32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int32 maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT32
        //
        public static Int32 get_max(UInt32 id, ref UInt32 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt32 maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //INT64
        //
        public static Int32 get_max(UInt32 id, ref Int64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Int64 maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //UINT64
        //
        public static Int32 get_max(UInt32 id, ref UInt64 value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // UInt64 maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //FLOAT
        //
        public static Int32 get_max(UInt32 id, ref Single value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Single maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }
        //----------------------------
        //
        //DOUBLE
        //
        public static Int32 get_max(UInt32 id, ref Double value)
        {
            TV_INFO vinfo = get_TV_INFO(id);

            if (vinfo == null)
                return -1;

            // Double maximum through class_V_ope.
            return class_V_ope.get_max_value(vinfo, ref value);
        }

        //
        //크기 메모리 리대핑작업.
        //새로만드는 개념....앞에 적은 복사한다.
        //작은것은 버려라.
        //크기를 늘리거나 줄이는것만 adj_size
        //
        public static Int32 resize_V_array(UInt32 vid, Int32 new_size)
        {
            // Stays -1 when the category code matches none of the cases, so the caller sees a
            // failure.
            Int32 ret = -1;

            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            // The category is resolved before the lock, and only the store's resize runs under it.
            // That keeps a resize from overlapping the locked array and indexed accessors above.
            get_mutex();

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    ret = EngAPI.M_EC.resize_V_array(vid, new_size);
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    ret = EngAPI.M_SV.resize_V_array(vid, new_size);
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    ret = EngAPI.M_DV.resize_V_array(vid, new_size);
                    break;
            }

            rls_mutex();

            return ret;
        }

        //
        //크기 메모리 리대핑작업.
        //새로만드는 개념....앞에 적은 복사한다.
        //작은것은 버려라.
        //크기를 늘리거나 줄이는것만 adj_size
        //
        public static Int32 resize_V_Linklist(UInt32 vid, Int32 new_size)
        {
            // Same category dispatch as resize_V_array, here for the link list; -1 is kept for
            // unmatched codes.
            Int32 ret = -1;

            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            // Serialised on syncObject like the other structural changes.
            get_mutex();

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    ret = EngAPI.M_EC.resize_V_Linklist(vid, new_size);
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    ret = EngAPI.M_SV.resize_V_Linklist(vid, new_size);
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    ret = EngAPI.M_DV.resize_V_Linklist(vid, new_size);
                    break;
            }

            rls_mutex();

            return ret;
        }

        public static Int32 add_V_Linklist(UInt32 vid, UInt32 link_id)
        {
            // Appends link_id through the store for the id's category; -1 if the id or its code is
            // unknown.
            Int32 ret = -1;

            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            // Taken after the category lookup and released once the store returns.
            get_mutex();

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    ret = EngAPI.M_EC.add_V_Linklist(vid, link_id);
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    ret = EngAPI.M_SV.add_V_Linklist(vid, link_id);
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    ret = EngAPI.M_DV.add_V_Linklist(vid, link_id);
                    break;
            }

            rls_mutex();

            return ret;
        }

        public static Int32 set_V_Linklist(UInt32 vid, UInt32 link_id, Int32 pos)
        {
            // Sets the link at pos through the category's store; the pos range is that store's
            // concern.
            Int32 ret = -1;

            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            get_mutex();

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    ret = EngAPI.M_EC.set_V_Linklist(vid, link_id, pos);
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    ret = EngAPI.M_SV.set_V_Linklist(vid, link_id, pos);
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    ret = EngAPI.M_DV.set_V_Linklist(vid, link_id, pos);
                    break;
            }

            rls_mutex();

            return ret;
        }

        public static Int32 set_V_Linklist_all(UInt32 vid, UInt32[] link_id_list, Int32 size)
        {
            // Hands the whole link array and its size to the category's store under one lock hold.
            Int32 ret = -1;

            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            get_mutex();

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    ret = EngAPI.M_EC.set_V_Linklist_all(vid, link_id_list, size);
                    break;
                case (Int32)TF_V_CATEG.V_SV:
                    ret = EngAPI.M_SV.set_V_Linklist_all(vid, link_id_list, size);
                    break;
                case (Int32)TF_V_CATEG.V_DV:
                    ret = EngAPI.M_DV.set_V_Linklist_all(vid, link_id_list, size);
                    break;
            }

            rls_mutex();

            return ret;
        }

        public static Int32 get_id_list(ref UInt32[] id_list)
        {
            // Sized from the id_count fields, then filled in category order EC, SV, DV. With
            // counts 2, 3 and 1, indices 0–1 hold EC ids, 2–4 SV ids and 5 the DV id. No lock is
            // held.
            Int32 t_count = EngAPI.M_EC.id_count + EngAPI.M_SV.id_count + EngAPI.M_DV.id_count;

            // A new array replaces whatever the caller passed in, which is why the parameter is
            // ref.
            id_list = new System.UInt32[t_count];
            Int32 t_i = 0;

            for (Int32 i = 0; i < EngAPI.M_EC.id_count; i++, t_i++)
            {
                id_list[t_i] = EngAPI.M_EC.vid_list[i];
            }

            for (Int32 i = 0; i < EngAPI.M_SV.id_count; i++, t_i++)
            {
                id_list[t_i] = EngAPI.M_SV.vid_list[i];
            }

            for (Int32 i = 0; i < EngAPI.M_DV.id_count; i++, t_i++)
            {
                id_list[t_i] = EngAPI.M_DV.vid_list[i];
            }

            return (t_count);
        }

        public static Int32 get_id_name_list(UInt32[] id_list, String[] name_list, Int32 list_size)
        {
            // Needs room for all ids: a list_size below get_id_count() returns -1 and writes
            // nothing.
            Int32 t_count = get_id_count();

            if (list_size < t_count)
            {
                return -1;
            }

            // One pair of scratch arrays of list_size is reused for all three stores. Only the
            // first temp entries from each call are copied out, at the running offset t_idx, so
            // older entries past temp are never read.
            UInt32[] t_id_list = new System.UInt32[list_size];
            String[] t_name_list = new String[list_size];

            Int32 t_idx = 0;
            Int32 temp = 0;

            // Each store reports how many pairs it wrote; with 2, 3 and 1, the caller's arrays
            // fill at indices 0–1, 2–4 and 5.
            temp = EngAPI.M_EC.get_id_name_list(t_id_list, t_name_list, list_size);
            for (Int32 i = 0; i < temp; i++, t_idx++)
            {
                id_list[t_idx] = t_id_list[i];
                name_list[t_idx] = t_name_list[i];
            }

            temp = EngAPI.M_SV.get_id_name_list(t_id_list, t_name_list, list_size);
            for (Int32 i = 0; i < temp; i++, t_idx++)
            {
                id_list[t_idx] = t_id_list[i];
                name_list[t_idx] = t_name_list[i];
            }

            temp = EngAPI.M_DV.get_id_name_list(t_id_list, t_name_list, list_size);
            for (Int32 i = 0; i < temp; i++, t_idx++)
            {
                id_list[t_idx] = t_id_list[i];
                name_list[t_idx] = t_name_list[i];
            }

            // Returns the total from get_id_count, not the number of entries copied.
            return (t_count);
        }

        //-----------------------------------------------------------------
        //    경보 정보 세팅
        //-----------------------------------------------------------------

        public static Int32 set_limit_info(UInt32 vid, TLIMIT_INFO info)
        {
            // No lock here. The category's store handles the alarm info, and an unregistered id or
            // an unknown code gives -1.
            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    return EngAPI.M_EC.set_limit_info(vid, info);
                case (Int32)TF_V_CATEG.V_SV:
                    return EngAPI.M_SV.set_limit_info(vid, info);
                case (Int32)TF_V_CATEG.V_DV:
                    return EngAPI.M_DV.set_limit_info(vid, info);
            }

            return -1;
        }

        public static Int32 get_limit_info(UInt32 vid, ref TLIMIT_INFO info)
        {
            // Reads the alarm info through the category's store; -1 for an unknown id or code.
            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    return EngAPI.M_EC.get_limit_info(vid, ref info);
                case (Int32)TF_V_CATEG.V_SV:
                    return EngAPI.M_SV.get_limit_info(vid, ref info);
                case (Int32)TF_V_CATEG.V_DV:
                    return EngAPI.M_DV.get_limit_info(vid, ref info);
            }

            return -1;
        }

        public static Int32 del_limit_info(UInt32 vid)
        {
            // Removes the alarm info through the category's store; -1 for an unknown id or code.
            Int32 categ = get_v_categ(vid);

            if (categ < 0)
                return -1;

            switch (categ)
            {
                case (Int32)TF_V_CATEG.V_EC:
                    return EngAPI.M_EC.del_limit_info(vid);
                case (Int32)TF_V_CATEG.V_SV:
                    return EngAPI.M_SV.del_limit_info(vid);
                case (Int32)TF_V_CATEG.V_DV:
                    return EngAPI.M_DV.del_limit_info(vid);
            }

            return -1;
        }

        public static Int32 get_limit_vid_list(ref TVID_LIST vid_list)
        {
            // The array is sized for every id, but only ids whose format is not CHAR, BOOL, ENUM
            // or NONE are kept. With 6 ids of which 2 are CHAR, count becomes 4 and the last two
            // slots stay 0.
            Int32 t_count = EngAPI.M_EC.id_count + EngAPI.M_SV.id_count + EngAPI.M_DV.id_count;

            vid_list.id_list = new System.UInt32[t_count];
            Int32 t_i = 0;
            UInt32 temp = 0;
            // Placeholder only; each lookup in the loops overwrites it.
            TV_INFO vinfo = new TV_INFO();


            for (Int32 i = 0; i < EngAPI.M_EC.id_count; i++)
            {
                temp = EngAPI.M_EC.vid_list[i];
                vinfo = EngAPI.M_EC.get_TV_INFO(temp);
                // Skips the formats that check_min_max_format refuses, and ENUM as well.
                if ((vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR) || (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_BOOL) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_ENUM) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_NONE))
                {
                    continue;
                }
                else
                    vid_list.id_list[t_i++] = temp;
            }

            for (Int32 i = 0; i < EngAPI.M_SV.id_count; i++)
            {
                temp = EngAPI.M_SV.vid_list[i];
                vinfo = EngAPI.M_SV.get_TV_INFO(temp);
                // Same format filter for the SV store; accepted ids continue at t_i after the EC
                // ids.
                if ((vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR) || (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_BOOL) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_ENUM) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_NONE))
                {
                    continue;
                }
                else
                    vid_list.id_list[t_i++] = temp;
            }

            for (Int32 i = 0; i < EngAPI.M_DV.id_count; i++)
            {
                temp = EngAPI.M_DV.vid_list[i];
                vinfo = EngAPI.M_DV.get_TV_INFO(temp);
                // Same filter for the DV store, appended after the SV ids.
                if ((vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_CHAR) || (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_BOOL) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_ENUM) ||
                    (vinfo.format == (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_NONE))
                {
                    continue;
                }
                else
                    vid_list.id_list[t_i++] = temp;
            }

            // count tells callers how many leading entries are valid, since the array length is
            // the full id count.
            vid_list.count = t_i;

            return (t_i);
        }

        //-----------------------------------------------------------------
        //    근원점변수 가져오기
        //-----------------------------------------------------------------

        public static Int32 set_vid_list_all(UInt32 vid, UInt32[] vid_list, Int32 count)
        {
            // Replaces the whole link list of an RTRIG variable; any other format returns -1
            // before the lock.
            TV_INFO vinfo = get_TV_INFO(vid);

            if (vinfo == null)
            {
                return -1;
            }

            if (vinfo.format != (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_RTRIG)
            {
                return -1;
            }

            // count must fit the allocated capacity link_v_size; with capacity 4, count 5 returns
            // -1.
            if (count > vinfo.link_v_size)
            {
                return -1;
            }

            Int32 ret = 0;
            
            get_mutex();
            
            // Existing links are cleared first under the same lock, so no entries from a longer
            // previous list remain past count.
            del_vid_list(vinfo);

            for (Int32 i = 0; i < count; i++)
            {
                vinfo.link_vid_list[i] = vid_list[i];
                // Names come from get_name, so an unregistered linked id is stored with an empty
                // name. get_name takes no lock, so this nested call does not enter syncObject
                // again.
                vinfo.link_vname_list[i] = get_name(vid_list[i]);
            }

            // Count 0 leaves an empty list after the clear above.
            vinfo.link_v_count = count;

            rls_mutex();

            return ret;
        }

        public static Int32 set_vid_list(UInt32 vid, UInt32 vidx, Int32 pos)
        {
            // Replaces one slot of an existing RTRIG link list.
            TV_INFO vinfo = get_TV_INFO(vid);

            if (vinfo == null)
            {
                return -1;
            }

            if (vinfo.format != (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_RTRIG)
            {
                return -1;
            }

            // Tested against link_v_count, the number of slots in use, not link_v_size. With 3
            // links, pos 0–2 are accepted and 3 returns -1, so this call cannot append.
            if (pos >= vinfo.link_v_count)
            {
                return -1;
            }
            
            get_mutex();
            
            vinfo.link_vid_list[pos] = vidx;
            // The stored name is refreshed from get_name, so it follows the new linked id; an
            // unknown id gives an empty name.
            vinfo.link_vname_list[pos] = get_name(vidx);
        
            rls_mutex();

            return 0;
        }

        public static void del_vid_list(TV_INFO vinfo)
        {
            // Takes no lock itself; set_vid_list_all calls it while holding syncObject. Non-RTRIG
            // formats return here without change.
            if (vinfo.format != (Int32)TF_PRILAVEL_DATATYPE.PRILAVEL_DTYPE_RTRIG)
            {
                return;
            }

            // Without arrays or capacity there is nothing to clear.
            if (vinfo.link_vid_list == null || vinfo.link_v_size == 0)
            {
                //근원점 변수가 없는 경우
                return;
            }

            if (vinfo.link_v_count == 0)
            {
                //현재 연결된 제어변수가 없음
                return;
            }

            // Only the slots in use are cleared, ids to 0 and names to empty. The arrays and
            // link_v_size stay, so the capacity is kept for the next set_vid_list_all.
            for (Int32 i = 0; i < vinfo.link_v_count; i++)
            {
                vinfo.link_vid_list[i] = 0;
                vinfo.link_vname_list[i] = "";
            }

            vinfo.link_v_count = 0;
        }
   
    }
}
