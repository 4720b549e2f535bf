/*
 * Helpers for fixed-width text fields measured in Shift_JIS bytes. They count bytes, cut or pad
 * text to a byte length, and copy text into byte buffers. Others read fixed-size fields out of a
 * byte buffer while advancing a cursor, with hex and decimal variants built on get_str_from_ch.
 * The remaining helpers pad, trim and strip line comments from plain strings.
 */
using System;
using System.Linq;
using System.Text;

using System.Windows.Forms;
using System.Runtime.InteropServices;



namespace CYVADOR
{
	public class class_str
	{
		public static int get_str_byte_length(IntPtr ptr)
		{
			// A zero pointer or a null read counts as 0 bytes. Otherwise the ANSI text read from
			// native memory is re-encoded as Shift_JIS and measured.
			if ( ptr == IntPtr.Zero ) return 0;

			string str = Marshal.PtrToStringAnsi(ptr);
			if ( str == null ) return 0;

            Encoding sjis = Encoding.GetEncoding("Shift_JIS");
			return sjis.GetByteCount( str );
		}

		/*
            멀티 바이트 문자열에 대한 바이트수 리턴
		*/
        public static int get_str_byte_length(string str)
        {
			// Double-byte characters count as 2, so "AB" gives 2 and two full-width characters
			// give 4.
			if ( str == null ) return 0;

            Encoding sjis = Encoding.GetEncoding("Shift_JIS");
            return sjis.GetByteCount(str);
        }

		/*----------------------------------------------------------
		 *	모자르면 pad '\0' 추가, 넘치면 잘라서
		 *----------------------------------------------------------*/
		public static string adjust_str_byte_length(string str, int len)
		{
			int retlen;

			// A null input becomes a single space, so null with len 3 yields a space followed by
			// two '\0'.
			if ( str == null )
			{
				str = " ";
			}

			retlen = class_str.get_str_byte_length( str );
			// Cuts and pads in Shift_JIS bytes; with double-byte text, e.g. 3 chars of 2 bytes
			// and len 4, 2 chars (4 bytes) remain.
			if ( retlen > len ) {
				// n starts no higher than len because every character takes at least one byte.
				int n = Math.Min( len, str.Length );
				while ( class_str.get_str_byte_length( str.Substring( 0, n ) ) > len ) n--;
				str = str.Substring( 0, n );
				retlen = class_str.get_str_byte_length( str );
			}
			// Each '\0' adds exactly one byte, so "ABC" with len 5 becomes "ABC" plus two '\0'
			// characters.
			if ( retlen < len ) str = str.PadRight( str.Length + ( len - retlen ), '\0');
			return str;
		}

		public static int copy_str_to_byte(string str, byte[] b_buf, int total_sizef)
		{
			int len = class_str.get_str_byte_length( str );
			IntPtr ptr;

			// An empty or null string writes a single 0 at b_buf[0], so b_buf must not be empty.
			// Otherwise len bytes are copied with no terminator after them.
			if ( len == 0 ) {
				b_buf[0] = 0;
				return len;
			}
			ptr = DSH_Malloc.StrToTasmMem ( str, 1045 );
		
			Marshal.Copy( ptr, b_buf, 0, len );

			DSH_Malloc.FreeMemory( ptr );

			return len;
		}

		/*----------------------------------------------------------
		 *	buff 의 start_pos 부터 size 바이트의 문자열
		 *	start_pos 는 size 만큼 이동
		 *----------------------------------------------------------*/
		public static string get_str_from_ch(byte[] buff,
			                        ref int start_pos,
			                        int size,
			                        int total_size
									)
		{
			// An out-of-range read returns "" and leaves start_pos unchanged.
			if ( start_pos + size > total_size ) return "";

			// The byte after the field is briefly set to 0 so the ANSI read stops at the field
			// end, then restored. buff must therefore have an element at start_pos + size.
			byte save_ch = buff[start_pos + size];
			buff[start_pos + size] = 0;

			IntPtr ptr = DSH_Malloc.AllocMem( size + 1, 9420 );
			Marshal.Copy( buff, start_pos, ptr, size + 1 );
			// A 0 byte inside the field ends the string early, but start_pos still advances by
			// size: bytes "0012AB" read at 2 with size 2 give "12" and start_pos 4.
			string str = Marshal.PtrToStringAnsi( ptr );
			DSH_Malloc.FreeMemory( ptr );

			buff[start_pos + size] = save_ch;
			start_pos = start_pos + size;

			return str;
		}

		//	읽은 문자열이 spec_data 와 같으면 spec_data, 다르면 ""
		public static string get_spec_str_from_ch(byte[] buff,
			                        ref int start_pos,
			                        int size,
			                        int total_size,
									string spec_data
									)
		{
			string str;

			str = get_str_from_ch( buff, ref start_pos,size,total_size);

			// start_pos has advanced whether or not the text matches spec_data.
			if ( str == spec_data ) return spec_data;
			return "";
		}
		
		//	16진수값의 문자열
		public static int get_hexdata_from_str(byte[] buff,
			                        ref int start_pos,
			                        int size,
			                        int total_size,
									ref int hexdata
									)
		{
			string str;

			str = get_str_from_ch( buff, ref start_pos,size,total_size);

			if ( str == "" ) return -1;

			// AllowHexSpecifier accepts bare hex digits only, with no 0x prefix and no spaces. For
			// example, "1F" gives 31 and "FFFFFFFF" gives -1; any other character throws.
			hexdata = Int32.Parse(str, System.Globalization.NumberStyles.AllowHexSpecifier); 
			
			return 0;
		}
		
		//	10진수값의 문자열
		public static int get_decimanldata_from_str(byte[] buff,
			                        ref int start_pos,
			                        int size,
			                        int total_size,
									ref int decdata
									)
		{
			string str;

			str = get_str_from_ch( buff, ref start_pos,size,total_size);

			if ( str == "" ) return -1;

			// Default integer parsing allows surrounding spaces and a sign, so " 42" gives 42.
			// Non-digits or overflow throw instead of returning -1.
			decdata = Int32.Parse( str ); 
			
			return 0;
		}
		
		/*----------------------------------------------------------
		 *	문자열 앞뒤의 space character 를 삭제
		 *----------------------------------------------------------*/
		public static string trim_space(string str)
		{
			// Only ' ' is removed; tabs stay. A null str throws.
			return str.Trim( new char[]{' '} );
		}

		public static string RightPad(string str, int n)
		{
			// A string already n long or longer comes back unchanged, never truncated; "ab" with 5
			// gives "ab   ".
			n -= str.Length;
			for ( int i=0;i<n;i++) { str += " "; }
			return str;
		}

		public static string LeftPad(string str, int n)
		{
			n -= str.Length;
			for ( int i=0;i<n;i++) { str = " " + str; }
			return str;
		}
		public static string LeftPad(string str, int n, string ch)
		{
			// ch is prepended once per missing character, so a longer ch overshoots n. "7", 3, "0"
			// gives "007", but "ab" in place of "0" gives "abab7".
			n -= str.Length;
			for ( int i=0;i<n;i++) { str = ch + str; }
			return str;
		}
		
		//	dst memory 는 갱신됨: 외부에서 allocation 할 필요 없음
		//
		public static void copy_string_array(ref string[] dst, string[] src, int asize)
		{
			dst = new string[asize];

			// src must hold at least asize elements. The string references are shared, and asize 0
			// gives an empty array.
			for ( int i=0;i<asize;i++) {
				dst[i] = src[i];
			}
		}

		/*----------------------------------------------------------
		 *	input :	//	Comment 를 포함한 문자열
		 *	output	"//" 앞까지의 문자열
		 *----------------------------------------------------------*/
		public static string cut_comment( string str ) {
			char[] ch = str.ToCharArray();
			int total = ch.Length;
			int i;

			// Only the text before the first "//" is returned: "a=1 // x" gives "a=1 ", and text
			// without "//" comes back as it was.
			for ( i=0; i<total - 1; i++ ) {
				if ( ( ch[i] == '/' )&& ( ch[i+1] == '/' )) {
					ch[i] = (char)0;
					string retstr = new string( ch );
					retstr = retstr.Substring( 0, i );

					return retstr;
				}
			}
			return str;
		}

		/*----------------------------------------------------------
		 *	가장 마지막 word(stream of tab and space character )까지 제거한 문자열 리턴
		 *----------------------------------------------------------*/
		public static string TrimReverse( string str ) {
			char[] ch = str.ToCharArray();
			int total = ch.Length;
			int pos = total;
			int i;

			// Only trailing spaces and tabs are dropped, scanning back to the last other
			// character. For example, "ab \t " gives "ab", and all-blank text gives "".
			for ( i=total - 1; i >= 0; i-- ) {
				if ( ( ch[i] == ' ' )|| ( ch[i] == '\t' )) {
					pos = i;
				}
				else {
					break;
				}
			}
			str =  str.Substring( 0, pos );
			return str;
			
		}
		public static int get_num_value(string str, ref int buf)
		{
			buf = 0;

			// TryParse leaves buf at 0 on failure, so a -1 return always comes with buf 0.
			if ( Int32.TryParse( str, out buf ) ) {
				return 0;
			}
			return -1;

		}
	}
}
