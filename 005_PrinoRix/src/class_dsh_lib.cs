/*
 * Converts values between text or managed types and unmanaged CoTaskMem blocks laid out by
 * CYVADOR.FV format codes. StringToFormatData and the set_value_to_ptr overloads allocate a block
 * and write one value into it, and IntsToFormatData builds a packed array of such values. The
 * IntPtr_to_ readers and ptr_to_string_by_format turn a block back into a number or text. Every
 * block these methods return belongs to the caller, who releases it with Marshal.FreeCoTaskMem;
 * IntsToFormatData and DshPtrToString free the temporary blocks they create themselves.
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    public class class_dsh_lib
    {
        /// <summary>
        /// Parses str by the format and writes it into a block exactly as large as that format's
        /// value; any format not listed returns IntPtr.Zero. Numbers are parsed with TryParse, so
        /// text that is rejected becomes 0 instead of throwing.
        /// </summary>
        public static IntPtr StringToFormatData(string str, int fmt)
        {
            IntPtr p = IntPtr.Zero;

            // Blank text for a numeric format is treated as "0", so only the string formats can
            // produce an empty value.
            if (fmt != CYVADOR.FV.FMT_STRING && fmt != CYVADOR.FV.FMT_ARRAYSTR && str.Trim() == "") str = "0";

            switch (fmt)
            {
            // BOOL and BIN keep only the low byte of the parsed int: "300" becomes 300 & 0xFF =
            // 44, and "2" stays 2 rather than being folded to 1.
            case CYVADOR.FV.FMT_BOOL:
            case CYVADOR.FV.FMT_BIN:
            {
                int e = int32_value(str);
                byte[] dat = new byte[1];
                dat[0] = (byte)(e & 0xff);
                p = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
                Marshal.Copy(dat, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_INT1:
            case CYVADOR.FV.FMT_UINT1:
            {
                // The cast keeps the low byte, so "-1" is stored as 0xFF for both the signed and
                // the unsigned one-byte format.
                int e = int32_value(str);
                byte[] dat = new byte[1];
                dat[0] = (byte)((byte)e & 0xff);
                p = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
                Marshal.Copy(dat, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_INT2:
            case CYVADOR.FV.FMT_UINT2:
            {
                // The low 16 bits are kept, so "65535" and "-1" both store 0xFFFF.
                int e = int32_value(str);
                short[] val = new short[1];
                val[0] = (short)(e & 0xffff);
                p = Marshal.AllocCoTaskMem(sizeof(short) * 1);
                Marshal.Copy(val, 0, p, 1);
                break;
            }
            // LIST uses the same four-byte int layout. UINT4 text above int.MaxValue fails
            // int.TryParse and is stored as 0.
            case CYVADOR.FV.FMT_LIST:
            case CYVADOR.FV.FMT_INT4:
            case CYVADOR.FV.FMT_UINT4:
            {
                int[] val = new int[1];
                val[0] = int32_value(str);
                p = Marshal.AllocCoTaskMem(sizeof(int) * 1);
                Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_INT8:
            case CYVADOR.FV.FMT_UINT8:
            {
                long[] val = new long[1];
                // UINT8 text above long.MaxValue fails long.TryParse and is stored as 0.
                val[0] = int64_value(str);
                p = Marshal.AllocCoTaskMem(sizeof(long) * 1);
                Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_FLOAT:
            {
                float[] val = new float[1];
                val[0] = float_value(str);
                p = Marshal.AllocCoTaskMem(sizeof(float) * 1);
                Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_DOUBLE:
            {
                double[] val = new double[1];
                val[0] = double_value(str);
                p = Marshal.AllocCoTaskMem(sizeof(double) * 1);
                Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_STRING:
            case CYVADOR.FV.FMT_ARRAYSTR:
            {
                // String formats get a NUL-terminated ANSI copy, so the block is one byte longer
                // than the encoded text.
                p = Marshal.StringToCoTaskMemAnsi(str);
                break;
            }
            }
            return p;
        }
        
        /// <summary>
        /// Each parser helper returns 0 when TryParse fails, because TryParse sets its out value to
        /// 0 in that case. The float and double helpers parse using the current culture.
        /// </summary>
        static private int int32_value(string str)
        {
            int v = 0;
            int.TryParse(str, out v);
            return (v);
        }
        static private long int64_value(string str)
        {
            long v = 0;
            long.TryParse(str, out v);
            return (v);
        }
        static private float float_value(string str)
        {
            float v = 0;
            float.TryParse(str, out v);
            return (v);
        }
        static private double double_value(string str)
        {
            double v = 0;
            double.TryParse(str, out v);
            return (v);
        }

        /// <summary>
        /// Reads an ANSI string up to its first NUL byte, then passes it with length to
        /// CYVADOR.class_str.adjust_str_byte_length and returns that result.
        /// </summary>
        public static string ptr_to_string_by_length(IntPtr ptr, int length)
        {
            string str = Marshal.PtrToStringAnsi(ptr);

            str = CYVADOR.class_str.adjust_str_byte_length (str, length);
            return(str);
        }

        // Tools for creating value IntPtr --------------------------------------

        /// <summary>
        /// string値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">string値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(string value)
        {
            IntPtr p = Marshal.StringToCoTaskMemAnsi(value);
            return (p);
        }

        /// <summary>
        /// byte値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">byte値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(byte value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
            byte[] v = new byte[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// bool値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">bool値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(Boolean value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
            byte[] v = new byte[1];
            // Convert.ToByte maps true to 1 and false to 0.
            v[0] = Convert.ToByte(value);
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// short値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">short値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(Int16 value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(short) * 1);
            short[] v = new short[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// int値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">int値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(Int32 value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(int) * 1);
            int[] v = new int[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// long値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">long値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(Int64 value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(long) * 1);
            long[] v = new long[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// float値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">float値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(float value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(float) * 1);
            float[] v = new float[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// double値を指定してメモリポインタ値（IntPtr値）を作成
        /// SmemGet()/SmemPut() 値指定にそのまま利用可能
        /// 使い終わったら、 Marshal.FreeCoTaskMem(_p) すること
        /// </summary>
        /// <param name="value">doble値</param>
        /// <returns>確保した IntPtr値</returns>
        public static IntPtr set_value_to_ptr(double value)
        {
            IntPtr p = Marshal.AllocCoTaskMem(sizeof(double) * 1);
            double[] v = new double[1];
            v[0] = value;
            Marshal.Copy(v, 0, p, 1);
            return (p);
        }

        /// <summary>
        /// string値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定string値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, string value)
        {
              // Unlike the overloads above, these write the new pointer into dst_ptr and return 0
              // on every path.
              dst_ptr = Marshal.StringToCoTaskMemAnsi(value);
            return (0);
        }

        /// <summary>
        /// byte値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定byte値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, byte value)
        {
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
            byte[] v = new byte[1];
            v[0] = value;
            Marshal.Copy(v, 0, dst_ptr, 1);
            return (0);
        }

        /// <summary>
        /// sbyte値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定sbyte値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, sbyte value)
        {
            // The sbyte bits are kept, so -1 is written as 0xFF.
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(byte) * 1);
            byte[] v = new byte[1];
            v[0] = (byte)value;
            Marshal.Copy(v, 0, dst_ptr, 1);
            return(0);
        }

        /// <summary>
        /// bool値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定bool値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, bool value)
        {
            // Delegates to the byte overload, passing 1 for true and 0 for false.
            byte v = Convert.ToByte(value);
            int hr = set_value_to_ptr(ref dst_ptr, v);
            return(hr);
        }

        /// <summary>
        /// ushort値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定short値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, ushort value)
        {
            // Writes the low byte first whatever the platform's byte order, so 0x1234 becomes 0x34
            // followed by 0x12.
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(ushort) * 1);
            byte[] v = new byte[2];
            v[0] = (byte)(value & 0xff);
            v[1] = (byte)((value >>8) & 0xff);
            Marshal.Copy(v, 0, dst_ptr, 2);
            return(0);
        }

        /// <summary>
        /// short値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定short値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, Int16 value)
        {
            // value is widened to int before masking, so -2 (0xFFFE) is written as 0xFE followed
            // by 0xFF.
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(short) * 1);
            byte[] v = new byte[2];
            v[0] = (byte)(value & 0xff);
            v[1] = (byte)((value >> 8) & 0xff);
            Marshal.Copy(v, 0, dst_ptr, 2);
            return (0);
        }

        /// <summary>
        /// int値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定int値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, Int32 value)
        {
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(int) * 1);
            int[] v = new int[1];
            v[0] = value;
            Marshal.Copy(v, 0, dst_ptr, 1);
            return (0);
        }

        /// <summary>
        /// long値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定long値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, Int64 value)
        {
            // Writes eight bytes, lowest first. Masking after each arithmetic shift still yields
            // the right byte for negative values, so -1 gives eight 0xFF bytes.
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(long) * 1);
            byte[] v = new byte[8];
            v[0] = (byte)(value & 0xff);
            v[1] = (byte)((value >> 8) & 0xff);
            v[2] = (byte)((value >> 16) & 0xff);
            v[3] = (byte)((value >> 24) & 0xff);
            v[4] = (byte)((value >> 32) & 0xff);
            v[5] = (byte)((value >> 40) & 0xff);
            v[6] = (byte)((value >> 48) & 0xff);
            v[7] = (byte)((value >> 56) & 0xff);
            Marshal.Copy(v, 0, dst_ptr, 8);
            return (0);
        }

        /// <summary>
        /// float値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定float値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, float value)
        {
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(float) * 1);
            float[] v = new float[1];
            v[0] = value;
            Marshal.Copy(v, 0, dst_ptr, 1);
            return (0);
        }

        /// <summary>
        /// double値を指定してメモリポインタ値（IntPtr値)を作成
        /// dataset_create() 等に指定出来る形式にして返す
        /// </summary>
        /// <param name="dst_ptr">メモリポインタ格納領域</param>
        /// <param name="value">指定double値</param>
        /// <returns>0固定</returns>
        public static int set_value_to_ptr(ref IntPtr dst_ptr, double value)
        {
            dst_ptr = Marshal.AllocCoTaskMem(sizeof(double) * 1);
            double[] v = new double[1];
            v[0] = value;
            Marshal.Copy(v, 0, dst_ptr, 1);
            return (0);
        }

        /// <summary>
        /// Reads the value as an int according to format. One- and two-byte formats are read
        /// unsigned, so a stored INT1 of -1 returns 255 and an INT2 of -1 returns 65535. Four-byte
        /// formats keep their sign, and every other format returns 0 without reading ptr.
        /// </summary>
        public static int IntPtr_to_int_by_format(IntPtr ptr, int format)
        {
            int iv = 0;

            switch (format)
            {
            case CYVADOR.FV.FMT_BIN:
            case CYVADOR.FV.FMT_BOOL:
            case CYVADOR.FV.FMT_INT1:
            case CYVADOR.FV.FMT_UINT1:
            {
                iv = IntPtr_to_u8(ptr);
                break;
            }
            case CYVADOR.FV.FMT_INT2:
            case CYVADOR.FV.FMT_UINT2:
            {
                iv = IntPtr_to_u16(ptr);
                break;
            }
            case CYVADOR.FV.FMT_INT4:
            case CYVADOR.FV.FMT_UINT4:
            {
                iv = IntPtr_to_i32(ptr);
                break;
            }
            }
            return (iv);
        }

        /// <summary>
        /// Each reader copies one element of its own type from p, so p must point at a block at
        /// least that large. The unsigned 16-, 32- and 64-bit readers read the signed type and cast
        /// it, keeping the bits: an Int16 of -1 reads as 65535.
        /// </summary>
        public static sbyte IntPtr_to_i8(IntPtr p)
        {
            byte []a = new byte[1];
            Marshal.Copy(p, a, 0, 1);
            return ((sbyte)a[0]);
        }
        public static byte IntPtr_to_u8(IntPtr p)
        {
            byte []a = new byte[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }
        public static Int16 IntPtr_to_i16(IntPtr p)
        {
            Int16 []a = new Int16[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }
        public static UInt16 IntPtr_to_u16(IntPtr p)
        {
            Int16 []a = new Int16[1];
            Marshal.Copy(p, a, 0, 1);
            return ((UInt16)a[0]);
        }
        public static Int32 IntPtr_to_i32(IntPtr p)
        {
            Int32 []a = new Int32[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }
        public static UInt32 IntPtr_to_u32(IntPtr p)
        {
            Int32 []a = new Int32[1];
            Marshal.Copy(p, a, 0, 1);
            return ((UInt32)a[0]);
        }
        public static Int64 IntPtr_to_i64(IntPtr p)
        {
            Int64 []a = new Int64[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }
        public static UInt64 IntPtr_to_u64(IntPtr p)
        {
            Int64 []a = new Int64[1];
            Marshal.Copy(p, a, 0, 1);
            return ((UInt64)a[0]);
        }
        public static float IntPtr_to_float(IntPtr p)
        {
            float []a = new float[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }
        public static double IntPtr_to_double(IntPtr p)
        {
            double[] a = new double[1];
            Marshal.Copy(p, a, 0, 1);
            return (a[0]);
        }

        /// <summary>
        /// A zero pointer gives "(null)" and an unlisted format gives the text "null(error".
        /// Otherwise the value is read by format and printed with ToString, which uses the current
        /// culture for float and double. LIST is read as a four-byte int, and a string is read up
        /// to its first NUL.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt)
        {
            if (ptr == IntPtr.Zero) return ("(null)");
            switch (fmt)
            {
            case CYVADOR.FV.FMT_LIST:
                return (IntPtr_to_i32(ptr).ToString());
            case CYVADOR.FV.FMT_BIN:
            case CYVADOR.FV.FMT_BOOL:
                return (IntPtr_to_u8(ptr).ToString());
            case CYVADOR.FV.FMT_INT1:
                return (IntPtr_to_i8(ptr).ToString());
            case CYVADOR.FV.FMT_UINT1:
            {
                byte b = IntPtr_to_u8(ptr);
                return (b.ToString());
            }
            case CYVADOR.FV.FMT_INT2:
                return (IntPtr_to_i16(ptr).ToString());
            case CYVADOR.FV.FMT_UINT2:
                return (IntPtr_to_u16(ptr).ToString());
            case CYVADOR.FV.FMT_INT4:
            {
                Int32 i32 = IntPtr_to_i32(ptr);
                return (i32.ToString());
            }
            case CYVADOR.FV.FMT_UINT4:
                return (IntPtr_to_u32(ptr).ToString());
            case CYVADOR.FV.FMT_INT8:
                return (IntPtr_to_i64(ptr).ToString());
            case CYVADOR.FV.FMT_UINT8:
                return (IntPtr_to_u64(ptr).ToString());
            case CYVADOR.FV.FMT_FLOAT:
                return (IntPtr_to_float(ptr).ToString());
            case CYVADOR.FV.FMT_DOUBLE:
                return (IntPtr_to_double(ptr).ToString());
            case CYVADOR.FV.FMT_STRING:
                return (Marshal.PtrToStringAnsi(ptr));
            }
            return ("null(error");
        }

        /// <summary>
        /// Works like the two-argument form, except that a string is read through
        /// ptr_to_string_by_length together with size.
        /// </summary>
        public static string ptr_to_string_by_format(IntPtr ptr, int fmt, int size)
        {
            if (ptr == IntPtr.Zero) return ("(null)");
            switch (fmt)
            {
            case CYVADOR.FV.FMT_LIST:
                return (IntPtr_to_i32(ptr).ToString());
            case CYVADOR.FV.FMT_BIN:
            case CYVADOR.FV.FMT_BOOL:
                return (IntPtr_to_u8(ptr).ToString());
            case CYVADOR.FV.FMT_INT1:
                return (IntPtr_to_i8(ptr).ToString());
            case CYVADOR.FV.FMT_UINT1:
            {
                byte b = IntPtr_to_u8(ptr);
                return (b.ToString());
            }
            case CYVADOR.FV.FMT_INT2:
                return (IntPtr_to_i16(ptr).ToString());
            case CYVADOR.FV.FMT_UINT2:
                return (IntPtr_to_u16(ptr).ToString());
            case CYVADOR.FV.FMT_INT4:
            {
                Int32 i32 = IntPtr_to_i32(ptr);
                return (i32.ToString());
            }
            case CYVADOR.FV.FMT_UINT4:
                return (IntPtr_to_u32(ptr).ToString());
            case CYVADOR.FV.FMT_INT8:
                return (IntPtr_to_i64(ptr).ToString());
            case CYVADOR.FV.FMT_UINT8:
                return (IntPtr_to_u64(ptr).ToString());
            case CYVADOR.FV.FMT_FLOAT:
                return (IntPtr_to_float(ptr).ToString());
            case CYVADOR.FV.FMT_DOUBLE:
                return (IntPtr_to_double(ptr).ToString());
            case CYVADOR.FV.FMT_STRING:
                return (ptr_to_string_by_length(ptr, size));
            }
            return ("null(error");
        }

        /// <summary>
        /// Returns an empty string for a zero pointer or a zero fixed_length. Otherwise it copies
        /// exactly fixed_length bytes into a buffer whose extra last byte stays 0, so the result
        /// ends at the first NUL inside those bytes or after all of them. For example, four source
        /// bytes A, B, C, D with no terminator give "ABCD".
        /// </summary>
        public static string DshPtrToString(IntPtr ptr, int max_size, int fixed_length)
        {
            IntPtr nptr = IntPtr.Zero;
            byte[] abuf = new byte[fixed_length + 1];
            string str = "";

            if (ptr == IntPtr.Zero) return ("");
            if (fixed_length == 0) return ("");

            Marshal.Copy(ptr, abuf, 0, fixed_length);
            // The terminated copy goes into a temporary unmanaged block because PtrToStringAnsi
            // reads from a pointer; that block is freed before the method returns.
            nptr = Marshal.AllocCoTaskMem(fixed_length + 1);
            Marshal.Copy(abuf, 0, nptr, fixed_length + 1);
            str = Marshal.PtrToStringAnsi(nptr);
            Marshal.FreeCoTaskMem(nptr);
            return (str);
        }

        /// <summary>
        /// The count elements at ptr in format fmt (the format's size each) as text, each followed
        /// by ", ".
        /// </summary>
        public static string FormatDataToString(IntPtr ptr, int count, int fmt)
        {
            // Element i is read at byte offset fsize * i, so the elements must be packed with no
            // padding. With count 0 the result is empty; otherwise it ends with a trailing ", ".
            int fsize = CYVADOR.HSMS_LIB.get_data_fmt_size(fmt);
            string str = "";
            for (int i = 0; i < count; i++) str += ptr_to_string_by_format(ptr + fsize * i, fmt) + ", ";
            return (str);
        }

        /// <summary>
        /// Writes count elements of list in format fmt (the format's size each) into a newly
        /// allocated block, with a 0 byte after the last one.
        /// </summary>
        public static IntPtr IntsToFormatData(int[] list, int count, int fmt)
        {
            // Each element is built by StringToFormatData from the int's decimal text, and its
            // first fsize bytes are copied into place before the temporary block is freed. For
            // count 2 and fsize 4, this is a 9-byte block with elements at offsets 0 and 4 and the
            // 0 byte at offset 8.
            int fsize = CYVADOR.HSMS_LIB.get_data_fmt_size(fmt);
            IntPtr p = Marshal.AllocCoTaskMem(count * fsize + 1);
            Marshal.WriteByte(p, count * fsize, 0);
            for (int i = 0; i < count; i++)
            {
                IntPtr one = StringToFormatData(list[i].ToString(), fmt);
                CYVADOR.class_data_lib.copy_memory(p + fsize * i, one, fsize);
                Marshal.FreeCoTaskMem(one);
            }
            return (p);
        }
    }
}
