/*
 * Converts values between text and typed unmanaged memory blocks chosen by a DshFmt code, so data
 * can be shown, edited and handed to the native libraries. StringToFormatData, PtrToFormatData and
 * the DataToPtr overloads allocate new blocks with AllocCoTaskMem or StringToCoTaskMemAnsi. The
 * caller owns those blocks and must release them with Marshal.FreeCoTaskMem. CopyPtrToFormatData
 * instead writes into a buffer the caller supplies. ptr_to_string and the DshPtrToFmtDataString
 * overloads read blocks back as text, and DshPtrFmtDataInt builds on the three-argument overload.
 */
using System;
using System.Runtime.InteropServices;

using CYVADOR;

namespace CalvoNor {
	public class DshLib {
		//ポインタの型データから文字列へ
		public static string ptr_to_string(IntPtr ptr, int fmt)
		{
			DshPtrToData data = new DshPtrToData();
			data.ptr_to_value(ptr, fmt);
			string ret = "";
			// The switch reads the field of data that matches fmt; any code not listed leaves the
			// result as the empty string.
			switch (fmt) {
				case (int)DshFmt.FMT_int32:
				case (int)DshFmt.FMT_int:
					ret = data.int_32.ToString();
					break;
				case (int)DshFmt.FMT_int8:
					ret = data.int_8.ToString();
					break;
				case (int)DshFmt.FMT_binary:
					// Binary data is shown as the word true or false rather than as a number.
					if (data.b_bool == true) {
						ret = "true";
					} else {
						ret = "false";
					}
					break;
				case (int)DshFmt.FMT_int16:
					ret = data.int_16.ToString();
					break;
				case (int)DshFmt.FMT_int64:
					ret = data.int_64.ToString();
					break;
				case (int)DshFmt.FMT_float32:
					ret = data.f_32.ToString();
					break;
				case (int)DshFmt.FMT_float64:
					ret = data.f_64.ToString();
					break;
				case (int)DshFmt.FMT_uint16:
					ret = data.uint_16.ToString();
					break;
				case (int)DshFmt.FMT_uint32:
					ret = data.uint_32.ToString();
					break;
				case (int)DshFmt.FMT_uint64:
					ret = data.uint_64.ToString();
					break;
				case (int)DshFmt.FMT_DshStr:
				case (int)DshFmt.FMT_cstr:
					ret = data.s_str;
					break;
				case (int)DshFmt.FMT_uint8:
				case (int)DshFmt.FMT_UInt8:
					ret = data.int_8.ToString();
					break;
			}
			return ret;
		}

		public static void DshFreeMessage (ref DSHMSG mmsg)
		{
			HSMS_LIB.free_DSHMSG(ref mmsg);
		}

		//文字列から型データを得る
		public static IntPtr StringToFormatData (string str, int fmt)
		{
			// A format of 0 is treated as a 32-bit unsigned value.
			if (fmt == 0) {
				fmt = (int)DshFmt.FMT_uint32;
			}
			IntPtr ret = IntPtr.Zero;
			// Blank input for numeric formats parses as zero instead of throwing, while string
			// formats keep the text as given, whitespace included.
			if (fmt != (int)DshFmt.FMT_cstr && fmt != (int)DshFmt.FMT_DshStr && str.Trim() == "") {
				str = "0";
			}
			switch (fmt) {
			case (int)DshFmt.FMT_int8:
			case (int)DshFmt.FMT_binary:
			case (int)DshFmt.FMT_uint8:
			case (int)DshFmt.FMT_UInt8:
				// Convert.ToInt32 throws FormatException on non-numeric text. Only the low byte is
				// stored, so "300" becomes 300 & 0xff = 44 and "-1" becomes 0xff.
				int bi = Convert.ToInt32(str);
				byte[] bbytes = new byte[1];
				bbytes[0] = (byte)(bi & 0xff);
				ret = Marshal.AllocCoTaskMem(1);
				Marshal.Copy(bbytes, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_int16:
			case (int)DshFmt.FMT_uint16:
				int si = Convert.ToInt32(str);
				short[] shorts = new short[1];
				// The low 16 bits are kept, so "40000" is stored as the bit pattern 0x9C40 (short
				// value -25536), which reads back as 40000 under FMT_uint16.
				shorts[0] = (short)(si & 0xffff);
				ret = Marshal.AllocCoTaskMem(2);
				Marshal.Copy(shorts, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_int32:
			case (int)DshFmt.FMT_int:
			case (int)DshFmt.FMT_uint32:
				int[] ints = new int[1];
				ints[0] = Convert.ToInt32(str);
				ret = Marshal.AllocCoTaskMem(4);
				Marshal.Copy(ints, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_int64:
			case (int)DshFmt.FMT_uint64:
				long[] longs = new long[1];
				longs[0] = Convert.ToInt64(str);
				ret = Marshal.AllocCoTaskMem(8);
				Marshal.Copy(longs, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_float32:
				float[] floats = new float[1];
				floats[0] = Convert.ToSingle(str);
				ret = Marshal.AllocCoTaskMem(4);
				Marshal.Copy(floats, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_float64:
				double[] doubles = new double[1];
				doubles[0] = Convert.ToDouble(str);
				ret = Marshal.AllocCoTaskMem(8);
				Marshal.Copy(doubles, 0, ret, 1);
				break;
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
				// Strings become a null-terminated ANSI copy; any format not handled here returns
				// IntPtr.Zero.
				ret = Marshal.StringToCoTaskMemAnsi(str);
				break;
			}
			return ret;
		}

		//型にあわせて型データから整数リテラルを取り出します
		public static int DshPtrFmtDataInt (int fmt, IntPtr ptr)
		{
			switch (fmt) {
			case (int)DshFmt.FMT_int64:
			case (int)DshFmt.FMT_uint64:
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
			case (int)DshFmt.FMT_float32:
			case (int)DshFmt.FMT_float64:
				return  0; //文字列、浮動小数点数や64ビット整数
			}
			// Reads one element through the three-argument overload and parses its text. A null
			// ptr with a non-zero fmt yields "(null)", which Convert.ToInt64 rejects, so ptr must
			// be valid.
			string str = DshPtrToFmtDataString(ptr, fmt, 1);
			// Parsing as 64-bit and then truncating unchecked lets uint32 values above
			// int.MaxValue come back as negative ints, so 4294967295 gives -1.
			return unchecked((int)Convert.ToInt64(str));
		}

		//整数型ならばポインタの型データをsizeの数だけ整数リテラルに変換した文字列にする
		//文字列の時のみfmtはFMT_cstr, FMT_DshStrの場合あり
		//ptr == IntPtr.Zero かつ fmt != 0 ならば、（null) 表記にする（文字列時に使用）
		//ptr NULL かつ fmt == 0 ならばsizeを返す
		public static string DshPtrToFmtDataString (IntPtr ptr, int fmt, int size)
		{
			// The null checks come first so the format switch never reads through IntPtr.Zero.
			if (fmt != 0 && ptr == IntPtr.Zero) {
				return "(null)";  //文字列
			}
			if (fmt == 0 && ptr == IntPtr.Zero) {
				return size.ToString();
			}
			// With size 0 only FMT_cstr goes on to be read; every other format gives "".
			if (fmt != (int)DshFmt.FMT_cstr && size == 0) {
				return "";
			}
			string ret;
			switch (fmt) {
			case (int)DshFmt.FMT_int:
				int[] lints = new int[2];
				Marshal.Copy(ptr, lints, 0, 1);
				ret = lints[0].ToString();
				break;
			case (int)DshFmt.FMT_binary:
			case (int)DshFmt.FMT_int8:
			case (int)DshFmt.FMT_uint8:
			case (int)DshFmt.FMT_UInt8:
				// Although size elements are copied, only the first becomes text. bytes[0] is a
				// byte, so an int8 value of -1 reads as "255".
				byte[] bytes = new byte[size];
				Marshal.Copy(ptr, bytes, 0, size);
				ret = bytes[0].ToString();
				break;
			case (int)DshFmt.FMT_int16:
			case (int)DshFmt.FMT_uint16:
				short[] shorts = new short[size];
				Marshal.Copy(ptr, shorts, 0, size);
				// The unchecked cast keeps the same bits, so 0xFFFF shows as "65535" for
				// FMT_uint16 and "-1" for FMT_int16; the 32- and 64-bit cases below work the same
				// way.
				ret = (fmt == (int)DshFmt.FMT_uint16) ? unchecked((ushort)shorts[0]).ToString() : shorts[0].ToString();
				break;
			case (int)DshFmt.FMT_int32:
			case (int)DshFmt.FMT_uint32:
				int[] ints = new int[size];
				Marshal.Copy(ptr, ints, 0, size);
				ret = (fmt == (int)DshFmt.FMT_uint32) ? unchecked((uint)ints[0]).ToString() : ints[0].ToString();
				break;
			case (int)DshFmt.FMT_int64:
			case (int)DshFmt.FMT_uint64:
				long[] longs = new long[size];
				Marshal.Copy(ptr, longs, 0, size);
				ret = (fmt == (int)DshFmt.FMT_uint64) ? unchecked((ulong)longs[0]).ToString() : longs[0].ToString();
				break;
			case (int)DshFmt.FMT_float32:
				float[] floats = new float[size];
				Marshal.Copy(ptr, floats, 0, size);
				ret = floats[0].ToString();
				break;
			case (int)DshFmt.FMT_float64:
				double[] doubles = new double[size];
				Marshal.Copy(ptr, doubles, 0, size);
				ret = doubles[0].ToString();
				break;
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
				ret = Marshal.PtrToStringAnsi(ptr);
				break;
			// Unlisted formats, including 0 with a non-null pointer, give "0".
			default:
				return "0";
			}
			return ret;
		}

		//型にあわせて型データから文字列リテラルを取り出します
		public static string DshPtrToFmtDataString (int fmt, IntPtr ptr)
		{
			// Only string formats are read; every other format gives the empty string whatever ptr
			// holds.
			switch (fmt) {
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
				return Marshal.PtrToStringAnsi(ptr);
			default:
				return "";
			}
		}

		public static string RightPad (string str, int n)
		{
		    // n becomes the number of spaces still needed, and a string already n or more
		    // characters long stays unchanged. For example, RightPad("ab", 5) gives "ab   ".
		    n -= str.Length;
		    for(int i=0; i<n; ++i) {
				str += " ";
			}
		    return str;
		}

		public static string LeftPad (string str, int n)
		{
		    // Uses the same count as RightPad but puts the spaces in front, so LeftPad("ab", 5)
		    // gives "   ab".
		    n -= str.Length;
		    for(int i=0; i<n; ++i) {
				str = " " + str;
			}
		    return str;
		}

		//型にあわせて型データをポインタで指定した領域に確保・コピーし、型データのポインタを返す
		//size 配列に使われます
		public static IntPtr PtrToFormatData (IntPtr ptr, int fmt, int size)
		{
			// Returns a fresh copy of size elements; a null source gives IntPtr.Zero without
			// allocating.
			IntPtr ret = IntPtr.Zero;
			if (ptr == IntPtr.Zero) {
				return ret;
			}
			switch (fmt) {
			case (int)DshFmt.FMT_binary:
			case (int)DshFmt.FMT_int8:
			case (int)DshFmt.FMT_uint8:
			case (int)DshFmt.FMT_UInt8:
				ret = Marshal.AllocCoTaskMem(size);
				byte[] bytes = new byte[size];
				Marshal.Copy(ptr, bytes, 0, size);
				Marshal.Copy(bytes, 0, ret, size);
				break;
			case (int)DshFmt.FMT_int16:
			case (int)DshFmt.FMT_uint16:
				ret = Marshal.AllocCoTaskMem(2*size);
				short[] shorts = new short[size];
				Marshal.Copy(ptr, shorts, 0, size);
				Marshal.Copy(shorts, 0, ret, size);
				break;
			case (int)DshFmt.FMT_int32:
			case (int)DshFmt.FMT_int:
			case (int)DshFmt.FMT_uint32:
			case (int)DshFmt.FMT_float32:
				// float32 shares the int path and float64 the long path because only bits are
				// copied, not numeric values.
				ret = Marshal.AllocCoTaskMem(4*size);
				// For FMT_int only one element is copied into the block sized for size elements.
				if (fmt == (int)DshFmt.FMT_int) {
					size = 1;
				}
				int[] ints = new int[size];
				Marshal.Copy(ptr, ints, 0, size);
				Marshal.Copy(ints, 0, ret, size);
				break;
			case (int)DshFmt.FMT_int64:
			case (int)DshFmt.FMT_float64:
			case (int)DshFmt.FMT_uint64:
				ret = Marshal.AllocCoTaskMem(8*size);
				long[] longs = new long[size];
				Marshal.Copy(ptr, longs, 0, size);
				Marshal.Copy(longs, 0, ret, size);
				break;
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
				// Strings are copied up to their terminator, so size is not used here.
				ret = Marshal.StringToCoTaskMemAnsi(
					  Marshal.PtrToStringAnsi(ptr));
				break;
			}
			return ret;
		}

		public static int CopyPtrToFormatData (IntPtr sptr, IntPtr dptr, int fmt, int size)
		{
			// Returns 0 both after a copy and when nothing is copied (format 0 or null source);
			// only an unknown format gives -1.
			if (fmt == 0) {
				return 0;
			}
			if (sptr == IntPtr.Zero) {
				return 0;
			}
			switch (fmt) {
			case (int)DshFmt.FMT_binary:
			case (int)DshFmt.FMT_int8:
			case (int)DshFmt.FMT_uint8:
			case (int)DshFmt.FMT_UInt8:
				// dptr must already hold size elements of the format's width, because nothing is
				// allocated here.
				byte[] bytes = new byte[size];
				Marshal.Copy(sptr, bytes, 0, size);
				Marshal.Copy(bytes, 0, dptr, size);
				break;
			case (int)DshFmt.FMT_int16:
			case (int)DshFmt.FMT_uint16:
				short[] shorts = new short[size];
				Marshal.Copy(sptr, shorts, 0, size);
				Marshal.Copy(shorts, 0, dptr, size);
				break;
			case (int)DshFmt.FMT_int32:
			case (int)DshFmt.FMT_uint32:
			case (int)DshFmt.FMT_float32:
				int[] ints = new int[size];
				Marshal.Copy(sptr, ints, 0, size);
				Marshal.Copy(ints, 0, dptr, size);
				break;
			case (int)DshFmt.FMT_int64:
			case (int)DshFmt.FMT_float64:
			case (int)DshFmt.FMT_uint64:
				long[] longs = new long[size];
				Marshal.Copy(sptr, longs, 0, size);
				Marshal.Copy(longs, 0, dptr, size);
				break;
			case (int)DshFmt.FMT_cstr:
			case (int)DshFmt.FMT_DshStr:
				// For strings, size counts characters without the terminator, so size+1 bytes are
				// copied to carry it.
				byte[] cbytes = new byte[size+1];
				Marshal.Copy(sptr, cbytes, 0, size+1);
				Marshal.Copy(cbytes, 0, dptr, size+1);
				break;
			default:
				return -1;
			}
			return 0;
		}

		//数値をポインタの型データに変換する
		//Marshal.FreeCoTaskMem(ptr)で開放のこと

		public static IntPtr DataToPtr (byte val)
		{
			// Each overload allocates exactly its parameter's width: 1, 2, 4, 8, 4 and 8 bytes for
			// byte, short, int, long, float and double.
			IntPtr ret;
			byte[] bytes = new byte[1];
			bytes[0] = val;
			ret = Marshal.AllocCoTaskMem(1);
			Marshal.Copy(bytes, 0, ret, 1);
			return ret;
		}
		public static IntPtr DataToPtr (short val)
		{
			IntPtr ret;
			short[] shorts = new short[1];
			shorts[0] = val;
			ret = Marshal.AllocCoTaskMem(2);
			Marshal.Copy(shorts, 0, ret, 1);
			return ret;
		}
		public static IntPtr DataToPtr (int val)
		{
			IntPtr ret;
			int[] ints = new int[1];
			ints[0] = val;
			ret = Marshal.AllocCoTaskMem(4);
			Marshal.Copy(ints, 0, ret, 1);
			return ret;
		}
		public static IntPtr DataToPtr (long val)
		{
			IntPtr ret;
			long[] longs = new long[1];
			longs[0] = val;
			ret = Marshal.AllocCoTaskMem(8);
			Marshal.Copy(longs, 0, ret, 1);
			return ret;
		}
		public static IntPtr DataToPtr (float val)
		{
			IntPtr ret;
			float[] floats = new float[1];
			floats[0] = val;
			ret = Marshal.AllocCoTaskMem(4);
			Marshal.Copy(floats, 0, ret, 1);
			return ret;
		}
		public static IntPtr DataToPtr (double val)
		{
			IntPtr ret;
			double[] doubles = new double[1];
			doubles[0] = val;
			ret = Marshal.AllocCoTaskMem(8);
			Marshal.Copy(doubles, 0, ret, 1);
			return ret;
		}

		//値チェック(整数のみ）　error: -1
		public static int num_format_check (int fmt, int len)
		{
			// A format passes when its width fits within len bytes. len 1 accepts the 8-bit
			// formats, and 2, 4 and 8 each add the next wider integer formats. For example,
			// FMT_int16 gives -1 with len 1 and 0 with len 4. Other lengths, and float or string
			// formats, stay -1.
			int ret = -1;
			switch (len) {
			case 1:
				switch (fmt) {
				case (int)DshFmt.FMT_int8:
				case (int)DshFmt.FMT_uint8:
				case (int)DshFmt.FMT_UInt8:
					ret = 0;
					break;
				}
				break;
			case 2:
				switch (fmt) {
				case (int)DshFmt.FMT_int8:
				case (int)DshFmt.FMT_uint8:
				case (int)DshFmt.FMT_UInt8:
				case (int)DshFmt.FMT_int16:
				case (int)DshFmt.FMT_uint16:
					ret = 0;
					break;
				}
				break;
			case 4:
				switch (fmt) {
				case (int)DshFmt.FMT_int8:
				case (int)DshFmt.FMT_uint8:
				case (int)DshFmt.FMT_UInt8:
				case (int)DshFmt.FMT_int16:
				case (int)DshFmt.FMT_uint16:
				case (int)DshFmt.FMT_int32:
				case (int)DshFmt.FMT_uint32:
					ret = 0;
					break;
				}
				break;
			case 8:
				switch (fmt) {
				case (int)DshFmt.FMT_int8:
				case (int)DshFmt.FMT_uint8:
				case (int)DshFmt.FMT_UInt8:
				case (int)DshFmt.FMT_int16:
				case (int)DshFmt.FMT_uint16:
				case (int)DshFmt.FMT_int32:
				case (int)DshFmt.FMT_uint32:
				case (int)DshFmt.FMT_int64:
				case (int)DshFmt.FMT_uint64:
					ret = 0;
					break;
				}
				break;
			}
			return ret;
		}

		public static void StartPerformanceTimer (int index)
		{
		}
		public static float StopPerformanceTimer (int index)
		{
			return 0;
		}
		//音だし
		public static void Beep (int a, int b)
		{
			dsh_lib.DshBeep(a, b);
		}
		public static void BeepAccept ()
		{
		}
	}
}
