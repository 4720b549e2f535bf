/*
 * Reads and writes the data of V entries held in TV_INFO objects. Each entry keeps its current
 * data in unmanaged memory at value, along with last_value, nominal, min and max blocks, a format
 * code and an item count asize. The whole-buffer setters move value into last_value under
 * class_V's mutex, while the array and per-position setters write into the existing value buffer
 * in place without taking that lock. Getters copy raw bytes out through Marshal.Copy or
 * class_data_lib helpers and report by return code whether data was found, how much, or why the
 * call was refused. The link-list methods keep a fixed-capacity array of vids for LIST_FMT
 * entries, and every vid they store must first resolve through class_V.get_TV_INFO. Most methods
 * return -1 for a null TV_INFO or a format mismatch, and 0 or a positive count on success.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Holds no state of its own: every method is static and acts only on the TV_INFO passed in,
    /// plus the shared mutex and the vid lookup in class_V.
    /// </summary>
    public class class_V_ope
    {
        // base set
        public static int set_value(TV_INFO info, IntPtr val)
        {
            // Replaces the whole value block while keeping one level of history. The older
            // last_value block is freed, the current value becomes last_value, and a new copy of
            // val is made into value. Returns -1 on null input before the lock is taken; otherwise
            // it returns whatever CopyPtrToFormatData returns.
            if(info == null || val == IntPtr.Zero) return -1;

            // The lock is taken only after the argument checks, so the early return above cannot
            // leave it held; every normal path after this point reaches rls_mutex.
            class_V.get_mutex();
            // last_value 삭제
            if (info.last_value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.last_value);
            }

            // Ownership of the current block moves to last_value. value is then cleared so that
            // CopyPtrToFormatData receives an empty pointer by ref, rather than the block now
            // owned by last_value.
            info.last_value = info.value;
            info.value = IntPtr.Zero;

            // The free, the swap into last_value and the copy into value all run under the lock,
            // as in the string overload.
            int rt = class_data_lib.CopyPtrToFormatData(ref info.value, val, info.format, info.asize);
            class_V.rls_mutex();
            return rt;
        }
        public static int set_value(TV_INFO info, string val)
        {
            // String overload, accepted only for ASCII entries (otherwise -1). It does the same
            // history swap as the pointer overload, but value receives a fresh block from
            // DSH_Malloc.StrToTasmMem, and asize is not changed here. It returns 0 whenever it
            // gets past the checks.
            if (info == null) return -1;
            if (info.format != V_FORMAT.ASCII) return -1;

            class_V.get_mutex();
            // last_value 삭제
            if (info.last_value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.last_value);
            }
            info.last_value = info.value;
            info.value = DSH_Malloc.StrToTasmMem(val, 1339);
            class_V.rls_mutex();
            return 0;
        }
        // base get
        public static int get_value(TV_INFO info, ref IntPtr val)
        {
            // Copies the current value block out through CopyPtrToFormatData, passing info.value
            // by ref together with val, format and asize. An empty value returns 0 and a negative
            // helper result is passed through unchanged. On success the return becomes a size:
            // asize itself for LIST_FMT, otherwise element size times asize. For example, a format
            // whose get_data_fmt_size is 4 with asize 3 returns 12.
            if (info == null) return -1;
            if (info.value == IntPtr.Zero) return 0;    // value의 size가 0인 경우..
            int rt = class_data_lib.CopyPtrToFormatData(ref info.value, val, info.format, info.asize);
            if (rt >= 0)
            {
                if (info.format == V_FORMAT.LIST_FMT)
                {
                    rt = info.asize;
                }
                else
                {
                    rt = HSMS_LIB.get_data_fmt_size(info.format) * info.asize;
                }

            }
            return rt;
        }
        public static int get_value(TV_INFO info, ref string val)
        {
            // String read for ASCII entries. On success it returns asize as the count, not the
            // string length. When there is no value or asize is 0 it returns 0 and leaves val
            // untouched.
            if (info == null) return -1;
            if (info.format != V_FORMAT.ASCII) return -1;
            if (info.value == IntPtr.Zero || info.asize == 0)
            {
                return 0;
            }
            val = class_data_lib.ptr_to_string_by_format(info.value, info.format, info.asize);
            return info.asize;
        }
        public static int get_value_bool(TV_INFO info, ref bool val)
        {
            // Reads only the first byte of value: any nonzero byte gives true and 0 gives false.
            // val is set to false before the empty check, so a 0 return always leaves false
            // behind. Unlike the nominal, min and max readers, no format check is made.
            if (info == null) return -1;
            val = false;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;

            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(info.value, buff, 0, 1);
            val = Convert.ToBoolean(buff[0]);
            return 1;
        }
        public static int get_value_8(TV_INFO info, ref byte val)
        {
            // Single-item readers of the value block. val is reset to 0 first, so a 0 return (no
            // value, or asize 0) leaves 0 behind. A return of 1 means one item was read from the
            // start of value. None of these value readers checks the format code.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        public static int get_value_8(TV_INFO info, ref sbyte val)
        {
            // The byte is read unsigned and then cast, which keeps the bit pattern: a stored 0x80
            // comes back as -128.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            byte val2 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val2);
            val = (sbyte)val2;
            return 1;
        }
        public static int get_value_16(TV_INFO info, ref Int16 val)
        {
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        public static int get_value_16(TV_INFO info, ref UInt16 val)
        {
            // Read as Int16 and then cast, keeping the bits: a stored -1 comes back as 65535.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            Int16 val2 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val2);
            val = (UInt16)val2;
            return 1;
        }
        public static int get_value_32(TV_INFO info, ref Int32 val)
        {
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        public static int get_value_32(TV_INFO info, ref UInt32 val)
        {
            // Same bit-preserving cast, through Int32: a stored -1 comes back as 4294967295.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            Int32 val2 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val2);
            val = (UInt32)val2;
            return 1;
        }
        public static int get_value_64(TV_INFO info, ref Int64 val)
        {
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        public static int get_value_64(TV_INFO info, ref UInt64 val)
        {
            // Read through Int64 and cast: a stored -1 comes back as 18446744073709551615.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            Int64 val2 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val2);
            val = (UInt64)val2;
            return 1;
        }
        public static int get_value_float(TV_INFO info, ref float val)
        {
            // Uses the float overload of get_ptr_to_value; as with the other value readers,
            // nothing confirms the entry is R4.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        public static int get_value_64(TV_INFO info, ref double val)
        {
            // This double reader shares the get_value_64 name with the Int64 readers; the compiler
            // picks the overload by the type of the ref parameter.
            if (info == null) return -1;
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.value, ref val);
            return 1;
        }
        //////////////////////////////////////////////////////////////////////
        //nominal get
        public static int get_nominal_value(TV_INFO info, ref IntPtr val)
        {
            // Same flow as the base pointer getter, but on the nominal block. It returns 0 when no
            // nominal block exists, otherwise CopyPtrToFormatData's negative code or the computed
            // size (asize for LIST_FMT, element size times asize for the rest).
            if (info == null) return -1;
            if (info.nominal == IntPtr.Zero) return 0;    // value의 size가 0인 경우..
            int rt = class_data_lib.CopyPtrToFormatData(ref info.nominal, val, info.format, info.asize);
            if (rt >= 0)
            {
                if (info.format == V_FORMAT.LIST_FMT)
                {
                    rt = info.asize;
                }
                else
                {
                    rt = HSMS_LIB.get_data_fmt_size(info.format) * info.asize;
                }
            }
            return rt;
        }
        public static int get_nominal_value(TV_INFO info, ref string val)
        {
            // Unlike the value, min and max string readers, this one sets val to an empty string
            // when no nominal block exists, so a 0 return here always leaves a non-null string.
            if (info == null) return -1;
            if (info.format != V_FORMAT.ASCII) return -1;
            if (info.nominal == IntPtr.Zero)
            {
                val = "";
                return 0;
            }
            val = class_data_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize);
            return info.asize;
        }
        public static int get_nominal_value(TV_INFO info, ref bool val)
        {
            // Each typed nominal reader first requires the matching format code and returns -1
            // otherwise. It then resets val and returns 0 when nominal is absent or asize is 0.
            // For BOOLEAN one byte is read, and any nonzero value is true.
            if (info == null) return -1;
            if (info.format != V_FORMAT.BOOLEAN) return -1;
            val = false;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;

            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(info.nominal, buff, 0, 1);
            val = Convert.ToBoolean(buff[0]);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref byte val)
        {
            if (info == null) return -1;
            // The byte reader accepts both BINARY and UI1; every other typed reader demands
            // exactly one format.
            if ((info.format != V_FORMAT.BINARY) && (info.format != V_FORMAT.UI1)) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref sbyte val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.CHAR) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            byte val2 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val2);
            val = (sbyte)val2;
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) return -1;
            // Int16 is paired with format I1 here and Int32 with I2 below. The min, max and array
            // methods use the same pairing, so a change to one pairing has to be made in all of
            // them.
            if (info.format != V_FORMAT.I1) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) return -1;
            // Read as Int16 then cast to UInt16, keeping the bits, as in the base UInt16 reader.
            if (info.format != V_FORMAT.UI2) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            Int16 val2 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val2);
            val = (UInt16)val2;
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I2) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI4) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            Int32 val2 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val2);
            val = (UInt32)val2;
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I8) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI8) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            Int64 val2 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val2);
            val = (UInt64)val2;
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref float val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R4) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        public static int get_nominal_value(TV_INFO info, ref double val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R8) return -1;
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) return 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /////////////////////////////////////////////////////
        //Min get
        public static int get_min_value(TV_INFO info, ref IntPtr val)
        {
            // Same flow as the nominal pointer getter, applied to the min block: 0 when absent, a
            // negative code from CopyPtrToFormatData, or the computed size on success.
            if (info == null) return -1;
            if (info.min == IntPtr.Zero) return 0;    // value의 size가 0인 경우..
            int rt = class_data_lib.CopyPtrToFormatData(ref info.min, val, info.format, info.asize);
            if (rt >= 0)
            {
                if (info.format == V_FORMAT.LIST_FMT)
                {
                    rt = info.asize;
                }
                else
                {
                    rt = HSMS_LIB.get_data_fmt_size(info.format) * info.asize;
                }
            }
            return rt;
        }
        public static int get_min_value(TV_INFO info, ref string val)
        {
            // Returns 0 without touching val when no min block exists, unlike the nominal string
            // reader, which clears val.
            if (info == null) return -1;
            if (info.format != V_FORMAT.ASCII) return -1;
            if (info.min == IntPtr.Zero)
            {
                return 0;
            }
            val = class_data_lib.ptr_to_string_by_format(info.min, info.format, info.asize);
            return info.asize;
        }
        public static int get_min_value(TV_INFO info, ref bool val)
        {
            // The min readers test only that min is non-empty, not asize, so a min block is still
            // read when asize is 0. Each still requires the matching format first and returns -1
            // on a mismatch.
            if (info == null) return -1;
            if (info.format != V_FORMAT.BOOLEAN) return -1;
            val = false;
            if (info.min == IntPtr.Zero) return 0;

            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(info.min, buff, 0, 1);
            val = Convert.ToBoolean(buff[0]);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref byte val)
        {
            if (info == null) return -1;
            if ((info.format != V_FORMAT.BINARY) && (info.format != V_FORMAT.UI1)) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref sbyte val)
        {
            if (info == null) return -1;
            // As in the nominal readers, the CHAR byte is read unsigned and cast to sbyte, keeping
            // its bits.
            if (info.format != V_FORMAT.CHAR) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            byte val2 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val2);
            val = (sbyte)val2;
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I1) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) return -1;
            // UInt16 limits are stored as Int16 bits and cast back, so a stored -1 reads as 65535.
            if (info.format != V_FORMAT.UI2) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            Int16 val2 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val2);
            val = (UInt16)val2;
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I2) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI4) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            Int32 val2 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val2);
            val = (UInt32)val2;
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I8) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI8) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            Int64 val2 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val2);
            val = (UInt64)val2;
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref float val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R4) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        public static int get_min_value(TV_INFO info, ref double val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R8) return -1;
            val = 0;
            if (info.min == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        //////////////////////////////////////////////////////////////	
        //Max 
        public static int get_max_value(TV_INFO info, ref IntPtr val)
        {
            // Same flow as the min pointer getter, applied to the max block.
            if (info == null) return -1;
            if (info.max == IntPtr.Zero) return 0;    // value의 size가 0인 경우..
            int rt = class_data_lib.CopyPtrToFormatData(ref info.max, val, info.format, info.asize);
            if (rt >= 0)
            {
                if (info.format == V_FORMAT.LIST_FMT)
                {
                    rt = info.asize;
                }
                else
                {
                    rt = HSMS_LIB.get_data_fmt_size(info.format) * info.asize;
                }
            }
            return rt;
        }
        public static int get_max_value(TV_INFO info, ref string val)
        {
            // Returns 0 and leaves val as it was when there is no max block.
            if (info == null) return -1;
            if (info.format != V_FORMAT.ASCII) return -1;
            if (info.max == IntPtr.Zero)
            {
                return 0;
            }
            val = class_data_lib.ptr_to_string_by_format(info.max, info.format, info.asize);
            return info.asize;
        }
        public static int get_max_value(TV_INFO info, ref bool val)
        {
            // The max readers use the same checks as the min readers: format first, then only the
            // max pointer, with no asize test.
            if (info == null) return -1;
            if (info.format != V_FORMAT.BOOLEAN) return -1;
            val = false;
            if (info.max == IntPtr.Zero) return 0;

            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(info.max, buff, 0, 1);
            val = Convert.ToBoolean(buff[0]);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref byte val)
        {
            if (info == null) return -1;
            if ((info.format != V_FORMAT.BINARY) && (info.format != V_FORMAT.UI1)) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref sbyte val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.CHAR) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            byte val2 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val2);
            val = (sbyte)val2;
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I1) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) return -1;
            // The unsigned max readers read the signed type of the same width and cast, so bit
            // patterns are preserved.
            if (info.format != V_FORMAT.UI2) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            Int16 val2 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val2);
            val = (UInt16)val2;
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I2) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI4) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            Int32 val2 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val2);
            val = (UInt32)val2;
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.I8) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.UI8) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            Int64 val2 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val2);
            val = (UInt64)val2;
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref float val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R4) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        public static int get_max_value(TV_INFO info, ref double val)
        {
            if (info == null) return -1;
            if (info.format != V_FORMAT.R8) return -1;
            val = 0;
            if (info.max == IntPtr.Zero) return 0;
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        //////////////////////////////////////////////////////////////

        /// <summary>
        /// value iptr의 값을 tv_info의 min max 내에 있는지 체크한다.
        /// </summary>
        /// <param name="info">min max 정보를 가진 tv_info</param>
        /// <param name="val">비교할 포인터</param>
        /// <returns></returns>
        public static int check_val_min_max(TV_INFO info, IntPtr val)
        {
            // Delegates the range test to class_data_lib, using the entry's format and its min and
            // max blocks. The result code comes back unchanged.
            return class_data_lib.prilavel_check_min_max(info.format, val, info.min, info.max, 1);
        }


        /// <summary>
        /// V Array의 크기를 변경한다.
        /// </summary>
        /// <param name="info">대상 tv_info</param>
        /// <param name="new_size">새롭게 변경할 크기</param>
        /// <returns></returns>
        public static int resize_V_array(TV_INFO info, int new_size)
        {
            int rt;
            // realloc_v_data gets value by ref plus the old and new item counts. asize is updated
            // only when it returns 0, so on any other result asize keeps its old count.
            rt = class_data_lib.realloc_v_data(info.format, ref info.value, info.asize, new_size);
            if(rt == 0)
            {
                info.asize = new_size;
            }
            return rt;
        }

        /// <summary>
        /// V Format(LIST)의 list 정하고 Max 개수를 설정한다.
        /// </summary>
        /// <param name="v_info">대상 tv_info_역</param>
        /// <param name="new_size">새롭게 변경할 크기</param>
        /// <returns>0(정상) 음수(변경 실패)</returns>
        public static int resize_V_Linklist(TV_INFO v_info, int new_size)
        {
            // Both branches discard all existing link entries: the count goes to 0, and both
            // arrays are replaced with new ones of the new capacity.
            if (v_info == null) return -1;
            if (v_info.format != V_FORMAT.LIST_FMT) return -1;

            int rt = 0;

            if (new_size == 0)
            {
                // With a capacity of 0, the value block is also freed and cleared, so the pointer
                // getters then report 0 for this entry.
                v_info.link_v_count = 0;
                v_info.link_v_size = new_size;
                v_info.link_vid_list = new uint[new_size];
                v_info.link_vname_list = new string[new_size];
                if (v_info.value != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(v_info.value);
                }
                v_info.value = IntPtr.Zero;
                return rt;
            }
            else
            {
                // A nonzero capacity leaves the value block as it is.
                v_info.link_v_count = 0;
                v_info.link_v_size = new_size;
                v_info.link_vid_list = new uint[new_size];
                v_info.link_vname_list = new string[new_size];

                // Every vid slot is filled with 0xffffffff, so slots not yet written hold that
                // value rather than 0. The name slots are left null.
                for (int i = 0; i < new_size; i++)
                {
                    v_info.link_vid_list[i] = 0xffffffff;
                }

                return rt;
            }
        }

        public static int add_V_Linklist(TV_INFO vinfo, uint vid)
        {
            if (vinfo == null) return -1;
            int rt = 0;
            //해당 V의 format이 LIST인지 체크한다.
            if (vinfo.format != V_FORMAT.LIST_FMT) return -1;
            //불러오고자 하는 항목이 max 개수보다 내에 있는 경우만 불러온다.
            if (!(vinfo.link_v_count < vinfo.link_v_size)) return -1;
            //추가하고자 하는 vid가 존재하는 vid인지 확인.
            TV_INFO info = class_V.get_TV_INFO(vid);
            if (info == null) return -1;
            // The post-increment stores into slot link_v_count and then advances it: with count 1,
            // the vid lands in slot 1 and the count becomes 2. link_vname_list is not filled here.
            vinfo.link_vid_list[vinfo.link_v_count++] = vid;


            return rt;
        }
        /// <summary>
        /// V format list에 추가하고자 하는 vid를 입력한다.
        /// </summary>
        /// <param name="v_info">대상</param>
        /// <param name="xid">추가하고자 하는 vid 번호</param>
        /// <param name="pos">vid의 순서</param>
        /// <returns>0 (정상), 음수(실패)</returns>
        public static int set_V_Linklist(TV_INFO v_info, uint xid, int pos)
        {
            if (v_info == null) return -1;
            if (v_info.format != V_FORMAT.LIST_FMT) return -1;

            // pos must be below link_v_size. A write at link_v_count (the next free slot) extends
            // the list count by one; a write below it rewrites that slot and keeps the count.
            if (pos >= v_info.link_v_size) return -1;

            // The vid is resolved before anything is written, so a failed lookup returns -1 and
            // leaves the list unchanged.
            TV_INFO info = class_V.get_TV_INFO(xid);
            if(info == null) return -1;

            v_info.link_vid_list[pos] = xid;
            // A write past the next free slot does not move the count: with count 1 and pos 3,
            // slot 3 is set and the count stays 1.
            if (pos == v_info.link_v_count) v_info.link_v_count++;

            return 0;
        }

        public static int set_V_Linklist_all(TV_INFO v_info, uint[] vid_list, int size)
        {
            // Replaces the whole list in one call. size must not exceed the current capacity,
            // otherwise the call returns -1.
            if (vid_list == null) return -1;
            if(v_info == null) return -1;
            if (v_info.format != V_FORMAT.LIST_FMT) return -1;
            if (v_info.link_v_size < size) return -1;

            TV_INFO info;
            // Every vid is looked up before any change is made, so one unknown vid returns -1 and
            // leaves the old list intact.
            for(int i=0; i<size; i++)
            {
                info = class_V.get_TV_INFO(vid_list[i]);
                if (info == null) return -1;
            }

            // resize_V_Linklist rebuilds both arrays with exactly size slots, which shrinks the
            // capacity to size. With size 0 it also frees the value block.
            resize_V_Linklist(v_info, size);
            for (int j=0; j<size; j++)
            {
                v_info.link_vid_list[j] = vid_list[j];
            }
            // Count and capacity end up equal, so the list is full, and add_V_Linklist refuses
            // further vids until the list is resized.
            v_info.link_v_count = v_info.link_v_size = size;
            
            return 0;
        }
        //////////////////////////////////////////////////////////////
        // array set
        static public int check_format(TV_INFO vinfo, int format, int size)
        {
            // Shared precondition for the whole-array setters. It returns -1 for null or a format
            // mismatch, -2 when size is below 1 or above asize, and 0 otherwise. With asize 4,
            // sizes 1 through 4 pass and 5 returns -2.
            if (vinfo == null) return -1;
            if (vinfo.format != format) return -1;
            if ((size < 1) || (size > vinfo.asize)) return -2;
            return 0;
        }

        public static int set_value(TV_INFO vinfo, IntPtr value, int size)
        {
            // check_num_format decides which formats this raw-pointer setter allows, and its
            // non-negative result is also what the method returns on success.
            if (vinfo == null || value == IntPtr.Zero) return -1;
            int rt = class_V.check_num_format(vinfo.format);
            if (rt < 0) return rt;
            // Here size is an item count, and it is turned into a byte count. size may not exceed
            // asize, because the data is written in place into the existing buffer.
            if (size > vinfo.asize) return -2;
            int asize = HSMS_LIB.get_data_fmt_size(vinfo.format) * size;
            
            // Marshal.Copy has no overload from one unmanaged pointer to another, so the bytes
            // pass through a managed array. For example, a 4-byte format with size 3 copies 12
            // bytes into the start of value, and elements beyond size keep their old contents.
            byte[] temp = new byte[asize];
            System.Runtime.InteropServices.Marshal.Copy(value, temp, 0, asize);
            System.Runtime.InteropServices.Marshal.Copy(temp, 0, vinfo.value, asize);			
            return rt;
        }

        public static int set_value(TV_INFO vinfo, bool[] value, int size)
        {
            // Each bool is stored as one byte, 1 for true and 0 for false. So {true, false, true}
            // writes 01 00 01 at the start of value, and the remaining elements are left as they
            // were.
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.BOOLEAN, size);
            if (rt < 0) return rt;

            byte[] buff = new byte[size];
            for (int i = 0; i < size; i++)
            {
                if (value[i]) buff[i] = 1;
                else buff[i] = 0;
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, sbyte[] value, int size)
        {
            // The cast to byte keeps the bit pattern, so -1 is stored as 255. A byte array is used
            // because Marshal.Copy has no sbyte overload.
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.CHAR, size);
            if (rt < 0) return rt;

            byte[] buff = new byte[size];
            for (int i = 0; i < size; i++)
            {
                buff[i] = (byte)value[i];
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, byte[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Requires format UI1; unlike the byte readers, this setter does not accept BINARY.
            int rt = check_format(vinfo, V_FORMAT.UI1, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, Int16[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Copied straight from the caller's array by Marshal.Copy's Int16 overload; exactly
            // size elements are written from the start of value.
            int rt = check_format(vinfo, V_FORMAT.I1, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, UInt16[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Marshal.Copy has no unsigned overloads, so the values are cast to Int16 first,
            // keeping their bits. 65535 is stored as -1, which the UInt16 readers turn back into
            // 65535.
            int rt = check_format(vinfo, V_FORMAT.UI2, size);
            if (rt < 0) return rt;
            Int16[] buff = new Int16[size];
            for (int i = 0; i < size; i++)
            {
                buff[i] = (Int16)value[i];
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, Int32[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.I2, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, UInt32[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Same bit-preserving cast through Int32 for the unsigned 32-bit array.
            int rt = check_format(vinfo, V_FORMAT.UI4, size);
            if (rt < 0) return rt;
            Int32[] buff = new Int32[size];
            for (int i = 0; i < size; i++)
            {
                buff[i] = (Int32)value[i];
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, Int64[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.I8, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, UInt64[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Same bit-preserving cast through Int64 for the unsigned 64-bit array.
            int rt = check_format(vinfo, V_FORMAT.UI8, size);
            if (rt < 0) return rt;
            Int64[] buff = new Int64[size];
            for (int i = 0; i < size; i++)
            {
                buff[i] = (Int64)value[i];
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, float[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.R4, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        public static int set_value(TV_INFO vinfo, double[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format(vinfo, V_FORMAT.R8, size);
            if (rt < 0) return rt;
            System.Runtime.InteropServices.Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }

        // array  set pos
        static public int check_format_pos(TV_INFO vinfo, int format, int pos)
        {
            if (vinfo == null) return -1;
            if (vinfo.format != format) return -1;
            // pos must be at least 0 and below asize. A
            // position out of range returns -3, which sits apart from -2, the size error in
            // check_format.
            if ((pos < 0) || (pos >= vinfo.asize)) return -3;
            return 0;
        }

        // pos   pos = -1 은 초기화
        public static int set_value(TV_INFO vinfo, int pos, IntPtr value)
        {
            // Writes one element, of whatever size the format has, at a byte offset of element
            // size times pos. For an 8-byte format and pos 2, the data goes to bytes 16 through 23
            // of value. The range test matches check_format_pos, but the format is vetted by
            // check_num_format rather than by an exact match.
            if (vinfo == null) return -1;
            if (value == IntPtr.Zero) return -1;
            int rt = class_V.check_num_format(vinfo.format);
            if (rt < 0) return rt;
            if ((pos < 0) || (pos >= vinfo.asize)) return -3;
            int asize = HSMS_LIB.get_data_fmt_size(vinfo.format);
            class_data_lib.copy_memory(vinfo.value + (asize * pos), value, asize);
            return rt;
        }


        public static int set_value(TV_INFO vinfo, bool value, int pos)
        {
            // A null vinfo is caught by check_format_pos, which returns -1. BOOLEAN items are one
            // byte each, so pos is also the byte offset, and true is stored as 1.
            int rt = check_format_pos(vinfo, V_FORMAT.BOOLEAN, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];
            if (value) buff[0] = 1;
            else buff[0] = 0;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + pos, 1);
            return rt;
        }
        /// <summary>
        /// V을 세팅하기 위한 함수 
        /// </summary>
        /// <param name="vinfo">V에 대한 tv_info 포인터 </param>
        /// <param name="value">입력하고자 하는 값</param>
        /// <param name="pos">V list 중 몇번째에 넣을 것인가 정하기 pos = -1까지 초기화</param>
        /// <returns></returns>
        public static int set_value(TV_INFO vinfo, sbyte value, int pos)
        {
            // CHAR items are one byte, so pos is also the byte offset here, and the value is
            // stored by its bit pattern.
            int rt = check_format_pos(vinfo, V_FORMAT.CHAR, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];

            buff[0] = (Byte)value;

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, (vinfo.value + pos), 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, byte value, int pos)
        {
            // UI1 items are single bytes written at byte offset pos.
            int rt = check_format_pos(vinfo, V_FORMAT.UI1, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, Int16 value, int pos)
        {
            // The offset is scaled by the element size by hand: 2 bytes here, so pos 3 writes
            // bytes 6 and 7. The 4- and 8-byte setters below scale by 4 and 8 in the same way.
            int rt = check_format_pos(vinfo, V_FORMAT.I1, pos);
            if (rt < 0) return rt;
            Int16[] buff = new Int16[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 2*pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, UInt16 value, int pos)
        {
            // Cast to Int16 keeping the bits, because Marshal.Copy lacks a UInt16 overload.
            int rt = check_format_pos(vinfo, V_FORMAT.UI2, pos);
            if (rt < 0) return rt;
            Int16[] buff = new Int16[1];
            buff[0] = (Int16)value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 2 * pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, Int32 value, int pos)
        {
            int rt = check_format_pos(vinfo, V_FORMAT.I2, pos);
            if (rt < 0) return rt;
            Int32[] buff = new Int32[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 4 * pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, UInt32 value, int pos)
        {
            // UInt32 is stored as Int32 bits at a 4-byte stride.
            int rt = check_format_pos(vinfo, V_FORMAT.UI4, pos);
            if (rt < 0) return rt;
            Int32[] buff = new Int32[1];
            buff[0] = (Int32)value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 4*pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, Int64 value, int pos)
        {
            int rt = check_format_pos(vinfo, V_FORMAT.I8, pos);
            if (rt < 0) return rt;
            Int64[] buff = new Int64[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 8 * pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, UInt64 value, int pos)
        {
            // UInt64 is stored as Int64 bits at an 8-byte stride.
            int rt = check_format_pos(vinfo, V_FORMAT.UI8, pos);
            if (rt < 0) return rt;
            Int64[] buff = new Int64[1];
            buff[0] = (Int64)value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 8 * pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, float value, int pos)
        {
            int rt = check_format_pos(vinfo, V_FORMAT.R4, pos);
            if (rt < 0) return rt;
            float[] buff = new float[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 4 * pos, 1);
            return rt;
        }

        public static int set_value(TV_INFO vinfo, double value, int pos)
        {
            int rt = check_format_pos(vinfo, V_FORMAT.R8, pos);
            if (rt < 0) return rt;
            double[] buff = new double[1];
            buff[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value + 8 * pos, 1);
            return rt;
        }


        // array get
        static public int check_format_get(TV_INFO vinfo, int format, int size)
        {
            // Unlike check_format, a size mismatch is not an error here. It returns 1 when the V
            // holds more items than asked for and 2 when it holds fewer, and callers still copy.
            // The size < 1 test runs only after both comparisons, so it is reached only when asize
            // equals size. Example: asize 5 with size 3 gives 1; asize 2 with size 4 gives 2.
            if (vinfo == null) return -1;
            if (vinfo.format != format) return -1;
            if (vinfo.asize > size) return 1;      // v의 size가 클때 1
            if (vinfo.asize < size) return 2;      // v의 size가 작을때 2
            if (size < 1) return -2;
            return 0;
        }
        public static int get_value(TV_INFO vinfo, IntPtr value, int size)
        {
            // Copies at most asize elements, because the byte count is element size times the
            // smaller of size and asize. With a 2-byte format, asize 3 and size 5, it copies 6
            // bytes and returns 2. The final comparisons give 1 or 2 on a size mismatch; otherwise
            // check_num_format's result is returned.
            if (vinfo == null || value == IntPtr.Zero) return -1;
            int rt = class_V.check_num_format(vinfo.format);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            int tsize = HSMS_LIB.get_data_fmt_size(vinfo.format) * Math.Min(size, vinfo.asize);
            // A managed array is the middle step because Marshal.Copy cannot copy between two
            // unmanaged pointers.
            byte[] temp = new byte[tsize];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, temp, 0, tsize);
            System.Runtime.InteropServices.Marshal.Copy(temp, 0, value, tsize);			
            if (vinfo.asize < size)
                return 2;  // V 배열의 크기가 입력값보다 작다 : 2
            if (vinfo.asize > size)
                return 1;  // V 배열의 크기가 입력값보다 크다: 1
            return rt;
        }
        public static int get_value(TV_INFO vinfo, bool[] value, int size)
        {
            // When the V is smaller (2), size drops to asize, so only existing items are read and
            // the later slots of the caller's array are left untouched. When it is larger (1),
            // only the first size items are read. Any nonzero byte becomes true.
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.BOOLEAN, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            byte[] buff = new byte[size];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = ((buff[i] == 0) ? false : true);
            }
            return rt;
        }
        public static int get_value(TV_INFO vinfo, sbyte[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Bytes are cast back to sbyte, so a stored 255 becomes -1, matching the sbyte setter.
            int rt = check_format_get(vinfo, V_FORMAT.CHAR, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            byte[] buff = new byte[size];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (sbyte)buff[i];
            }
            return rt;
        }
        public static int get_value(TV_INFO vinfo, byte[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // On a 0 or 1 result, size items are copied; on 2, only asize items. The caller's
            // array must hold at least that many items for Marshal.Copy to succeed.
            int rt = check_format_get(vinfo, V_FORMAT.UI1, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, Int16[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.I1, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, UInt16[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Read as Int16 and then cast, which reverses the UInt16 setter: a stored -1 comes
            // back as 65535.
            int rt = check_format_get(vinfo, V_FORMAT.UI2, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            Int16[] buff = new Int16[size];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt16)buff[i];
            }
            return rt;
        }
        public static int get_value(TV_INFO vinfo, Int32[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.I2, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, UInt32[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Read as Int32 and cast to UInt32 item by item, keeping the bits.
            int rt = check_format_get(vinfo, V_FORMAT.UI4, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            Int32[] buff = new Int32[size];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt32)buff[i];
            }
            return rt;
        }
        public static int get_value(TV_INFO vinfo, Int64[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.I8, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, UInt64[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            // Read through an Int64 buffer and cast to UInt64 item by item.
            int rt = check_format_get(vinfo, V_FORMAT.UI8, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            Int64[] buff = new Int64[size];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt64)buff[i];
            }
            System.Runtime.InteropServices.Marshal.Copy(buff, 0, vinfo.value, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, float[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.R4, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, double[] value, int size)
        {
            if ((vinfo == null) || (value == null)) return -1;
            int rt = check_format_get(vinfo, V_FORMAT.R8, size);
            if (rt < 0) return rt;
            if (rt == 2) size = vinfo.asize;
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value, value, 0, size);
            return rt;
        }

        // array  get pos
        public static int get_value(TV_INFO vinfo, ref bool value, int pos)
        {
            // Reads one element at pos, which check_format_pos requires to lie in 0 through
            // asize-1. BOOLEAN items are single bytes, and any nonzero byte is true.
            if (vinfo == null) return -1;
            int rt = check_format_pos(vinfo, V_FORMAT.BOOLEAN, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + pos, buff, 0, 1);
            value = ((buff[0] == 0) ? false : true);
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref sbyte value, int pos)
        {
            if (vinfo == null) return -1;
            // The byte offset equals pos; the byte is cast back to sbyte, keeping its bits.
            int rt = check_format_pos(vinfo, V_FORMAT.CHAR, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + pos, buff, 0, 1);
            value = (sbyte)buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref byte value, int pos)
        {
            if (vinfo == null) return -1;
            int rt = check_format_pos(vinfo, V_FORMAT.UI1, pos);
            if (rt < 0) return rt;
            byte[] buff = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref Int16 value, int pos)
        {
            if (vinfo == null) return -1;
            // The offset is 2 times pos, matching the Int16 setter, so the element written at pos
            // is read back from the same two bytes.
            int rt = check_format_pos(vinfo, V_FORMAT.I1, pos);
            if (rt < 0) return rt;
            Int16[] buff = new Int16[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 2*pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref UInt16 value, int pos)
        {
            if (vinfo == null) return -1;
            // Read as Int16 and cast to UInt16, so the bits written by the UInt16 setter come back
            // unchanged.
            int rt = check_format_pos(vinfo, V_FORMAT.UI2, pos);
            if (rt < 0) return rt;
            Int16[] buff = new Int16[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 2 *pos, buff, 0, 1);
            value = (UInt16)buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref Int32 value, int pos)
        {
            if (vinfo == null) return -1;
            // 4-byte stride, as in the Int32 setter: pos 2 reads bytes 8 through 11.
            int rt = check_format_pos(vinfo, V_FORMAT.I2, pos);
            if (rt < 0) return rt;
            Int32[] buff = new Int32[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 4 *pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref UInt32 value, int pos)
        {
            if (vinfo == null) return -1;
            int rt = check_format_pos(vinfo, V_FORMAT.UI4, pos);
            if (rt < 0) return rt;
            Int32[] buff = new Int32[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 4*pos, buff, 0, 1);
            value = (UInt32)buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref Int64 value, int pos)
        {
            if (vinfo == null) return -1;
            // 8-byte stride, as in the Int64 setter: pos 1 reads bytes 8 through 15.
            int rt = check_format_pos(vinfo, V_FORMAT.I8, pos);
            if (rt < 0) return rt;
            Int64[] buff = new Int64[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 8 * pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref UInt64 value, int pos)
        {
            if (vinfo == null) return -1;
            int rt = check_format_pos(vinfo, V_FORMAT.UI8, pos);
            if (rt < 0) return rt;
            Int64[] buff = new Int64[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 8 * pos, buff, 0, 1);
            value = (UInt64)buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref float value, int pos)
        {
            if (vinfo == null) return -1;
            // 4-byte stride for R4 items, matching the float setter.
            int rt = check_format_pos(vinfo, V_FORMAT.R4, pos);
            if (rt < 0) return rt;
            float[] buff = new float[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value + 4*pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }
        public static int get_value(TV_INFO vinfo, ref double value, int pos)
        {
            if (vinfo == null) return -1;
            // 8-byte stride for R8 items, matching the double setter.
            int rt = check_format_pos(vinfo, V_FORMAT.R8, pos);
            if (rt < 0) return rt;
            double[] buff = new double[1];
            System.Runtime.InteropServices.Marshal.Copy(vinfo.value+8*pos, buff, 0, 1);
            value = buff[0];
            return rt;
        }


    }
}
