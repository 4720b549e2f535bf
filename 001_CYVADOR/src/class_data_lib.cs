/*
 * Moves typed values between managed code and unmanaged buffers from DSH_Malloc, and reads them
 * back. HSMS_DEFINE format codes decide each element's width: one byte for INT8, UINT8, ASCII and
 * BARRY, two for the 16-bit formats, four for the 32-bit formats and FLOAT32, and eight for the
 * 64-bit formats and FLOAT64. CHAR and WCHAR are handled as strings copied through StrToTasmMem.
 * Buffers are built by set_value_to_ptr, StringToFormatData, PtrToFormatData and
 * CopyPtrToFormatData, read by get_ptr_to_value, the IntPtr_to_ readers and
 * ptr_to_string_by_format, and resized by realloc_v_data. Unsigned values travel through the
 * signed Marshal.Copy overloads as the same bit pattern.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Everything here is static except copy_byte_array, which needs an instance even though it
    /// reads no instance state.
    /// </summary>
    public class class_data_lib
    {
        /// <summary>
        /// Copies size bytes from src to dst by way of a managed byte array. A size of zero or a
        /// zero src does nothing and leaves dst untouched. A negative size makes the array
        /// allocation throw.
        /// </summary>
        public static void copy_memory(IntPtr dst, IntPtr src, int size)
        {
            if (size == 0)
                return;

            if (src == IntPtr.Zero)
                return;

            // Marshal.Copy has no pointer-to-pointer overload, so the bytes are staged here. The
            // whole source is read before anything is written, so overlapping regions still copy
            // correctly.
            byte[] b = new byte[size];
            Marshal.Copy(src, b, 0, size);
            Marshal.Copy(b, 0, dst, size);
        }
        /// <summary>
        /// Writes one byte per element, 1 for true and 0 for false. size is an element count. It
        /// must not exceed src.Length, or the loop throws IndexOutOfRangeException before anything
        /// reaches dst.
        /// </summary>
        public static void copy_memory(bool[] src, IntPtr dst, int size)
        {
            byte[] b = new byte[size];
            for(int i = 0; i < size; i++)
            {
                b[i] = 0;
                if(src[i])
                    b[i] = 1;
            }

            Marshal.Copy(b, 0, dst, size);
        }
        /// <summary>
        /// The cast keeps the bit pattern in C#'s default unchecked context. For example, -1 is
        /// written as 0xFF and -128 as 0x80.
        /// </summary>
        public static void copy_memory(sbyte[] src, IntPtr dst, int size)
        {
            byte[] b = new byte[size];
            for (int i = 0; i < size; i++)
            {
                b[i] = (byte)src[i];
            }

            Marshal.Copy(b, 0, dst, size);
        }

        /// <summary>
        /// Marshal.Copy has no ushort overload, so each value goes through short. For example,
        /// 65535 becomes -1 and is still written as 0xFFFF. size counts elements, so 2*size bytes
        /// are written.
        /// </summary>
        public static void copy_memory(ushort[] src, IntPtr dst, int size)
        {
            short[] b = new short[size];
            for (int i = 0; i < size; i++)
            {
                b[i] = (short)src[i];
            }

            Marshal.Copy(b, 0, dst, size);
        }
        /// <summary>
        /// Same method as the ushort overload, through int. 4*size bytes are written, and
        /// 4294967295 is stored as 0xFFFFFFFF.
        /// </summary>
        public static void copy_memory(uint[] src, IntPtr dst, int size)
        {
            int[] b = new int[size];
            for (int i = 0; i < size; i++)
            {
                b[i] = (int)src[i];
            }

            Marshal.Copy(b, 0, dst, size);
        }
        /// <summary>
        /// Same method through long. 8*size bytes are written at dst.
        /// </summary>
        public static void copy_memory(ulong[] src, IntPtr dst, int size)
        {
            long[] b = new long[size];
            for (int i = 0; i < size; i++)
            {
                b[i] = (long)src[i];
            }

            Marshal.Copy(b, 0, dst, size);
        }

        /// <summary>
        /// Reads size bytes and treats any nonzero byte as true, so a stored 0x02 reads as true.
        /// dst must already hold at least size elements.
        /// </summary>
        public static void copy_memory(IntPtr ptr, bool[] dst, int size)
        {
            byte[] b = new byte[size];
            Marshal.Copy(ptr, b, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = false;
                if(b[i] > 0)
                    dst[i] = true;
            }
        }
        /// <summary>
        /// Reverse of the sbyte writer: a stored 0xFF comes back as -1.
        /// </summary>
        public static void copy_memory(IntPtr ptr, sbyte[] dst, int size)
        {
            byte[] b = new byte[size];
            Marshal.Copy(ptr, b, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = (sbyte)b[i];
            }
        }

        /// <summary>
        /// Reads 2*size bytes as shorts and reinterprets each one, so 0xFFFF comes back as 65535
        /// rather than -1.
        /// </summary>
        public static void copy_memory(IntPtr ptr, ushort[] dst, int size)
        {
            short[] b = new short[size];
            Marshal.Copy(ptr, b, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = (ushort)b[i];
            }
        }
        /// <summary>
        /// Reads 4*size bytes. A stored 0xFFFFFFFF comes back as 4294967295.
        /// </summary>
        public static void copy_memory(IntPtr ptr, uint[] dst, int size)
        {
            int[] b = new int[size];
            Marshal.Copy(ptr, b, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = (uint)b[i];
            }
        }
        /// <summary>
        /// Reads 8*size bytes as longs and reinterprets each one as ulong.
        /// </summary>
        public static void copy_memory(IntPtr ptr, ulong[] dst, int size)
        {
            long[] b = new long[size];
            Marshal.Copy(ptr, b, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = (ulong)b[i];
            }
        }
        public static int CopyPtrToFormatData_A(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            // A pure forwarder: the result, the ownership of dptr and the failure behaviour are
            // exactly those of CopyPtrToFormatData.
            return CopyPtrToFormatData(ref dptr, sptr, fmt, size);
        }
        //  データ領域(aptr)からのサイズのコピー
        public static int CopyPtrToFormatData_B(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            // Runs the same switch as CopyPtrToFormatData. Only the numbers given to DSH_Malloc
            // and the log text differ, so a change to either method's size rules belongs in both.
            int ret = 0;
            // A zero source makes dptr zero and returns 0 before anything is freed or allocated.
            if (sptr == IntPtr.Zero)
            {
                dptr = sptr;
                return ret;
            }

            // fsize is the per-element byte width that HSMS_LIB.get_data_fmt_size reports for fmt.
            // The buffer below is fsize*size bytes.
            int fsize = HSMS_LIB.get_data_fmt_size(fmt);
            // The buffer dptr held on entry is released here. Any other reference the caller kept
            // to it is invalid after the call.
            if (dptr != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(dptr);
            }

            // The allocation is made before the switch, so the CHAR, L and default branches must
            // free it again. Each case's copy length comes from its own width, not from fsize, and
            // has to fit in fsize*size.
            dptr = DSH_Malloc.AllocMem(fsize * size, 1019);
            try
            {
                switch (fmt)
                {
                    //  1BYTE ?
                    case HSMS_DEFINE.VAR_ASCII:
                    // ASCII and BARRY are one byte per element, so exactly size bytes are copied.
                    case HSMS_DEFINE.VAR_BARRY:
                        copy_memory(dptr, sptr, size);
                        break;
                    case HSMS_DEFINE.VAR_BOOLEAN:
                    case HSMS_DEFINE.VAR_INT32:
                    case HSMS_DEFINE.VAR_UINT32:
                        // BOOLEAN copies a single four-byte value whatever size says. With size 3,
                        // only 4 bytes are copied into the fsize*3 buffer.
                        if (fmt == HSMS_DEFINE.VAR_BOOLEAN)
                            size = 1;
                        copy_memory(dptr, sptr, 4 * size);
                        break;
                    case HSMS_DEFINE.VAR_INT64:
                    case HSMS_DEFINE.VAR_FLOAT64:
                    case HSMS_DEFINE.VAR_UINT64:
                        // Eight bytes per element: with size 2, 16 bytes are copied.
                        copy_memory(dptr, sptr, 8 * size);
                        break;
                    case HSMS_DEFINE.VAR_INT8:
                    case HSMS_DEFINE.VAR_UINT8:
                        copy_memory(dptr, sptr, size);
                        break;
                    case HSMS_DEFINE.VAR_INT16:
                    case HSMS_DEFINE.VAR_UINT16:
                        // Two bytes per element: with size 4, 8 bytes are copied.
                        copy_memory(dptr, sptr, 2 * size);
                        break;
                    case HSMS_DEFINE.VAR_FLOAT32:
                        copy_memory(dptr, sptr, 4 * size);
                        break;
                    case HSMS_DEFINE.VAR_CHAR:
                    case HSMS_DEFINE.VAR_WCHAR:
                        // The sized buffer is dropped. For both CHAR and WCHAR the source is read
                        // as an ANSI string up to its first zero byte, and size plays no part.
                        DSH_Malloc.FreeMemory(dptr);
                        string str = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(sptr);
                        dptr = DSH_Malloc.StrToTasmMem(str, 1028);
                        break;
                    case HSMS.ICODE_L:
                        // An L value is one int (its count), as set_value_to_ptr(int) makes it.
                        DSH_Malloc.FreeMemory(dptr);
                        dptr = set_value_to_ptr(Marshal.ReadInt32(sptr));
                        break;
                    default:
                        // An unknown format returns -1 with the fresh buffer released and dptr zero.
                        DSH_Malloc.FreeMemory(dptr);
                        dptr = IntPtr.Zero;
                        return -1;
                }
            }
            catch
            {
                // Any exception is logged and swallowed. dptr keeps whatever it held at that
                // moment, and the method still returns 0.
                EngAPI.OutLog("!! error - CopyPtrToFormatData_A");
            }
            finally
            {
                ret = 0;
            }

            // Success and a caught exception both return 0. Only an unknown format gives -1.
            return 0;
        }
        /// <summary>
        /// Replaces dptr with a new buffer holding size elements of format fmt copied from sptr.
        /// Returns 0, or -1 when fmt is not one of the handled codes. CopyPtrToFormatData_A
        /// forwards here.
        /// </summary>
        public static int CopyPtrToFormatData(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            int ret = 0;
            if (sptr == IntPtr.Zero)
            {
                dptr = sptr;
                return ret;
            }

            // Worked example: for VAR_INT16 with size 5, the buffer is fsize*5 bytes and the INT16
            // case copies 10 bytes from sptr into it.
            int fsize = HSMS_LIB.get_data_fmt_size(fmt);
            if (dptr != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(dptr);
            }

            // The new buffer is stored in dptr before any copying. An exception thrown by a copy
            // therefore leaves dptr pointing at a buffer that is only partly filled.
            dptr = DSH_Malloc.AllocMem(fsize * size, 1010);
            try
            {
                switch (fmt)
                {
                    //  1BYTE ?
                    case HSMS_DEFINE.VAR_ASCII:
                    case HSMS_DEFINE.VAR_BARRY:
                        copy_memory(dptr, sptr, size);
                        break;
                    case HSMS_DEFINE.VAR_BOOLEAN:
                    case HSMS_DEFINE.VAR_INT32:
                    case HSMS_DEFINE.VAR_UINT32:
                        if(fmt == HSMS_DEFINE.VAR_BOOLEAN)
                            size = 1;
                        copy_memory(dptr, sptr, 4 * size);
                        break;
                    case HSMS_DEFINE.VAR_INT64:
                    case HSMS_DEFINE.VAR_FLOAT64:
                    case HSMS_DEFINE.VAR_UINT64:
                        copy_memory(dptr, sptr, 8 * size);
                        break;
                    case HSMS_DEFINE.VAR_INT8:
                    case HSMS_DEFINE.VAR_UINT8:
                        copy_memory(dptr, sptr, size);
                        break;
                    case HSMS_DEFINE.VAR_INT16:
                    case HSMS_DEFINE.VAR_UINT16:
                        copy_memory(dptr, sptr, 2 * size);
                        break;
                    case HSMS_DEFINE.VAR_FLOAT32:
                        copy_memory(dptr, sptr, 4 * size);
                        break;
                    case HSMS_DEFINE.VAR_CHAR:
                    case HSMS_DEFINE.VAR_WCHAR:
                        DSH_Malloc.FreeMemory(dptr);
                        // PtrToStringAnsi stops at the first zero byte, so a source such as
                        // "AB\0CD" yields "AB".
                        string str = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(sptr);
                        dptr = DSH_Malloc.StrToTasmMem(str, 1029);
                        break;
                    case HSMS.ICODE_L:
                        // An L value is one int (its count), as set_value_to_ptr(int) makes it.
                        DSH_Malloc.FreeMemory(dptr);
                        // Only the first four bytes of sptr are read. A count of 3 produces a new
                        // four-byte buffer holding 3.
                        dptr = set_value_to_ptr(Marshal.ReadInt32(sptr));
                        break;
                    default:
                        // An unknown format returns -1 with the fresh buffer released and dptr zero.
                        DSH_Malloc.FreeMemory(dptr);
                        dptr = IntPtr.Zero;
                        return -1;
                }
            }
            catch
            {
                // As in the _B variant, a failure is only logged. The caller sees 0 and cannot
                // tell that the copy failed.
                EngAPI.OutLog("!! error - CopyPtrToFormatData()");
            }
            finally
            {
                ret = 0;
            }

            return 0;
        }

        // the programs' name of prilavel_check_min_max
        public static int dsh_check_min_max(int fmt, IntPtr val, IntPtr min, IntPtr max, int asize) { return prilavel_check_min_max(fmt, val, min, max, asize); }

        /// <summary>
        /// Compares the single value at val with the bounds at min and max, all read in format fmt.
        /// Returns 0 when the value is in range, -2 when it is below min and -3 when it is above
        /// max. asize is used only for VAR_CHAR.
        /// </summary>
        public static int prilavel_check_min_max(int fmt, IntPtr val, IntPtr min, IntPtr max, int asize)
        {
            int ret = 0;
            // A zero value pointer, or a zero bound, counts as in range and returns 0 without
            // reading memory.
            if (val == IntPtr.Zero)
                return 0;
            if (min == IntPtr.Zero || max == IntPtr.Zero)
                return 0;

            switch (fmt)
            {
                case HSMS_DEFINE.VAR_CHAR:
                    // Each string is padded with spaces or cut to asize by
                    // ptr_to_string_by_length. With asize 4, "AB" is compared as "AB  ".
                    string cval = ptr_to_string_by_length(val, asize);
                    string cmin = ptr_to_string_by_length(min, asize);
                    string cmax = ptr_to_string_by_length(max, asize);
                    // The two-argument string.Compare uses the current culture, so the order
                    // follows culture rules rather than raw byte values. With min "AA" and max
                    // "AZ", the value "AB" returns 0.
                    if (string.Compare(cval, cmin) < 0)
                    {
                        ret = -2;
                    }
                    else if (string.Compare(cval, cmax) > 0)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_INT8:
                    // A stored 0xFF reads as -1 here, so it falls below a min of 0 and returns -2.
                    sbyte i8_val = IntPtr_to_i8(val);
                    sbyte i8_min = IntPtr_to_i8(min);
                    sbyte i8_max = IntPtr_to_i8(max);
                    // min is tested first. When min is greater than max, a value below min gives
                    // -2, and any other value above max gives -3.
                    if (i8_val < i8_min)
                    {
                        ret = -2;
                    }
                    else if (i8_val > i8_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_INT16:
                    short i16_val = IntPtr_to_i16(val);
                    short i16_min = IntPtr_to_i16(min);
                    short i16_max = IntPtr_to_i16(max);

                    if (i16_val < i16_min)
                    {
                        ret = -2;
                    }
                    else if (i16_val > i16_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_INT32:
                    int i32_val = IntPtr_to_i32(val);
                    int i32_min = IntPtr_to_i32(min);
                    int i32_max = IntPtr_to_i32(max);

                    if (i32_val < i32_min)
                    {
                        ret = -2;
                    }
                    else if (i32_val > i32_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_INT64:
                    long i64_val = IntPtr_to_i64(val);
                    long i64_min = IntPtr_to_i64(min);
                    long i64_max = IntPtr_to_i64(max);

                    if (i64_val < i64_min)
                    {
                        ret = -2;
                    }
                    else if (i64_val > i64_max)
                    {
                        ret = -3;
                    }
                    break;
                // UINT8 and ASCII compare as unsigned bytes: 0xFF is 255, so it is above a max of
                // 100 and gives -3.
                case HSMS_DEFINE.VAR_UINT8:
                case HSMS_DEFINE.VAR_ASCII:
                    byte uint8_val = IntPtr_to_u8(val);
                    byte uint8_min = IntPtr_to_u8(min);
                    byte uint8_max = IntPtr_to_u8(max);

                    if (uint8_val < uint8_min)
                    {
                        ret = -2;
                    }
                    else if (uint8_val > uint8_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_UINT16:
                    ushort uint16_val = IntPtr_to_u16(val);
                    ushort uint16_min = IntPtr_to_u16(min);
                    ushort uint16_max = IntPtr_to_u16(max);

                    if (uint16_val < uint16_min)
                    {
                        ret = -2;
                    }
                    else if (uint16_val > uint16_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_UINT32:
                    // Unsigned comparison: the bit pattern 0xFFFFFFFF is 4294967295 here, whereas
                    // the INT32 case reads it as -1.
                    uint uint32_val = IntPtr_to_u32(val);
                    uint uint32_min = IntPtr_to_u32(min);
                    uint uint32_max = IntPtr_to_u32(max);

                    if (uint32_val < uint32_min)
                    {
                        ret = -2;
                    }
                    else if (uint32_val > uint32_max)
                    {
                        ret = -3;
                    }
                    break;

                case HSMS_DEFINE.VAR_UINT64:
                    ulong uint64_val = IntPtr_to_u64(val);
                    ulong uint64_min = IntPtr_to_u64(min);
                    ulong uint64_max = IntPtr_to_u64(max);

                    if (uint64_val < uint64_min)
                    {
                        ret = -2;
                    }
                    else if (uint64_val > uint64_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_FLOAT32:
                    // Any comparison with NaN is false, so a NaN value, or NaN bounds, leave ret
                    // at 0.
                    float float_val = IntPtr_to_float(val);
                    float float_min = IntPtr_to_float(min);
                    float float_max = IntPtr_to_float(max);

                    if (float_val < float_min)
                    {
                        ret = -2;
                    }
                    else if (float_val > float_max)
                    {
                        ret = -3;
                    }
                    break;
                case HSMS_DEFINE.VAR_FLOAT64:
                    double dbl_val = IntPtr_to_double(val);
                    double dbl_min = IntPtr_to_double(min);
                    double dbl_max = IntPtr_to_double(max);

                    if (dbl_val < dbl_min)
                    {
                        ret = -2;
                    }
                    else if (dbl_val > dbl_max)
                    {
                        ret = -3;
                    }
                    break;
                // Formats without a case, such as BOOLEAN, BARRY, WCHAR and the HSMS codes, are
                // never range-checked and always return 0.
                default:
                    break;
            }
            return ret;
        }
        public static int IntPtr_to_int_by_format(IntPtr ptr, int format)
        {
            int val = 0;
            try
            {
                switch (format)
                {
                    case HSMS.ICODE_B:
                    case HSMS.ICODE_BOOLEAN:
                    case HSMS.ICODE_I1:
                    case HSMS.ICODE_U1:
                        val = IntPtr_to_u8(ptr);
                        break;
                    case HSMS.ICODE_I2:
                    case HSMS.ICODE_U2:
                        val = IntPtr_to_u16(ptr);
                        break;
                    case HSMS.ICODE_I4:
                    case HSMS.ICODE_U4:
                        val = IntPtr_to_i32(ptr);
                        break;
                    case 27:
                    case 43:
                        break;
                }
            }
            catch
            {
                EngAPI.OutLog("!! error -IntPtr_to_int_by_format C()");
            }
            finally
            {
                val = 0;
            }
            return val;
        }
        /// <summary>
        /// Reads one byte at p as signed, so 0x80 gives -128. None of these readers checks p.
        /// Callers such as prilavel_check_min_max and ptr_to_string_by_format test for zero before
        /// calling them.
        /// </summary>
        public static sbyte IntPtr_to_i8(IntPtr p)
        {
            byte[] ch_data = new byte[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return (sbyte)(ch_data[0]);
        }
        /// <summary>
        /// Reads one byte at p with no sign, so 0x80 gives 128.
        /// </summary>
        public static byte IntPtr_to_u8(IntPtr p)
        {
            byte[] ch_data = new byte[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }

        /// <summary>
        /// Reads two bytes at p in the machine's byte order.
        /// </summary>
        public static short IntPtr_to_i16(IntPtr p)
        {
            short[] ch_data = new short[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }
        /// <summary>
        /// Reads through short and reinterprets the value, so 0xFFFF gives 65535.
        /// </summary>
        public static ushort IntPtr_to_u16(IntPtr p)
        {
            short[] ch_data = new short[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return (ushort)ch_data[0];
        }

        public static int IntPtr_to_i32(IntPtr p)
        {
            int[] ch_data = new int[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }
        /// <summary>
        /// Reads four bytes through int, so 0xFFFFFFFF gives 4294967295.
        /// </summary>
        public static uint IntPtr_to_u32(IntPtr p)
        {
            int[] ch_data = new int[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return (uint)ch_data[0];
        }
        public static long IntPtr_to_i64(IntPtr p)
        {
            long[] ch_data = new long[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }

        /// <summary>
        /// Reads eight bytes through long and returns the same bits as ulong.
        /// </summary>
        public static ulong IntPtr_to_u64(IntPtr p)
        {
            long[] ch_data = new long[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return (ulong)ch_data[0];
        }
        /// <summary>
        /// Reads four bytes as an IEEE single. The double reader below reads eight bytes as an IEEE
        /// double.
        /// </summary>
        public static float IntPtr_to_float(IntPtr p)
        {
            float[] ch_data = new float[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }
        public static double IntPtr_to_double(IntPtr p)
        {
            double[] ch_data = new double[1];
            Marshal.Copy(p, ch_data, 0, 1);
            return ch_data[0];
        }

        /// <summary>
        /// Resizes an item of new_size elements. VAR_CHAR and VAR_BOOLEAN are refused (-1) and left
        /// unchanged. A zero new_size frees the buffer and clears valptr. An equal size does nothing.
        /// </summary>
        public static int realloc_v_data(int fmt, ref IntPtr valptr, int curr_size, int new_size)
        {
            int ret = 0;
            if (fmt == HSMS_DEFINE.VAR_CHAR || fmt == HSMS_DEFINE.VAR_BOOLEAN)
                return -1;
            if (new_size == 0)
            {
                if (valptr != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(valptr);
                    valptr = IntPtr.Zero;
                }
                return 0;
            }

            if (curr_size == new_size)
            {
                return 0;
            }
            // Worked example: with a four-byte format, curr_size 10 and new_size 3, fsize is 12.
            int dsize = HSMS_LIB.get_data_fmt_size(fmt);
            int fsize = dsize * new_size;

            // 追加分の要素は0クリア
            IntPtr tmp_valptr = DSH_Malloc.CAllocMem(fsize, 1011);
            // Shrinking copies only the first new_size elements. In the example, 12 of the 40
            // bytes are kept.
            if (new_size < curr_size)
            {
                //  new_size 要素分のコピー
                copy_memory(tmp_valptr, valptr, fsize);
                // The old buffer is released once its contents are copied. Other references to it
                // are invalid afterwards.
                DSH_Malloc.FreeMemory(valptr);
                valptr = tmp_valptr;
            }
            else
            {   //  データ完全コピー
                // Growing copies all curr_size elements. With an eight-byte format, curr_size 2
                // and new_size 5, 16 bytes are copied into a 40-byte buffer.
                copy_memory(tmp_valptr, valptr, dsize * curr_size);
                DSH_Malloc.FreeMemory(valptr);
                valptr = tmp_valptr;
            }
            return ret;
        }
        public void copy_byte_array(IntPtr ptr, byte[] src, int size)
        {
            // Copies the first size bytes of src to ptr. src must hold at least size bytes.
            Marshal.Copy(src, 0, ptr, size);
        }
        //  文字列をIntPtrへ変換
        public static IntPtr set_value_to_ptr(string value)
        {
            // Each overload that returns a pointer allocates a new buffer exactly as wide as its
            // type, writes the value into it and returns it. The caller then owns that buffer.
            IntPtr ptr = DSH_Malloc.StrToTasmMem(value, 1119);
            return ptr; 
        }
        public static IntPtr set_value_to_ptr(byte value)
        {
            IntPtr ptr = DSH_Malloc.AllocMem(1, 1112);
            byte[] ch_buf = new byte[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        public static IntPtr set_value_to_ptr(bool value)
        {
            // A bool is stored here as one byte, 1 or 0. The BOOLEAN format elsewhere in this
            // class is handled as four bytes.
            IntPtr ptr = DSH_Malloc.AllocMem(1, 1112);
            byte[] ch_buf = new byte[1];
            ch_buf[0] = Convert.ToByte(value);
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        public static IntPtr set_value_to_ptr(short value)
        {
            IntPtr ptr = DSH_Malloc.AllocMem(2, 1113);
            short[] ch_buf = new short[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        public static IntPtr set_value_to_ptr(int value)
        {
            // Four bytes in the machine's order. The ICODE_L branches of CopyPtrToFormatData use
            // this to hold an L item's count.
            IntPtr ptr = DSH_Malloc.AllocMem(4, 1114);
            int[] ch_buf = new int[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }

        public static IntPtr set_value_to_ptr(long value)
        {
            // Eight bytes written through Marshal.Copy, in the machine's byte order.
            IntPtr ptr = DSH_Malloc.AllocMem(8, 1115);
            long[] ch_buf = new long[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        public static IntPtr set_value_to_ptr(float value)
        {
            IntPtr ptr = DSH_Malloc.AllocMem(4, 1116);
            float[] ch_buf = new float[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        public static IntPtr set_value_to_ptr(double value)
        {
            IntPtr ptr = DSH_Malloc.AllocMem(8, 1117);
            double[] ch_buf = new double[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, ptr, 1);
            return ptr;
        }
        //-----
        //  文字列をIntPtrへ変換
        public static int set_value_to_ptr(ref IntPtr dst_ptr, string value)
        {
            // The ref overloads store a new buffer in dst_ptr and always return 0. Whatever
            // dst_ptr pointed to before is overwritten without being freed, so the caller must
            // release it first.
            dst_ptr = DSH_Malloc.StrToTasmMem(value, 1039);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, byte value)
        {
            dst_ptr = DSH_Malloc.AllocMem(1, 1012); ;
            byte[] ch_buf = new byte[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, sbyte value)
        {
            // The cast keeps the bit pattern, so -1 is stored as 0xFF.
            dst_ptr = DSH_Malloc.AllocMem(1, 1012);
            byte[] ch_buf = new byte[1];
            ch_buf[0] = (byte)value;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, bool value)
        {
            // Convert.ToByte turns true into 1 and false into 0. The byte overload then stores
            // that as a single byte.
            byte b_value = Convert.ToByte(value);
            int ret = set_value_to_ptr(ref dst_ptr, b_value);
            return ret;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, ushort value)
        {
            dst_ptr = DSH_Malloc.AllocMem(2, 1013);
            byte[] ch_buf = new byte[2];

            // The low byte is written first whatever the machine order. For example, 0x1234 is
            // stored as 34 12.
            ch_buf[0] = (byte)(value & 0xFF);
            ch_buf[1] = (byte)(value >> 8);
            Marshal.Copy(ch_buf, 0, dst_ptr, 2);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, short value)
        {
            dst_ptr = DSH_Malloc.AllocMem(2, 1013);
            byte[] ch_buf = new byte[2];

            // Shifting a negative short is arithmetic. -2 (0xFFFE) is stored as FE FF, because the
            // byte cast keeps the low bits.
            ch_buf[0] = (byte)(value & 0xFF);
            ch_buf[1] = (byte)(value >> 8);
            Marshal.Copy(ch_buf, 0, dst_ptr, 2);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, int value)
        {
            // Unlike the 16-bit and 64-bit overloads, this one writes the int in the machine's
            // order through Marshal.Copy.
            dst_ptr = DSH_Malloc.AllocMem(4, 1014);
            int[] ch_buf = new int[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, long value)
        {
            dst_ptr = DSH_Malloc.AllocMem(8, 1015);
            byte[] ch_buf = new byte[8];
            // The bytes are written from low to high. 0x0102030405060708 is stored as 08 07 06 05
            // 04 03 02 01.
            ch_buf[0] = (byte)((value) & 0xFF);
            ch_buf[1] = (byte)((value >> 8) & 0xFF);
            ch_buf[2] = (byte)((value >> 16) & 0xFF);
            ch_buf[3] = (byte)((value >> 24) & 0xFF);
            ch_buf[4] = (byte)((value >> 32) & 0xFF);
            ch_buf[5] = (byte)((value >> 40) & 0xFF);
            ch_buf[6] = (byte)((value >> 48) & 0xFF);
            ch_buf[7] = (byte)((value >> 56) & 0xFF);

            Marshal.Copy(ch_buf, 0, dst_ptr, 8);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, float value)
        {
            // The float and double overloads write the IEEE bits through Marshal.Copy, four and
            // eight bytes.
            dst_ptr = DSH_Malloc.AllocMem(4, 1016);
            float[] ch_buf = new float[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);
            return 0;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, double value)
        {
            dst_ptr = DSH_Malloc.AllocMem(8, 1017);
            double[] ch_buf = new double[1];
            ch_buf[0] = value;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);
            return 0;
        }
        //  Int32をIntPtrへセット
        public static int set_int32_to_ptr(IntPtr dst_ptr, int data)
        {
            // Writes into a buffer the caller already owns, unlike set_value_to_ptr, which
            // allocates. The buffer needs at least four bytes. A zero pointer returns -1 and
            // writes nothing.
            if (dst_ptr == IntPtr.Zero)
                return -1;
            int[] ch_buf = new int[1];
            ch_buf[0] = data;
            Marshal.Copy(ch_buf, 0, dst_ptr, 1);

            return 0;
        }
        //  IntPtrから文字列を取得
        public static int get_ptr_to_value(IntPtr src_ptr, ref string str)
        {
            // Every get_ptr_to_value overload returns -1 and leaves value unchanged when src_ptr
            // is zero. Otherwise it reads one element of its type and returns 0.
            if (src_ptr == IntPtr.Zero)
                return -1;
            // The string is read as ANSI up to the first zero byte.
            str = Marshal.PtrToStringAnsi(src_ptr);
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref bool value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            byte[] ch_buf = new byte[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            // Only the first byte is examined, and any nonzero byte means true. For a four-byte
            // BOOLEAN buffer, the other three bytes are never looked at.
            if (ch_buf[0] == 0)
                value = false;
            else
                value = true;
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref byte value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            byte[] ch_buf = new byte[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref sbyte value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            byte[] ch_buf = new byte[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = (sbyte)ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref short value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            short[] ch_buf = new short[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref ushort value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            short[] ch_buf = new short[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            // Reads through short and reinterprets: 0x8000 gives 32768.
            value = (ushort)ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref int value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            int[] ch_buf = new int[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref uint value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            int[] ch_buf = new int[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = (uint)ch_buf[0];
            return 0;
        }

        public static int get_ptr_to_value(IntPtr src_ptr, ref long value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            long[] ch_buf = new long[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref ulong value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            long[] ch_buf = new long[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            // Reads through long: a stored -1 gives 18446744073709551615.
            value = (ulong)ch_buf[0];
            return 0;
        }

        public static int get_ptr_to_value(IntPtr src_ptr, ref float value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            float[] ch_buf = new float[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref double value)
        {
            if (src_ptr == IntPtr.Zero)
                return -1;
            double[] ch_buf = new double[1];
            Marshal.Copy(src_ptr, ch_buf, 0, 1);
            value = ch_buf[0];
            return 0;
        }
        // ひとつのByte配列内の文字列から、定義タイプに解析して、IntPtrへ書き込む
        // NOTE) 変数のローテーションで使用
        public static int set_bytearray_to_ptr_by_fmt(byte[] ch_buf, ref int pos, int total_size, int bsize, int fmt, ref IntPtr ptr)
        {
            // Takes bsize bytes from ch_buf at pos as ASCII text and moves pos past them. It
            // parses the text in format fmt and stores a new buffer in ptr, returning 0, or -1 for
            // an unhandled format.
            int ret = 0;
            // With bsize 0, ptr becomes zero, pos does not move and 0 is returned.
            if (bsize == 0)
            {
                ptr = IntPtr.Zero;
                return ret;
            }
            byte[] ch_data = new byte[bsize];
            // pos advances one byte at a time. If ch_buf runs out, IndexOutOfRangeException is
            // thrown after pos has already moved.
            for (int i = 0; i < bsize; i++)
            {
                ch_data[i] = ch_buf[pos++];
            }
            // Encoding.ASCII turns each byte above 0x7F into '?', and the parse below would then
            // throw.
            string data = System.Text.Encoding.ASCII.GetString(ch_data);
            switch (fmt)
            {
                case HSMS_DEFINE.VAR_BOOLEAN:
                    break;
                case HSMS_DEFINE.VAR_INT8:
                case HSMS_DEFINE.VAR_UINT8:
                case HSMS_DEFINE.VAR_ASCII:
                case HSMS_DEFINE.VAR_BARRY:
                    // The value is parsed as an int and then cut to its low byte: "300" stores 44
                    // and "-1" stores 255. Parse errors are not caught, so FormatException and
                    // OverflowException reach the caller.
                    set_value_to_ptr(ref ptr, (byte)(int.Parse(data)));
                    break;
                case HSMS_DEFINE.VAR_INT16:
                case HSMS_DEFINE.VAR_UINT16:
                    // UINT16 text also goes through short.Parse, so "40000" throws
                    // OverflowException instead of being stored.
                    set_value_to_ptr(ref ptr, short.Parse(data));
                    break;
                case HSMS_DEFINE.VAR_INT32:
                case HSMS_DEFINE.VAR_UINT32:
                    set_value_to_ptr(ref ptr, int.Parse(data));
                    break;
                case HSMS_DEFINE.VAR_INT64:
                case HSMS_DEFINE.VAR_UINT64:
                    set_value_to_ptr(ref ptr, long.Parse(data));
                    break;
                case HSMS_DEFINE.VAR_FLOAT32:
                    // float.Parse and double.Parse use the current culture, so the decimal
                    // separator the text needs depends on that setting.
                    set_value_to_ptr(ref ptr, float.Parse(data));
                    break;
                case HSMS_DEFINE.VAR_FLOAT64:
                    set_value_to_ptr(ref ptr, double.Parse(data));
                    break;
                case HSMS_DEFINE.VAR_CHAR:
                    // The decoded text is kept exactly as read, including any padding spaces
                    // inside the bsize bytes.
                    ptr = DSH_Malloc.StrToTasmMem(data, 1037);
                    break;
                // An unhandled format returns -1 and leaves ptr as it was.
                default:
                    ret = -1;
                    break;
            }
            return ret;
        }
        //  領域のByte配列から数値を解析して返却
        public static int make_byte_array_to_int(byte[] ch_buf, ref int pos, int total_size, int bsize)
        {
            byte[] ch_data = new byte[bsize];
            for (int i = 0; i < bsize; i++)
            {
                ch_data[i] = ch_buf[pos + i];
            }
            // byte_array_to_string reads at pos but does not move it, so pos is advanced here
            // instead.
            string data = byte_array_to_string(ch_buf, ref pos, total_size, bsize);
            pos += bsize;
            // int.Parse allows surrounding spaces. "0042" with bsize 4 returns 42 and moves pos by
            // 4. Text that is not a number throws FormatException.
            return int.Parse(data);
        }
        //  領域のByte配列から文字列を解析して返却
        public static string byte_array_to_string(byte[] ch_buf, ref int pos, int total_size, int bsize)
        {
            // With bsize zero or less the result is empty. pos is never changed by this method.
            if (bsize <= 0)
                return "";
            byte[] ch_data = new byte[bsize];
            for (int i = 0; i < bsize; i++)
            {
                ch_data[i] = ch_buf[pos + i];
            }
            string buf = System.Text.Encoding.ASCII.GetString(ch_data);
            return buf;
        }
        /// <summary>
        /// Formats the single value at ptr as text for format fmt. A zero pointer gives "(null)"
        /// and an unhandled format gives "null(error". If reading throws, the error is logged and
        /// "(null)" is returned.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt)
        {
            string ret = "(null)";
            if (ptr == IntPtr.Zero)
                return ret;
            //  定義タイプにより解析
            try
            {
                switch (fmt)
                {
                    // L and INT32 are both read as one four-byte int, so an L count of 3 prints
                    // "3".
                    case HSMS.ICODE_L:      // L の値は件数 (int)
                    case HSMS_DEFINE.VAR_INT32:
                        ret = IntPtr_to_i32(ptr).ToString();
                        break;
                    // BOOLEAN is read as four bytes, the same width StringToFormatData and
                    // PtrToFormatData give it, so a stored 1 prints "1".
                    case HSMS_DEFINE.VAR_BOOLEAN:
                        {
                            int i = IntPtr_to_i32(ptr);
                            ret = i.ToString();
                            break;
                        }
                    case HSMS_DEFINE.VAR_UINT8:
                        {
                            byte i = IntPtr_to_u8(ptr);
                            ret = i.ToString();
                            break;
                        }
                    // ASCII and BARRY print the byte as a decimal number rather than as a
                    // character: a stored 'A' (0x41) gives "65".
                    case HSMS_DEFINE.VAR_ASCII:
                    case HSMS_DEFINE.VAR_BARRY:
                        {
                            byte ch = IntPtr_to_u8(ptr);
                            ret = ch.ToString();
                            break;
                        }
                    case HSMS_DEFINE.VAR_INT8:
                        ret = IntPtr_to_i8(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_INT16:
                        ret = IntPtr_to_i16(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_UINT16:
                        ret = IntPtr_to_u16(ptr).ToString();
                        break;

                    case HSMS_DEFINE.VAR_UINT32:
                        ret = IntPtr_to_u32(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_INT64:
                        ret = IntPtr_to_i64(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_UINT64:
                        ret = IntPtr_to_u64(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_FLOAT32:
                        // Floating values use ToString with the current culture, so the decimal
                        // separator can vary between machines.
                        ret = IntPtr_to_float(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_FLOAT64:
                        ret = IntPtr_to_double(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_CHAR:
                        // Text is read as ANSI up to the first zero byte, with no length limit.
                        ret = Marshal.PtrToStringAnsi(ptr);
                        break;
                    default:
                        ret = "null(error";
                        break;
                }
            }
            catch
            {
                EngAPI.OutLog("!! error - byte_array_to_string()");
            }
            return ret;
        }
        /// <summary>
        /// Identical to the two-argument form except for VAR_CHAR. There the text is padded with
        /// spaces or cut to size through ptr_to_string_by_length.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt, int size)
        {
            string ret = "(null)";
            if (ptr == IntPtr.Zero)
                return ret;
            //  定義タイプにより解析
            try
            {
                switch (fmt)
                {
                    case HSMS.ICODE_L:      // L の値は件数 (int)
                    case HSMS_DEFINE.VAR_INT32:
                        ret = IntPtr_to_i32(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_BOOLEAN:
                        {
                            int i = IntPtr_to_i32(ptr);
                            ret = i.ToString();
                            break;
                        }
                    case HSMS_DEFINE.VAR_UINT8:
                        {
                            byte i = IntPtr_to_u8(ptr);
                            ret = i.ToString();
                            break;
                        }
                    case HSMS_DEFINE.VAR_ASCII:
                    case HSMS_DEFINE.VAR_BARRY:
                        {
                            byte ch = IntPtr_to_u8(ptr);
                            ret = ch.ToString();
                            break;
                        }
                    case HSMS_DEFINE.VAR_INT8:
                        ret = IntPtr_to_i8(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_INT16:
                        ret = IntPtr_to_i16(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_UINT16:
                        ret = IntPtr_to_u16(ptr).ToString();
                        break;

                    case HSMS_DEFINE.VAR_UINT32:
                        ret = IntPtr_to_u32(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_INT64:
                        ret = IntPtr_to_i64(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_UINT64:
                        ret = IntPtr_to_u64(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_FLOAT32:
                        ret = IntPtr_to_float(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_FLOAT64:
                        ret = IntPtr_to_double(ptr).ToString();
                        break;
                    case HSMS_DEFINE.VAR_CHAR:
                        // With size 5, a stored "AB" returns "AB   ".
                        ret = ptr_to_string_by_length(ptr, size);
                        break;
                    default:
                        ret = "null(error";
                        break;
                }
            }
            catch 
            {
                EngAPI.OutLog("!! error - C()");
            }
            return ret;
        }
        /// <summary>
        /// Returns a new buffer holding size elements of format fmt copied from ptr. The buffer is
        /// made with tag, and the caller owns it. Zero is returned for a size of 0, an unhandled
        /// format or a zero source. A zero source is let through for CHAR only, where it also ends
        /// as zero.
        /// </summary>
        public static IntPtr PtrToFormatData(IntPtr ptr, int fmt, int size, int tag)
        {
            IntPtr ret = IntPtr.Zero;
            if (size == 0)
                return ret;
            if (ptr == IntPtr.Zero && fmt != HSMS_DEFINE.VAR_CHAR)
                return ret;

            switch (fmt)
            {
                case HSMS_DEFINE.VAR_BOOLEAN:
                case HSMS_DEFINE.VAR_INT32:
                case HSMS_DEFINE.VAR_UINT32:
                case HSMS_DEFINE.VAR_FLOAT32:
                    {
                        // BOOLEAN gets a 4*size buffer, but only one four-byte value is copied
                        // into it. With size 3, four bytes of the twelve are filled.
                        ret = DSH_Malloc.AllocMem(4 * size, tag);
                        if (fmt == HSMS_DEFINE.VAR_BOOLEAN)
                            size = 1;
                        copy_memory(ret, ptr, 4 * size);
                        break;
                    }
                case HSMS_DEFINE.VAR_INT8:
                case HSMS_DEFINE.VAR_UINT8:
                case HSMS_DEFINE.VAR_ASCII:
                case HSMS_DEFINE.VAR_BARRY:
                    {
                        ret = DSH_Malloc.AllocMem(size, tag);
                        copy_memory(ret, ptr, size);
                        break;
                    }
                case HSMS_DEFINE.VAR_INT16:
                case HSMS_DEFINE.VAR_UINT16:
                    {
                        ret = DSH_Malloc.AllocMem(2 * size, tag);
                        copy_memory(ret, ptr, 2 * size);
                        break;
                    }

                case HSMS_DEFINE.VAR_INT64:
                case HSMS_DEFINE.VAR_FLOAT64:
                case HSMS_DEFINE.VAR_UINT64:
                    {
                        ret = DSH_Malloc.AllocMem(8 * size, tag);
                        copy_memory(ret, ptr, 8 * size);
                        break;
                    }
                case HSMS_DEFINE.VAR_CHAR:
                case HSMS_DEFINE.VAR_WCHAR:
                    {
                        // ptr_to_string_by_length pads to size whenever ptr is nonzero, so data is
                        // empty only when ptr is zero. A CHAR "AB" with size 5 is stored as "AB
                        // ".
                        string data = ptr_to_string_by_length(ptr, size);
                        if (data == "")
                            ret = IntPtr.Zero;
                        else
                            ret = DSH_Malloc.StrToTasmMem(data, tag);
                        break;
                    }
                // Unhandled formats, including WCHAR with a zero pointer, return zero without
                // allocating.
                default:
                    break;
            }
            return ret;
        }
        //  1BYTEのAscii Codeによる文字列から数字に変換
        public static int make_int_by_bytearray(byte[] buff, ref int pos, int size)
        {
            // Builds a number from size digit characters using each byte's low four bits. "123"
            // goes 1, 12, 123. A space (0x20) counts as 0. A value too large for int wraps
            // silently, and pos moves on by size.
            int ret = 0;
            for (int i = 0; i < size; i++)
            {
                ret = ret * 10 + (buff[i + pos] & 0x0F);
            }
            pos += size;
            return ret;
        }
        //  Variableの型別に文字列から、文字列をByteArrayへ変換
        public static IntPtr StringToFormatData(string str, int fmt)
        {
            // Parses str in format fmt into a new single-element buffer owned by the caller.
            // Returns zero for an unhandled format.
            IntPtr ret = IntPtr.Zero;
            // Blank or whitespace-only text becomes "0" for every non-string format. A null str
            // throws NullReferenceException from Trim.
            if(fmt != HSMS_DEFINE.VAR_CHAR && fmt != HSMS_DEFINE.VAR_WCHAR && str.Trim() == "")
            {
                str = "0";
            }

            switch (fmt)
            {
                case HSMS_DEFINE.VAR_BOOLEAN:
                case HSMS_DEFINE.VAR_INT32:
                case HSMS_DEFINE.VAR_UINT32:
                    {
                        // Text that cannot be parsed is stored as 0, so "abc" stores 0. UINT32
                        // text above int.MaxValue, such as "3000000000", also fails int.TryParse
                        // and stores 0.
                        int val = int32_value(str);
                        int[] buf = new int[1];
                        buf[0] = val;
                        ret = DSH_Malloc.AllocMem(4, 1032);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }
                case HSMS_DEFINE.VAR_INT8:
                case HSMS_DEFINE.VAR_UINT8:
                case HSMS_DEFINE.VAR_ASCII:
                case HSMS_DEFINE.VAR_BARRY:
                    {
                        int val = int32_value(str);
                        byte[] buf = new byte[1];
                        // Only the low byte is kept: "300" stores 44 and "-1" stores 255.
                        buf[0] = (byte)(val & 0xFF);
                        ret = DSH_Malloc.AllocMem(1, 1030);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }
                case HSMS_DEFINE.VAR_INT16:
                case HSMS_DEFINE.VAR_UINT16:
                    {
                        int val = int32_value(str);
                        short[] buf = new short[1];
                        // Only the low 16 bits are kept: "70000" stores 4464.
                        buf[0] = (short)(val & 0xFFFF);
                        ret = DSH_Malloc.AllocMem(2, 1031);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }

                case HSMS_DEFINE.VAR_INT64:
                case HSMS_DEFINE.VAR_UINT64:
                    {
                        // UINT64 text above long.MaxValue fails long.TryParse and stores 0.
                        var val = int64_value(str);
                        long[] buf = new long[1];
                        buf[0] = val;
                        ret = DSH_Malloc.AllocMem(8, 1033);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }
                case HSMS_DEFINE.VAR_FLOAT32:
                    {
                        float val = float_value(str);
                        float[] buf = new float[1];
                        buf[0] = val;
                        ret = DSH_Malloc.AllocMem(4, 1034);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }
                case HSMS_DEFINE.VAR_FLOAT64:
                    {
                        double val = double_value(str);
                        double[] buf = new double[1];
                        buf[0] = val;
                        ret = DSH_Malloc.AllocMem(8, 1035);
                        Marshal.Copy(buf, 0, ret, 1);
                        break;
                    }
                case HSMS_DEFINE.VAR_CHAR:
                case HSMS_DEFINE.VAR_WCHAR:
                    {
                        // String formats are copied as given, including blank text, which skipped
                        // the "0" substitution above.
                        ret = DSH_Malloc.StrToTasmMem(str, 1036);
                        break;
                    }
                default:
                    break;
            }
            return ret;
        }
        private static int int32_value(string str)
        {
            int ret = 0;
            // TryParse sets ret to 0 on failure, so the initial value does not matter. It accepts
            // surrounding whitespace and a leading sign. The helpers below follow the same
            // pattern, and the floating ones use the current culture.
            int.TryParse(str, out ret);
            return ret;
        }
        private static long int64_value(string str)
        {
            long ret = 0;
            long.TryParse(str, out ret);
            return ret;
        }
        private static float float_value(string str)
        {
            float ret = 0;
            float.TryParse(str, out ret);
            return ret;
        }
        private static double double_value(string str)
        {
            double ret = 0;
            double.TryParse(str, out ret);
            return ret;
        }
        /*
         *  文字列の配列 コピー
         */
        public static void copy_string_list(ref string[] dst, string[] src, int size)
        {
            // A size of zero or less leaves dst unchanged. Otherwise dst is replaced by a new
            // array holding the first size references from src, which must have at least size
            // elements.
            if (size <= 0)
                return;
            dst = new string[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        /*
         *  整数の配列 コピー
         */
        public static void copy_int_list(ref int[] dst, int[] src, int size)
        {
            // A null src or a size of zero leaves dst unchanged. A negative size makes the array
            // allocation throw OverflowException.
            if (src == null)
                return;
            if (size == 0)
                return;
            dst = new int[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        /*
         *  整数の配列 コピー
         */
        public static void copy_uint_list(ref uint[] dst, uint[] src, int size)
        {
            // Same rules as copy_int_list, for uint arrays.
            if (src == null)
                return;
            if (size == 0)
                return;
            dst = new uint[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        //  string to ptr
        public static IntPtr string_ptr_to_ptr(IntPtr src_ptr)
        {
            // Makes a new StrToTasmMem copy of the ANSI string at src_ptr, read up to its first
            // zero byte. Zero in gives zero out.
            if (src_ptr == IntPtr.Zero)
                return IntPtr.Zero;
            IntPtr ptr = DSH_Malloc.StrToTasmMem(Marshal.PtrToStringAnsi(src_ptr), 1038);
            return ptr;
        }
        //  int to ptr
        public static IntPtr int_ptr_to_ptr(IntPtr src_ptr)
        {
            if (src_ptr == IntPtr.Zero)
                return IntPtr.Zero;
            // The int stored at src_ptr becomes the address itself, and nothing is allocated. A
            // stored 4096 gives a pointer with the value 4096.
            IntPtr ptr = new IntPtr(IntPtr_to_i32(src_ptr));
            return ptr;
        }
        //  int to ptr
        public static unsafe IntPtr ref_int_to_IntPtr(ref int d)
        {
            IntPtr ptr;
            fixed (int* buf = &d)
            {
                ptr = new IntPtr(buf);
            }
            return ptr;
        }
        //  Set Int32 Data in Intptr
        public static int set_data_in_Intptr(IntPtr ptr, int data)
        {
            // Behaves exactly like set_int32_to_ptr: it writes four bytes into an existing buffer
            // and returns -1 for zero.
            if (ptr == IntPtr.Zero)
                return -1;
            int[] ch_buf = new int[1];
            ch_buf[0] = data;
            Marshal.Copy(ch_buf, 0, ptr, 1);

            return 0;
        }
        public static bool check_if_numeric_format(int format)
        {
            // True only for the eight integer formats and ASCII. FLOAT32, FLOAT64, BOOLEAN, BARRY,
            // CHAR and WCHAR all give false.
            if ( format == HSMS_DEFINE.VAR_UINT8 ||
                    format == HSMS_DEFINE.VAR_UINT16 ||
                    format == HSMS_DEFINE.VAR_UINT32 ||
                    format == HSMS_DEFINE.VAR_UINT64 ||
                    format == HSMS_DEFINE.VAR_INT8 ||
                    format == HSMS_DEFINE.VAR_INT16 ||
                    format == HSMS_DEFINE.VAR_INT32 ||
                    format == HSMS_DEFINE.VAR_INT64 ||
                    format == HSMS_DEFINE.VAR_ASCII
                    )
            {
                return true;
            }
            return false;
        }
        public static int get_numeric_value_by_format(IntPtr ptr, int format)
        {
            // Goes through the text form and Convert.ToInt32. A UINT32, INT64 or UINT64 value
            // outside int range throws OverflowException, and a zero ptr gives "(null)", which
            // throws FormatException. Formats that are not numeric return 0 without reading.
            if(check_if_numeric_format(format))
            {
                string data = ptr_to_string_by_format(ptr, format);
                // Convert.ToInt32 uses the current culture to parse the text that
                // ptr_to_string_by_format produced.
                return Convert.ToInt32(data);
            }
            return 0;
        }
        public static string ptr_to_string_by_length(IntPtr ptr, int length)
        {
            string data = "";
            if (ptr == IntPtr.Zero)
                return data;
            // Scans at most length bytes for a terminating zero. n ends as the text's byte count,
            // capped at length, and a buffer without a zero within length is cut there.
            int n = 0;
            while (n < length && Marshal.ReadByte(ptr, n) != 0) n++;
            data = Marshal.PtrToStringAnsi(ptr, n);
            // The width is measured in shift_jis bytes, so a double-byte character counts as two
            // toward length.
            byte[] bytes = System.Text.Encoding.GetEncoding("shift_jis").GetBytes(data);
            int cw = bytes.Length;

            // A shorter value is padded with spaces up to length. Comparisons made in
            // prilavel_check_min_max then see fields of equal width.
            if (cw < length)
            {
                data = data.PadRight(length);
            }
            else if(cw > length)
            {
                bytes[length] = 0x00;
                data = System.Text.Encoding.GetEncoding("shift_jis").GetString(bytes);
            }
            return data;
        }

        public static int check_limit_target_var(int format)
        {
            // Returns -1 for CHAR, BOOLEAN and BARRY and 0 for every other format code.
            if (format == HSMS_DEFINE.VAR_CHAR 
                || format == HSMS_DEFINE.VAR_BOOLEAN 
                || format == HSMS_DEFINE.VAR_BARRY)
                return -1;
            return 0;
        }


    }
}
