/*
 * Moves item values of many data formats between managed forms and unmanaged blocks. Text or ASCII
 * byte fields become typed blocks, and typed blocks are read back as numbers or display strings,
 * copied, resized and range-checked. Each switch dispatches on a format code, either an
 * HmiError.HMI_DATATYPE_* value or a private FMT_* constant, and each branch picks an element
 * width and a reader or writer for it. All byte movement runs through the copy_memory and
 * IntPtr_to_* helpers over Marshal.Copy, with blocks from PRILAVEL_Malloc.AllocMem or
 * StrToTasmMem. Methods taking a ref position advance it, except byte_array_to_string, so fields
 * decode by chaining calls in order.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Static helpers that move typed item values between strings, ASCII byte buffers, managed
    /// arrays and blocks from PRILAVEL_Malloc. Every IntPtr returned or stored through ref comes
    /// from that allocator, and the caller frees it there.
    /// </summary>
    public class class_data_lib
    {
        /// <summary>
        /// Format codes handled next to the HmiError.HMI_DATATYPE_* values in the switches below;
        /// they share one int space with those codes, so a value equal to one of them would be a
        /// duplicate case label and the switches would not compile.
        /// </summary>
        private const int FMT_LIST = 0;
        private const int FMT_BINARY = 8;
        private const int FMT_BOOLEAN = 9;
        private const int FMT_JIS8 = 17;

        /// <summary>
        /// Copies size bytes between two unmanaged blocks by staging them in a managed array,
        /// because every Marshal.Copy overload has a managed array on one side. A zero size or a
        /// zero source returns without touching dst, so realloc_v_data passes through with an empty
        /// old block; dst itself is not checked.
        /// </summary>
        public static void copy_memory(IntPtr dst, IntPtr src, int size)
        {
            if (size == 0 || src == IntPtr.Zero)
                return;

            byte[] buff;

            buff = new byte[size];
            System.Runtime.InteropServices.Marshal.Copy(src, buff, 0, size);

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);      
        }
        /// <summary>
        /// Writes size bools as one byte each, 1 for true and 0 for false, since Marshal.Copy has
        /// no bool overload; size counts elements and must not exceed src.Length.
        /// </summary>
        public static void copy_memory(bool[] src, IntPtr dst, int size)
        {
            byte[] buff;

            buff = new byte[size];
            for (int i = 0; i < size; i++)
            {
                buff[i] = 0;
                if (src[i] == true)
                    buff[i] = 1;
            }

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);
        }
        /// <summary>
        /// Each sbyte is cast to the byte with the same bits, so -1 is written as 0xFF; size is an
        /// element count, which here equals the byte count.
        /// </summary>
        public static void copy_memory(sbyte [] src, IntPtr dst, int size)
        {
            byte[] buff;

            buff = new byte[size];
            for (int i = 0; i < size; i++)
                buff[i] = (byte)src[i];

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);
        }
        /// <summary>
        /// Marshal.Copy has no unsigned overloads, so each ushort is cast to the short with the
        /// same 16 bits (65535 becomes -1, still 0xFFFF in memory) and size counts 2-byte elements.
        /// </summary>
        public static void copy_memory(ushort[] src, IntPtr dst, int size)
        {
            short[] buff;
         
            buff = new short[size];
            for (int i = 0; i < size; i++)
                buff[i] = (short)src[i];

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);
        }
        /// <summary>
        /// Same bit-preserving cast as the ushort version, uint to int; size counts 4-byte
        /// elements, so 3 values write 12 bytes.
        /// </summary>
        public static void copy_memory(uint[] src, IntPtr dst, int size)
        {
            int[] buff;
          
            buff = new int[size];
            for (int i = 0; i < size; i++)
                buff[i] = (int)src[i];

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);
        }
        /// <summary>
        /// ulong values pass through long with their bits unchanged; size counts 8-byte elements.
        /// </summary>
        public static void copy_memory(ulong[] src, IntPtr dst, int size)
        {
            long[] buff;

            buff = new long[size];
            for (int i = 0; i < size; i++)
                buff[i] = (long)src[i];

            System.Runtime.InteropServices.Marshal.Copy(buff, 0, dst, size);
        }
        /// <summary>
        /// Reads size bytes and maps any nonzero byte to true, so a stored 2 reads as true and only
        /// 0 reads as false; dst must already hold at least size elements.
        /// </summary>
        public static void copy_memory(IntPtr ptr, bool[] dst, int size)
        {
            byte[] buff;

            buff = new byte[size];
            System.Runtime.InteropServices.Marshal.Copy(ptr, buff, 0, size);
            for (int i = 0; i < size; i++)
            {
                dst[i] = false;
                if (buff[i] != 0)
                    dst[i] = true;
            }
        }
        /// <summary>
        /// Reverse of the sbyte writer: each byte is reinterpreted, so 0xFF comes back as -1.
        /// </summary>
        public static void copy_memory(IntPtr ptr, sbyte[] dst, int size)
        {
            byte[] buff;
        
            buff = new byte[size];          
            System.Runtime.InteropServices.Marshal.Copy(ptr, buff, 0, size);  
           
            for (int i = 0; i < size; i++)
                dst[i] = (sbyte)buff[i];
        }
        /// <summary>
        /// Reads size 16-bit elements through the short overload and recasts them, so a stored
        /// 0xFFFF reads as 65535 rather than -1.
        /// </summary>
        public static void copy_memory(IntPtr ptr, ushort[] dst, int size)
        {
            short[] buff;

            buff = new short[size];
            System.Runtime.InteropServices.Marshal.Copy(ptr, buff,0, size);

            for (int i = 0; i < size; i++)
                dst[i] = (ushort)buff[i];
        }
        /// <summary>
        /// Reads size 32-bit elements through the int overload; a stored 0xFFFFFFFF comes back as
        /// 4294967295.
        /// </summary>
        public static void copy_memory(IntPtr ptr, uint[] dst, int size)
        {
            int[] buff;

            buff = new int[size];
            System.Runtime.InteropServices.Marshal.Copy(ptr, buff, 0, size);

            for (int i = 0; i < size; i++)
                dst[i] = (uint)buff[i];
        }
        /// <summary>
        /// Reads size 64-bit elements through the long overload and recasts each to ulong without
        /// changing its bits.
        /// </summary>
        public static void copy_memory(IntPtr ptr, ulong[] dst, int size)
        {
            long[] buff;

            buff = new long[size];
            System.Runtime.InteropServices.Marshal.Copy(ptr, buff, 0, size);

            for (int i = 0; i < size; i++)
                dst[i] = (ulong)buff[i];
        }
        /// <summary>
        /// Passes straight through to CopyPtrToFormatData, with the same handling of dptr and the
        /// same return codes.
        /// </summary>
        public static int CopyPtrToFormatData_A(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            int reVal = HmiErrCode.RET_SUCCESS;

            reVal = CopyPtrToFormatData(ref dptr, sptr, fmt, size);
            return reVal;
        }
        /// <summary>
        /// Same steps as CopyPtrToFormatData below; only the tags handed to AllocMem and
        /// StrToTasmMem differ.
        /// </summary>
        public static int CopyPtrToFormatData_B(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            int reVal = HmiErrCode.RET_SUCCESS;
            int fsize;

            if (sptr == IntPtr.Zero)
            {
                dptr = sptr;
                return reVal;
            }

            fsize = HSMS_LIB.get_data_fmt_size(fmt);

            if (dptr != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(dptr);
            dptr = PRILAVEL_Malloc.AllocMem(fsize * size, HmiEngTaskTag.DATA_LIB + 19);

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    copy_memory(dptr, sptr, size);
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT16);
                    break;
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                case FMT_LIST:
                case HmiError.HMI_DATATYPE_FLOAT:
                    if (fmt == FMT_LIST)
                        size = 1;
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT32);
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                case HmiError.HMI_DATATYPE_UINT64:
                case HmiError.HMI_DATATYPE_DOUBLE:
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT64);
                    break;
                case HmiError.HMI_DATATYPE_CHAR:
                case FMT_JIS8:
                    PRILAVEL_Malloc.FreeMemory(dptr);
                    dptr = PRILAVEL_Malloc.StrToTasmMem(System.Runtime.InteropServices.Marshal.PtrToStringAnsi(sptr), HmiEngTaskTag.DATA_LIB + 28);
                    break;
                default:
                    PRILAVEL_Malloc.FreeMemory(dptr);
                    return HmiErrCode.RET_ERR_NOT_SUPPORT_YET;
            }

            return HmiErrCode.RET_SUCCESS;
        }
        /// <summary>
        /// Replaces dptr with a fresh copy of size elements of format fmt read from sptr. The block
        /// is sized by HSMS_LIB.get_data_fmt_size(fmt) * size and then filled using the width
        /// chosen in the switch, so that size table and these widths have to agree. A zero sptr
        /// sets dptr to zero and returns success without releasing whatever dptr held.
        /// </summary>
        public static int CopyPtrToFormatData(ref IntPtr dptr, IntPtr sptr, int fmt, int size)
        {
            int reVal = HmiErrCode.RET_SUCCESS;
            int fsize;

            if (sptr == IntPtr.Zero)
            {
                dptr = sptr;
                return reVal;
            }

            fsize = HSMS_LIB.get_data_fmt_size(fmt);

            // The block already in dptr is released before the new one replaces it, so on entry
            // dptr must be zero or a live block from PRILAVEL_Malloc that the caller owns.
            if (dptr != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(dptr);
            dptr = PRILAVEL_Malloc.AllocMem(fsize * size, HmiEngTaskTag.DATA_LIB + 10);

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    copy_memory(dptr, sptr, size);
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT16);
                    break;
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                case FMT_LIST:
                case HmiError.HMI_DATATYPE_FLOAT:
                    // A list value is one 32-bit entry whatever size says: with size 5 the block
                    // is still allocated for fsize * 5 bytes, but only one HMI_SIZEOF_INT32 span
                    // is copied.
                    if (fmt == FMT_LIST)
                        size = 1;
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT32);
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                case HmiError.HMI_DATATYPE_UINT64:
                case HmiError.HMI_DATATYPE_DOUBLE:
                    copy_memory(dptr, sptr, size * HmiError.HMI_SIZEOF_INT64);
                    break;
                case HmiError.HMI_DATATYPE_CHAR:
                case FMT_JIS8:
                    // Text ignores size: the sized block is dropped and replaced by a new string
                    // block holding the ANSI string read from sptr up to its first zero byte.
                    PRILAVEL_Malloc.FreeMemory(dptr);
                    dptr = PRILAVEL_Malloc.StrToTasmMem(System.Runtime.InteropServices.Marshal.PtrToStringAnsi(sptr), HmiEngTaskTag.DATA_LIB + 29);
                    break;
                default:
                    // Formats outside the switch release the newly allocated block and report
                    // RET_ERR_NOT_SUPPORT_YET.
                    PRILAVEL_Malloc.FreeMemory(dptr);
                    return HmiErrCode.RET_ERR_NOT_SUPPORT_YET;
            }

            return HmiErrCode.RET_SUCCESS;
        }
        /// <summary>
        /// Checks one value against a lower and an upper bound of the same format, each read from
        /// its own block, and returns RET_ERR_VAR_LESS_THAN_MIN, RET_ERR_VAR_GREATER_THAN_MAX or
        /// the initial success code. The lower bound is tested first, so val 5 with min 10 and max
        /// 3 reports less-than-min. A zero value or bound pointer skips the check and returns
        /// literal 0; asize is used only for text.
        /// </summary>
        public static int prilavel_check_min_max(int fmt, IntPtr val, IntPtr min, IntPtr max, int asize)
        {
            int reVal = HmiErrCode.RET_SUCCESS;

            if (val == IntPtr.Zero)
                return 0;
            if (min == IntPtr.Zero || max == IntPtr.Zero)
                return 0;

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_CHAR:
                    string str;
                    string str_min;
                    string str_max;

                    // Text bounds are compared with string.Compare, which is culture-sensitive,
                    // after all three strings are read through ptr_to_string_by_length with the
                    // same asize.
                    str = class_data_lib.ptr_to_string_by_length(val, asize);
                    str_min = class_data_lib.ptr_to_string_by_length(min, asize);
                    str_max = class_data_lib.ptr_to_string_by_length(max, asize);

                    if (string.Compare(str, str_min) < 0)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (string.Compare(str, str_max) > 0)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_INT8:
                    sbyte int8_val;
                    sbyte int8_min;
                    sbyte int8_max;

                    int8_val = IntPtr_to_i8(val);
                    int8_min = IntPtr_to_i8(min);
                    int8_max = IntPtr_to_i8(max);

                    if (int8_val < int8_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (int8_val > int8_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                    short int16_val;
                    short int16_min;
                    short int16_max;

                    int16_val = IntPtr_to_i16(val);
                    int16_min = IntPtr_to_i16(min);
                    int16_max = IntPtr_to_i16(max);

                    if (int16_val < int16_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (int16_val > int16_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_INT32:
                    int int32_val;
                    int int32_min;
                    int int32_max;

                    int32_val = IntPtr_to_i32(val);
                    int32_min = IntPtr_to_i32(min);
                    int32_max = IntPtr_to_i32(max);

                    if (int32_val < int32_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (int32_val > int32_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                    long int64_val;
                    long int64_min;
                    long int64_max;

                    int64_val = IntPtr_to_i64(val);
                    int64_min = IntPtr_to_i64(min);
                    int64_max = IntPtr_to_i64(max);

                    if (int64_val < int64_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (int64_val > int64_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_UINT8:
                // FMT_BINARY is bounded as an unsigned byte, so 0xC8 with min 0 and max 100 is 200
                // and fails as greater than max, not as a negative number below min.
                case FMT_BINARY:
                    byte uint8_val;
                    byte uint8_min;
                    byte uint8_max;

                    uint8_val = IntPtr_to_u8(val);
                    uint8_min = IntPtr_to_u8(min);
                    uint8_max = IntPtr_to_u8(max);

                    if (uint8_val < uint8_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (uint8_val > uint8_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_UINT16:
                    ushort uint16_val;
                    ushort uint16_min;
                    ushort uint16_max;

                    uint16_val = IntPtr_to_u16(val);
                    uint16_min = IntPtr_to_u16(min);
                    uint16_max = IntPtr_to_u16(max);

                    if (uint16_val < uint16_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (uint16_val > uint16_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_UINT32:
                    uint uint32_val;
                    uint uint32_min;
                    uint uint32_max;

                    uint32_val = IntPtr_to_u32(val);
                    uint32_min = IntPtr_to_u32(min);
                    uint32_max = IntPtr_to_u32(max);

                    if (uint32_val < uint32_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (uint32_val > uint32_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_UINT64:
                    ulong uint64_val;
                    ulong uint64_min;
                    ulong uint64_max;

                    uint64_val = IntPtr_to_u64(val);
                    uint64_min = IntPtr_to_u64(min);
                    uint64_max = IntPtr_to_u64(max);

                    if (uint64_val < uint64_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (uint64_val > uint64_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_FLOAT:
                    float float_val;
                    float float_min;
                    float float_max;

                    // If any of the three is NaN, both comparisons are false and the value passes.
                    float_val = IntPtr_to_float(val);
                    float_min = IntPtr_to_float(min);
                    float_max = IntPtr_to_float(max);

                    if (float_val < float_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (float_val > float_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
                case HmiError.HMI_DATATYPE_DOUBLE:
                    double double_val;
                    double double_min;
                    double double_max;

                    double_val = IntPtr_to_double(val);
                    double_min = IntPtr_to_double(min);
                    double_max = IntPtr_to_double(max);

                    if (double_val < double_min)
                        reVal = HmiErrCode.RET_ERR_VAR_LESS_THAN_MIN;
                    else
                        if (double_val > double_max)
                            reVal = HmiErrCode.RET_ERR_VAR_GREATER_THAN_MAX;
                    break;
            }
            // Formats with no case in the switch, such as FMT_BOOLEAN, FMT_LIST and FMT_JIS8,
            // leave the success code in place.
            return reVal;
        }
        /// <summary>
        /// Widens a 1-, 2- or 4-byte value to int by format. Signed 8- and 16-bit formats go
        /// through the unsigned readers, so 0xFF gives 255 and 0xFFFF gives 65535, while UINT32
        /// goes through the signed reader and 0xFFFFFFFF gives -1. Any other format, including
        /// 64-bit and floating ones, returns 0 without reading ptr.
        /// </summary>
        public static int IntPtr_to_int_by_format(IntPtr ptr, int format)
        {
            int val =0;

            switch(format)          
            {
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    val = IntPtr_to_u8(ptr);
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    val = IntPtr_to_u16(ptr);
                    break;
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                    val = IntPtr_to_i32(ptr);
                    break;
            }

            return val;
        }
        /// <summary>
        /// Each IntPtr_to_* reader copies one element of its width from p in the host byte order,
        /// so p must point to at least that many readable bytes.
        /// </summary>
        public static sbyte IntPtr_to_i8(IntPtr p)
        {
            byte[] tmp;

            tmp = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return (sbyte)tmp[0];
        }
        public static byte IntPtr_to_u8(IntPtr p)
        {
            byte[] tmp;

            tmp = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return (byte)tmp[0];
        }
        public static short IntPtr_to_i16(IntPtr p)
        {
            short[] tmp;

            tmp = new short[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return (short)tmp[0];
        }
        public static ushort IntPtr_to_u16(IntPtr p)
        {
            short[] tmp;

            tmp = new short[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            // Read through short because Marshal.Copy has no ushort overload; the cast keeps all
            // 16 bits.
            return (ushort)tmp[0];
        }
        public static int IntPtr_to_i32(IntPtr p)
        {
            int[] tmp;

            tmp = new int[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return tmp[0];
        }
        public static uint IntPtr_to_u32(IntPtr p)
        {
            int[] tmp;

            tmp = new int[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return (uint)tmp[0];
        }
        public static long IntPtr_to_i64(IntPtr p)
        {
            long[] tmp;

            tmp = new long[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return tmp[0];
        }
        public static ulong IntPtr_to_u64(IntPtr p)
        {
            long[] tmp;

            tmp = new long[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            // Read through long and recast, so values above Int64.MaxValue come back intact.
            return (ulong)tmp[0];
        }
        public static float IntPtr_to_float(IntPtr p)
        {
            float[] tmp;

            tmp = new float[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return tmp[0];
        }
        public static double IntPtr_to_double(IntPtr p)
        {
            double[] tmp;

            tmp = new double[1];
            System.Runtime.InteropServices.Marshal.Copy(p, tmp, 0, 1);
            return tmp[0];
        }

        /// <summary>
        /// Resizes the array block in valptr from curr_size to new_size elements of format fmt. A
        /// new_size of 0 frees the block and zeroes valptr; an unchanged size does nothing.
        /// Otherwise a new block is allocated and the smaller element count is copied: with an
        /// element size of 4, curr 3 and new 5 allocate 20 bytes and copy 12, while curr 5 and new
        /// 2 allocate and copy 8.
        /// </summary>
        public static int realloc_v_data(int fmt, ref IntPtr valptr, int curr_size, int new_size)
        {
            int reVal = HmiErrCode.RET_SUCCESS;          
            IntPtr newptr;
            int totalsize;

            // Text and list blocks are returned untouched, and this test comes before the
            // zero-size branch, so even a new_size of 0 does not free them.
            if (fmt == HmiError.HMI_DATATYPE_CHAR || fmt == FMT_LIST)
                return reVal;

            if (new_size == 0)
            {
                if (valptr != IntPtr.Zero)
                {
                    PRILAVEL_Malloc.FreeMemory(valptr);
                    valptr = IntPtr.Zero;
                }
                return HmiErrCode.RET_SUCCESS;
            }

            if (curr_size == new_size)
                return HmiErrCode.RET_SUCCESS;

            totalsize = HSMS_LIB.get_data_fmt_size(fmt) * new_size;
            newptr = PRILAVEL_Malloc.AllocMem(totalsize, HmiEngTaskTag.DATA_LIB + 11);

            if (new_size < curr_size)
            {
                // Shrinking copies exactly the new total, so elements past new_size are dropped; a
                // zero valptr makes copy_memory skip the copy.
                copy_memory(newptr, valptr, totalsize);
                // The old block is freed only after its content is in newptr; the reverse order
                // would read released memory.
                PRILAVEL_Malloc.FreeMemory(valptr);
                valptr = newptr;
            }
            else
            {
                // Growing copies only the old content, so the added tail holds whatever AllocMem
                // left in it.
                copy_memory(newptr, valptr, HSMS_LIB.get_data_fmt_size(fmt) * curr_size);
                PRILAVEL_Malloc.FreeMemory(valptr);
                valptr = newptr;
            }

            return reVal;           
        }
        /// <summary>
        /// Unlike the rest of the class this is an instance method and needs an object; size is a
        /// byte count taken from the start of src.
        /// </summary>
        public void copy_byte_array(IntPtr ptr, byte[] src, int size)
        {
            System.Runtime.InteropServices.Marshal.Copy(src, 0, ptr, size);            
        }
        /// <summary>
        /// The returned block belongs to the caller and must be freed through PRILAVEL_Malloc.
        /// </summary>
        public static IntPtr set_value_to_ptr(string value)
        {
            IntPtr dst_ptr;

            // The string is copied into a new block by StrToTasmMem under this call site's tag.
            dst_ptr = PRILAVEL_Malloc.StrToTasmMem(value, HmiEngTaskTag.DATA_LIB + 119);

            return dst_ptr;
        }          
        /// <summary>
        /// Each returning set_value_to_ptr overload allocates a block the width of its type, fills
        /// it and passes ownership to the caller.
        /// </summary>
        public static IntPtr set_value_to_ptr(byte value)
        {
            IntPtr dst_ptr;
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT8, HmiEngTaskTag.DATA_LIB + 112);
            tmp = new byte[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT8);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(bool value)
        {
            IntPtr dst_ptr;
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT8, HmiEngTaskTag.DATA_LIB + 112);
            tmp = new byte[1];
            // Convert.ToByte stores true as 1 and false as 0, matching what get_ptr_to_value(bool)
            // reads back as nonzero or zero.
            tmp[0] = System.Convert.ToByte(value);

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT8);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(short value)
        {
            IntPtr dst_ptr;

            short[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT16, HmiEngTaskTag.DATA_LIB + 113);
            tmp = new short[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(int value)
        {
            IntPtr dst_ptr;
            int[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT32, HmiEngTaskTag.DATA_LIB + 114);
            tmp = new int[1];
            tmp[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT8);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(long value)
        {
            IntPtr dst_ptr;
            long[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT64, HmiEngTaskTag.DATA_LIB + 115);
            tmp = new long[1];
            tmp[0] = value;
            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(float value)
        {
            IntPtr dst_ptr;
            float[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_FLOAT, HmiEngTaskTag.DATA_LIB + 116);
            tmp = new float[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return dst_ptr;
        }
        public static IntPtr set_value_to_ptr(double value)
        {
            IntPtr dst_ptr;
            double[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_DOUBLE, HmiEngTaskTag.DATA_LIB + 117);
            tmp = new double[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return dst_ptr;
        }
        /// <summary>
        /// The ref overloads assign a new block to dst_ptr without releasing any block it already
        /// names, so the caller frees or keeps the old one beforehand.
        /// </summary>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, string value)
        {
            dst_ptr = PRILAVEL_Malloc.StrToTasmMem(value, HmiEngTaskTag.DATA_LIB + 19);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, byte value)
        {
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT8, HmiEngTaskTag.DATA_LIB + 12);
            tmp = new byte[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT8);

            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, sbyte value)
        {
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT8, HmiEngTaskTag.DATA_LIB + 12);
            tmp = new byte[1];
            tmp[0] = (byte)value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT8);

            return HmiErrCode.RET_SUCCESS;
        }
        /// <summary>
        /// Encodes the bool as 1 or 0 and reuses the byte overload, so the block comes from the
        /// same allocation tag.
        /// </summary>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, bool value)
        {

            byte btmp;
            btmp = System.Convert.ToByte(value);

            int ret = set_value_to_ptr(ref dst_ptr, btmp);

            return ret;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, ushort value)
        {
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT16, HmiEngTaskTag.DATA_LIB + 13);

            tmp = new byte[2];
            // The two bytes are written low byte first whatever the host order: 0x1234 is stored
            // as 0x34 then 0x12.
            tmp[0] = (byte)(value & 0xff);
            tmp[1] = (byte)(value >> 8);

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT16);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, short value)
        {
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT16, HmiEngTaskTag.DATA_LIB + 13);

            tmp = new byte[2];
            // The shift keeps the sign, but the cast to byte keeps only the low 8 bits, so -2 is
            // stored as 0xFE then 0xFF.
            tmp[0] = (byte)(value & 0xff);
            tmp[1] = (byte)(value >> 8);

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT16);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, int value)
        {
            int[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT32, HmiEngTaskTag.DATA_LIB + 14);

            tmp = new int[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, long value)
        {
            byte[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT64, HmiEngTaskTag.DATA_LIB + 15);
            tmp = new byte[8];
            // Unlike the int, float and double overloads, the 64-bit value is split into eight
            // bytes by hand, least significant first, so the stored layout is little-endian on any
            // host: 0x0102030405060708 is written as 08 07 06 05 04 03 02 01.
            tmp[0] = (byte)(value & 0xffL);
            tmp[1] = (byte)((value >> 8) & 0xffL);
            tmp[2] = (byte)((value >> 16) & 0xffL);
            tmp[3] = (byte)((value >> 24) & 0xffL);
            tmp[4] = (byte)((value >> 32) & 0xffL);
            tmp[5] = (byte)((value >> 40) & 0xffL);
            tmp[6] = (byte)((value >> 48) & 0xffL);
            tmp[7] = (byte)((value >> 56) & 0xffL);

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, HmiError.HMI_SIZEOF_INT64);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, float value)
        {
            float[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_FLOAT, HmiEngTaskTag.DATA_LIB + 16);
            tmp = new float[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);
            return HmiErrCode.RET_SUCCESS;
        }
        public static int set_value_to_ptr(ref IntPtr dst_ptr, double value)
        {
            double[] tmp;

            dst_ptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_DOUBLE, HmiEngTaskTag.DATA_LIB + 17);
            tmp = new double[1];
            tmp[0] = value;

            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return HmiErrCode.RET_SUCCESS;
        }
        /// <summary>
        /// Writes into a block the caller already holds rather than allocating one, so dst_ptr must
        /// address at least 4 writable bytes.
        /// </summary>
        public static int set_int32_to_ptr(IntPtr dst_ptr, int data)
        {
            int[] tmp;

            if (dst_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new int[1];
            tmp[0] = data;
            System.Runtime.InteropServices.Marshal.Copy(tmp, 0, dst_ptr, 1);

            return HmiErrCode.RET_SUCCESS;
        }
        /// <summary>
        /// Each get_ptr_to_value overload leaves value untouched and returns
        /// RET_ERR_INVALID_PARAMETER for a zero src_ptr, otherwise reads one element of its type
        /// and returns success. The string form reads ANSI characters up to the first zero byte.
        /// </summary>
        public static int get_ptr_to_value(IntPtr src_ptr, ref string str)
        {
            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            str = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(src_ptr);

            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref bool value)
        {
            byte[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, HmiError.HMI_SIZEOF_INT8);

            // Any nonzero byte counts as true, matching copy_memory(IntPtr, bool[]).
            if (tmp[0] == 0)
                value = false;
            else
                value = true;

            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref byte value)
        {
            byte[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, HmiError.HMI_SIZEOF_INT8);
            value = tmp[0];      
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref sbyte value)
        {
            byte[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER ;

            tmp = new byte[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, HmiError.HMI_SIZEOF_INT8);
            value = (sbyte)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref short value)
        {
            short[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new short[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref ushort value)
        {
            short[] tmp;
                
            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new short[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            // Read through short and recast, since Marshal.Copy has no ushort overload.
            value = (ushort)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref int value)
        {
            int[] tmp;
            
            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new int[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref uint value)
        {
            int[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new int[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = (uint)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref long value)
        {
            long[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new long[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref ulong value)
        {
            long[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new long[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = (ulong)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref float value)
        {
            float[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new float[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = (float)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }
        public static int get_ptr_to_value(IntPtr src_ptr, ref double value)
        {
            double[] tmp;

            if (src_ptr == IntPtr.Zero)
                return HmiErrCode.RET_ERR_INVALID_PARAMETER;

            tmp = new double[1];
            System.Runtime.InteropServices.Marshal.Copy(src_ptr, tmp, 0, 1);
            value = (double)tmp[0];
            return HmiErrCode.RET_SUCCESS;
        }      
        /// <summary>
        /// Decodes one field of bsize ASCII bytes at ch_buf[pos] into a new block of format fmt and
        /// moves pos past the field. For example "-12" with INT16 gives a 2-byte block holding -12
        /// and moves pos by 3. A bsize of 0 yields a zero ptr and leaves pos unchanged. Numbers use
        /// the throwing Parse methods, so a malformed field raises FormatException after pos has
        /// already moved.
        /// </summary>
        public static int set_bytearray_to_ptr_by_fmt(byte[] ch_buf, ref int pos, int total_size, int bsize, int fmt, ref IntPtr ptr)
        {
            int reVal = HmiErrCode.RET_SUCCESS;
            byte[] buff;
            string val_buff;

            if (bsize == 0)
            {
                ptr = IntPtr.Zero;
                return reVal;
            }
            buff = new byte[bsize];
            // pos advances before the format is looked at, so an unsupported format still consumes
            // its field; ch_buf must hold bsize bytes from pos or the loop throws
            // IndexOutOfRangeException.
            for (int i = 0; i < bsize; i++)
                buff[i] = ch_buf[pos++];
            val_buff = System.Text.Encoding.ASCII.GetString(buff);

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                    // Unsigned 32-bit fields are parsed as signed int, so text above
                    // Int32.MaxValue throws OverflowException.
                    set_value_to_ptr(ref ptr, Int32.Parse(val_buff));
                    break;
                case FMT_LIST:
                    set_value_to_ptr(ref ptr, Int32.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    // One-byte formats are parsed as int and narrowed to byte before the byte
                    // overload allocates one byte.
                    set_value_to_ptr(ref ptr, (byte)Int32.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    set_value_to_ptr(ref ptr, Int16.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                case HmiError.HMI_DATATYPE_UINT64:
                    set_value_to_ptr(ref ptr, Int64.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_FLOAT:                 
                    // float.Parse and double.Parse follow the current culture, so the decimal
                    // separator expected in the field depends on it.
                    set_value_to_ptr(ref ptr, float.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_DOUBLE:
                    set_value_to_ptr(ref ptr, double.Parse(val_buff));
                    break;
                case HmiError.HMI_DATATYPE_CHAR: //string
                    // Text becomes a string block straight from the decoded ASCII, without
                    // trimming.
                    ptr = PRILAVEL_Malloc.StrToTasmMem(val_buff, HmiEngTaskTag.DATA_LIB + 37);
                    break;
                default:
                        reVal = HmiErrCode.RET_ERR_NOT_SUPPORT_YET;
                    break;
            }
            return reVal;
        }
        /// <summary>
        /// Parses a bsize-byte ASCII decimal field at pos as int and advances pos by bsize: "0042"
        /// at pos 3 gives 42 and leaves pos at 7.
        /// </summary>
        public static int make_byte_array_to_int(byte[] ch_buf, ref int pos, int total_size, int bsize)
        {
            byte[] sbuff;
            string str;            
            
            sbuff = new byte[bsize];
            for(int i =0; i < bsize;i++)
            {
                sbuff[i] = ch_buf[pos + i];        
            }

            // byte_array_to_string does not move pos, so the advance on the next line is the only
            // one; a bsize of 0 gives an empty string, which Int32.Parse rejects with
            // FormatException.
            str = byte_array_to_string(ch_buf, ref pos, total_size, bsize);

            pos = pos + bsize;
            return Int32.Parse(str);
        }
        /// <summary>
        /// Returns bsize ASCII bytes from ch_buf at pos as a string without changing pos despite
        /// the ref parameter, so callers advance it themselves; a bsize of 0 or less returns an
        /// empty string.
        /// </summary>
        public static String byte_array_to_string(byte[] ch_buf, ref int pos, int total_size, int bsize)
        {
            byte[] buff;

            if (bsize <= 0)
                return "";

            buff = new byte[bsize];
            for (int i = 0; i < bsize; i++)
            {
                buff[i] = ch_buf[pos + i];
            }
            return System.Text.Encoding.ASCII.GetString(buff);
        }
        /// <summary>
        /// Renders one value of format fmt as text. A zero ptr gives "(null)" and an unhandled
        /// format gives a fixed marker string, so neither case throws. Text is read up to its first
        /// zero byte, and ToString on float and double follows the current culture.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt)
        {
            int val;
            byte uval;

            if (ptr == IntPtr.Zero)
                return "(null)";

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT32:
                    val = IntPtr_to_i32(ptr);
                    return val.ToString();
                case FMT_LIST:
                    val = IntPtr_to_i32(ptr);
                    return val.ToString();
                case HmiError.HMI_DATATYPE_INT8:
                    return IntPtr_to_i8(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT8:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                case FMT_BINARY:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                case FMT_BOOLEAN:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                    case HmiError.HMI_DATATYPE_INT16:
                    return IntPtr_to_i16(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT16:
                    return IntPtr_to_u16(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT32:
                    return IntPtr_to_u32(ptr).ToString();
                case HmiError.HMI_DATATYPE_INT64:
                    return IntPtr_to_i64(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT64:
                    return IntPtr_to_u64(ptr).ToString();
                case HmiError.HMI_DATATYPE_FLOAT:
                    return IntPtr_to_float(ptr).ToString();
                case HmiError.HMI_DATATYPE_DOUBLE:
                    return IntPtr_to_double(ptr).ToString();
                case HmiError.HMI_DATATYPE_CHAR:
                    return System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr);
                default:
                    break;
            }
            return "null(error";
        }
        /// <summary>
        /// Differs from the two-argument form only for text, which is read through
        /// ptr_to_string_by_length with size; numeric formats ignore size and show only the first
        /// element.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt, int size)
        {
            int val;
            byte uval;

            if (ptr == IntPtr.Zero)
                return "(null)";

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT32:
                    val = IntPtr_to_i32(ptr);
                    return val.ToString();
                case FMT_LIST:
                    val = IntPtr_to_i32(ptr);
                    return val.ToString();
                case HmiError.HMI_DATATYPE_INT8:
                    return IntPtr_to_i8(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT8:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                case FMT_BINARY:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                case FMT_BOOLEAN:
                    uval = IntPtr_to_u8(ptr);
                    return uval.ToString();
                case HmiError.HMI_DATATYPE_INT16:
                    return IntPtr_to_i16(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT16:
                    return IntPtr_to_u16(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT32:
                    return IntPtr_to_u32(ptr).ToString();
                case HmiError.HMI_DATATYPE_INT64:
                    return IntPtr_to_i64(ptr).ToString();
                case HmiError.HMI_DATATYPE_UINT64:
                    return IntPtr_to_u64(ptr).ToString();
                case HmiError.HMI_DATATYPE_FLOAT:
                    return IntPtr_to_float(ptr).ToString();
                case HmiError.HMI_DATATYPE_DOUBLE:
                    return IntPtr_to_double(ptr).ToString();
                case HmiError.HMI_DATATYPE_CHAR:
                    return ptr_to_string_by_length(ptr, size);
                default:
                    break;
            }
            return "null(error";
        }
        /// <summary>
        /// Returns a new block, allocated with tag, holding size elements of format fmt copied from
        /// ptr. It returns zero when size is 0, when ptr is zero for any non-text format, or when
        /// fmt is not handled. Text goes through ptr_to_string_by_length, and an empty result also
        /// gives zero instead of an empty string block, so callers must accept zero for blank text.
        /// </summary>
        public static IntPtr PtrToFormatData(IntPtr ptr, int fmt, int size, int tag)
        {
            IntPtr dst = IntPtr.Zero;

            if (size == 0)
                return dst;
            // Only HMI_DATATYPE_CHAR gets past this test with a zero ptr, which then reaches
            // ptr_to_string_by_length; FMT_JIS8 with a zero ptr returns zero here.
            if (ptr == IntPtr.Zero && fmt != HmiError.HMI_DATATYPE_CHAR )
                return dst;

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                case FMT_LIST:
                case HmiError.HMI_DATATYPE_FLOAT:
                    dst = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT32 * size, tag);
                    // As in CopyPtrToFormatData, a list allocates for size entries but copies one:
                    // size 3 allocates 3 * HMI_SIZEOF_INT32 bytes and fills only the first
                    // HMI_SIZEOF_INT32.
                    if (fmt == FMT_LIST)
                        size = 1;
                    copy_memory(dst, ptr, HmiError.HMI_SIZEOF_INT32 * size);
                    break;
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    // Single-byte formats use size itself as the byte count.
                    dst = PRILAVEL_Malloc.AllocMem(size, tag);
                    copy_memory(dst, ptr, size);
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    dst = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT16 * size, tag);
                    copy_memory(dst, ptr, HmiError.HMI_SIZEOF_INT16 * size);
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                case HmiError.HMI_DATATYPE_UINT64:
                case HmiError.HMI_DATATYPE_DOUBLE:
                    dst = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT64 * size, tag);
                    copy_memory(dst, ptr, HmiError.HMI_SIZEOF_INT64 * size);
                    break;
                case HmiError.HMI_DATATYPE_CHAR:
                case FMT_JIS8:
                    {
                        string str = ptr_to_string_by_length(ptr, size);
                        if (str == "")
                            dst = IntPtr.Zero;
                        else
                            dst = PRILAVEL_Malloc.StrToTasmMem(str, tag);
                    }
                    break;
                default:
                    break;
            }
            return dst;
        }
        /// <summary>
        /// Builds an int from size ASCII digits at pos using only the low four bits of each byte,
        /// then advances pos by size: "123" gives 1, then 12, then 123. No sign or digit check is
        /// made, so each byte adds its low nibble whatever the byte is.
        /// </summary>
        public static int make_int_by_bytearray(byte[] buff, ref int pos, int size)
        {
            int val = 0;

            for (int i = 0; i < size; i++)
            {
                val = val * 10 + (buff[i + pos] & 0xf);
            }
            pos = pos + size;
            return val;
        }
        /// <summary>
        /// Parses str into a new block of format fmt without throwing on bad text: blank text for a
        /// non-text format becomes "0" first, and the *_value helpers turn any unparsable number
        /// into 0. An unhandled format returns zero. str must not be null for non-text formats,
        /// because Trim is called on it.
        /// </summary>
        public static IntPtr StringToFormatData(string str, int fmt)
        {
            IntPtr dptr = IntPtr.Zero;
            int val;
            byte[] btmp;
            short[] stmp;
            int[] itmp;
            long[] ltmp;
            float[] ftmp;
            double[] dtmp;

            if (fmt != HmiError.HMI_DATATYPE_CHAR && fmt != FMT_JIS8 && str.Trim()=="")
                str = "0";
       

            switch (fmt)
            {
                case HmiError.HMI_DATATYPE_INT32:
                case HmiError.HMI_DATATYPE_UINT32:
                case FMT_LIST:
                    // UINT32 and list values use the int parser, so only text within int range is
                    // kept; "4294967295" fails to parse and stores 0.
                    val = int32_value(str);

                    itmp = new int[1];
                    itmp[0] = (val);
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT32, HmiEngTaskTag.DATA_LIB + 32);

                    System.Runtime.InteropServices.Marshal.Copy(itmp, 0, dptr, 1);
                    break;
                case HmiError.HMI_DATATYPE_INT8:
                case HmiError.HMI_DATATYPE_UINT8:
                case FMT_BINARY:
                case FMT_BOOLEAN:
                    val = int32_value(str);

                    btmp = new byte[1];
                    // Only the low byte is kept: "300" stores 44 and "-1" stores 0xFF.
                    btmp[0] = ((byte)(val & 0xff));
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT8, HmiEngTaskTag.DATA_LIB + 30);

                    System.Runtime.InteropServices.Marshal.Copy(btmp, 0, dptr, HmiError.HMI_SIZEOF_INT8);
                    break;
                case HmiError.HMI_DATATYPE_INT16:
                case HmiError.HMI_DATATYPE_UINT16:
                    val = int32_value(str);
                    stmp = new short[1];
                    // Only the low 16 bits are kept: "70000" stores 4464.
                    stmp[0] = ((short)(val & 0xffff));
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT16, HmiEngTaskTag.DATA_LIB + 31);

                    System.Runtime.InteropServices.Marshal.Copy(stmp, 0, dptr, 1);
                    break;
                case HmiError.HMI_DATATYPE_INT64:
                case HmiError.HMI_DATATYPE_UINT64:
                    ltmp = new long[1];
                    // Both 64-bit formats use the long parser, so UINT64 text above Int64.MaxValue
                    // stores 0.
                    ltmp[0] = int64_value(str);
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_INT64, HmiEngTaskTag.DATA_LIB + 33);

                    System.Runtime.InteropServices.Marshal.Copy(ltmp, 0, dptr, 1);
                    break;
                case HmiError.HMI_DATATYPE_FLOAT:
                    ftmp = new float[1];
                    ftmp[0] = float_value(str);
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_FLOAT, HmiEngTaskTag.DATA_LIB + 34);

                    System.Runtime.InteropServices.Marshal.Copy(ftmp, 0, dptr, 1);
                    break;
                case HmiError.HMI_DATATYPE_DOUBLE:
                    dtmp = new double[1];
                    dtmp[0] = double_value(str);
                    dptr = PRILAVEL_Malloc.AllocMem(HmiError.HMI_SIZEOF_DOUBLE, HmiEngTaskTag.DATA_LIB + 35);

                    System.Runtime.InteropServices.Marshal.Copy(dtmp, 0, dptr, 1);
                    break;
                case HmiError.HMI_DATATYPE_CHAR:
                case FMT_JIS8:
                    dptr = PRILAVEL_Malloc.StrToTasmMem(str, HmiEngTaskTag.DATA_LIB + 36);
                    break;
                default:
                    break;
            }

            return dptr;
        }
        /// <summary>
        /// Each *_value helper returns the parsed number or 0, because TryParse sets its out value
        /// to 0 on failure and the result flag is ignored.
        /// </summary>
        private static int int32_value(string str)
        {
            int val = 0;
            Int32.TryParse(str, out val);
            return val;
        }
        private static long int64_value(string str)
        {
            long val = 0;
            Int64.TryParse(str, out val);
            return val;
        }
        private static float float_value(string str)
        {
            float val = 0.0f;
            // Parsing follows the current culture's number format, as in double_value below.
            float.TryParse(str, out val);
            return val;
        }
        private static double double_value(string str)
        {
            double val = 0.0;
            double.TryParse(str, out val);
            return val;
        }
        /// <summary>
        /// Replaces dst with a new array holding the first size entries of src; a size of 0 or less
        /// leaves dst as it was. The strings themselves are shared, not duplicated.
        /// </summary>
        public static void copy_string_list(ref string[] dst, string[] src, int size)
        {
            if (size <= 0)
                return;

            dst = new string[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        /// <summary>
        /// Replaces dst with a copy of the first size elements of src; a null src or a size of 0
        /// leaves dst unchanged, while a negative size makes the array allocation throw.
        /// </summary>
        public static void copy_int_list(ref int[] dst, int[] src, int size)
        {
            if (src == null || size == 0)
                return;

            dst = new int[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        public static void copy_uint_list(ref uint[] dst, uint[] src, int size)
        {
            if (src == null || size == 0)
                return;

            dst = new uint[size];
            for (int i = 0; i < size; i++)
            {
                dst[i] = src[i];
            }
        }
        /// <summary>
        /// Duplicates the ANSI string at src_ptr into a new allocator block the caller must free;
        /// zero in gives zero out.
        /// </summary>
        public static IntPtr string_ptr_to_ptr(IntPtr src_ptr)
        {
            if (src_ptr == IntPtr.Zero)
                return IntPtr.Zero;
            IntPtr dst = PRILAVEL_Malloc.StrToTasmMem(System.Runtime.InteropServices.Marshal.PtrToStringAnsi(src_ptr), HmiEngTaskTag.DATA_LIB + 38);
            return dst;
        }
        public static IntPtr int_ptr_to_ptr(IntPtr src_ptr)
        {
            if (src_ptr == IntPtr.Zero)
                return IntPtr.Zero;
            // Reads the 32-bit int stored at src_ptr and returns it as a pointer value without
            // allocating or copying: a stored 0x1000 gives IntPtr 0x1000, so only addresses that
            // fit in 32 bits can be carried this way.
            IntPtr dst = new IntPtr(IntPtr_to_i32(src_ptr));
            return dst;
        }
        /// <summary>
        /// Takes the address of the int referenced by d inside a fixed statement; the method needs
        /// the project to allow unsafe code.
        /// </summary>
        public static unsafe IntPtr ref_int_to_IntPtr(ref int d)
        {
            IntPtr p; 
            fixed (int* tmp = &d)
                p = new IntPtr(tmp);
            return p;
        }
        /// <summary>
        /// True only for the integer formats and FMT_BINARY; floating formats, FMT_BOOLEAN,
        /// FMT_LIST and text return false.
        /// </summary>
        public static bool check_if_numeric_format(int format)
        {
            if (format == FMT_BINARY
            ||  format == HmiError.HMI_DATATYPE_UINT8
            ||  format == HmiError.HMI_DATATYPE_UINT16
            ||  format == HmiError.HMI_DATATYPE_UINT32
            ||  format == HmiError.HMI_DATATYPE_UINT64
            ||  format == HmiError.HMI_DATATYPE_INT8
            ||  format == HmiError.HMI_DATATYPE_INT16
            ||  format == HmiError.HMI_DATATYPE_INT32
            ||  format == HmiError.HMI_DATATYPE_INT64)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Gets the number by formatting it with ptr_to_string_by_format and converting the text
        /// back with Convert.ToInt32, or returns 0 for non-numeric formats. Values outside int
        /// range, such as a UINT32 of 3000000000, make Convert.ToInt32 throw OverflowException, and
        /// a zero ptr yields "(null)", which throws FormatException.
        /// </summary>
        public static int get_numeric_value_by_format(IntPtr ptr, int format)
        {
            if (check_if_numeric_format(format))
            {
                string val_str = ptr_to_string_by_format(ptr, format);
                return System.Convert.ToInt32(val_str);
            }
            return 0;
        }
        // 문자열 길이로 string 반환
        public static string ptr_to_string_by_length(IntPtr ptr, int length)
        {
            string ret;
            // PtrToStringAnsi stops at the first zero byte before class_str.adjust_str_byte_length
            // applies length, so bytes after that terminator never reach the result.
            ret = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr);
            ret = class_str.adjust_str_byte_length(ret, length);
            return ret;
        }
        /// <summary>
        /// Only text, list and boolean formats are rejected; every other code, including ones the
        /// switches above do not handle, returns success.
        /// </summary>
        public static int check_limit_target_var(int format)
        {
            if (format == HmiError.HMI_DATATYPE_CHAR || format == FMT_LIST || format == FMT_BOOLEAN)
                return HmiErrCode.RET_ERR_NOT_SUPPORT_YET;
            return HmiErrCode.RET_SUCCESS;
        }
    }
}
