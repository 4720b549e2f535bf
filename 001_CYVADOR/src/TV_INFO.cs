/*
 * Holds records for equipment constants, status variables and data variables whose value, min,
 * max, nominal and limit bounds live in unmanaged buffers. Those buffers are allocated through
 * class_data_lib and released with DSH_Malloc.FreeMemory. TV_INFO's typed set_value and get_value
 * overloads check the format code before touching its value buffer, and its array and positional
 * overloads hand off to class_V_ope. The copy methods call clear on the destination before filling
 * it, so its old buffers are freed first. The list types grow by one slot per add through
 * Array.Resize. Dispose runs clear once, guarded by a disposed flag, and several types call
 * Dispose from their finalizers.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;


	namespace CYVADOR
	{
		/// <summary>
		/// Owns seven unmanaged buffers (value, min, max, nominal, last_value, old_min, old_max)
		/// plus the lower and upper bounds inside limit. clear frees all of them, and Dispose or
		/// the finalizer calls clear once.
		/// </summary>
		public class TV_INFO : IDisposable        // Variable information (ECID, SVID, DVID)
        {
            // Categ values
            public const int CATEG_EC = 0;
            /// <summary>
            /// set_v_change_flag switches on these three codes to choose whether class_EC, class_SV
            /// or class_DV gets its v_change flag.
            /// </summary>
            public const int CATEG_SV = 1;
            public const int CATEG_DV = 2;

            /// <summary>
            /// The static copy copies flag, but the instance copy(TV_INFO) does not. A record built
            /// with new TV_INFO(id) therefore keeps flag at 0.
            /// </summary>
            public int flag;        // FLAG_XXXXXXXX,......
            /// <summary>
            /// Both copy methods copy this field. set_value(IntPtr) does not read it; it looks up
            /// its own category through class_V.get_v_categ.
            /// </summary>
            public int categ;     // CATEG_XXXXXXX
			/// <summary>
			/// Only the (id, x) constructor sets this, and neither copy method carries it over.
			/// </summary>
			public int index;	// 어레이인 경우 Reindex	
            public UInt32 vid;		// VID value
			public String name;		// NAME
			public int format;		// FORMAT
			/// <summary>
			/// Element count used to size buffer copies and to bound positional reads. For FMT_A it
			/// becomes the string byte length from class_str.get_str_byte_length rather than a
			/// fixed count.
			/// </summary>
			public int asize;			// DATA Size
			public int min_asize;     // MIN Size : Vector-Variable인경우  
			public int max_asize;     // MAX Size : Vector-Variable인경우
            /// <summary>
            /// Format-typed unmanaged buffer. Every scalar set_value frees it and replaces the
            /// pointer, and it is IntPtr.Zero when nothing is stored.
            /// </summary>
            public IntPtr value;		// VALUE (data)
			public IntPtr min;		// MIN (data)
			public IntPtr max;		// MAX (data)
			/// <summary>
			/// For FMT_A the instance copy takes asize from the byte length of the string in
			/// nominal, and then uses that size for all four buffer copies.
			/// </summary>
			public IntPtr nominal;	// NORMAL (data)
			public String units;
            /// <summary>
            /// Both copy methods fill this and link_vname_list only when the format is FMT_L. clear
            /// resets both to empty arrays rather than null.
            /// </summary>
            public UInt32[] link_vid_list;      // For EC only, 관련 SVID 리스트
            public String[] link_vname_list;    // For EC only, 관련 SVID 이름 리스트
			/// <summary>
			/// Length given to both link arrays when they are copied. Only the first link_v_count
			/// slots are filled, so any slots past the count stay 0 or null.
			/// </summary>
			public int	link_v_size;	// list 할당된 size
            public int link_v_count;     // 실제 카운트
			/// <summary>
			/// Both copy methods rebuild this and ce_name_list with exactly ce_count entries, or
			/// set them to null when the count is 0.
			/// </summary>
			public UInt32[] ceid_list;		// 관련 CEID 리스트
			public String[] ce_name_list;	// 관련 CEID 이름 리스트
			public int ce_count;			// 실제 카운트
			public int count;				// Input TVAL Count	( SV0 or ECID0 에만 생성 ) - TVAL에서 Update
			/// <summary>
			/// clear frees this buffer and old_min and old_max, but neither copy method fills them.
			/// </summary>
			public IntPtr last_value;		// Old value (backup)
			/// <summary>
			/// Each limitid_list entry holds one-element lowerdb and upperdb buffers in the
			/// variable's format. clear frees those buffers and drops the list but keeps this
			/// object.
			/// </summary>
			public TLIMIT_INFO limit;		// 연관된 Limit 정보
			public String[] capt;			// Captured 데이터, SV or DV만 해당(?) - TVAL에서 Update
			public IntPtr old_min;			// Old min (backup)
			public IntPtr old_max;			// Old max (backup)
			public class_DateTime tstamp;	// Last update PM time
			/// <summary>
			/// Set to true only by the id constructor when the lookup succeeds and by the static
			/// copy on success.
			/// </summary>
			public bool valid;				// Valid flag
			private bool disposed;

            /// <summary>
            /// Leaves every pointer at IntPtr.Zero and every array null, so clear and Dispose have
            /// nothing to free.
            /// </summary>
            public TV_INFO()        // 아무~~ 생성자
            {

            }

            // Get VINFO from V_INFO :: Usage : new TV_INFO( vid );
            public TV_INFO(UInt32 id)
            {
                vid = id;
                // Looks the id up in the class_V table. On a miss only vid is set and valid stays
                // false.
                TV_INFO dp = class_V.get_TV_INFO(id);
                if (dp != null)
                {
                    // copy calls clear first and then overwrites vid with the vid of the record it
                    // found.
                    copy(dp);   // dp의 모든 정보를 복사 한다.
                    valid = true;
                }
            }


			/// <summary>
			/// Makes no table lookup, so format, sizes and buffers stay empty and valid stays false
			/// until a copy fills them.
			/// </summary>
			public TV_INFO(UInt32 id, int x) {
                vid = id;
                index = x;
				disposed = false;
			}

            // destructor
			~TV_INFO()
			{
				// The disposed check keeps the finalizer from clearing again after an explicit
				// Dispose.
				if (disposed == false)
					Dispose();
			}

            // Disposing
			public void Dispose()
			{
				if (disposed == false)
				{
					clear();
					disposed = true;
					// Once the buffers are freed the finalizer has nothing left to do, so it is
					// removed from the finalization queue.
					GC.SuppressFinalize(this);
				}
			}

            // Clearing all
			public void clear()
			{
				// Each buffer is freed only when non-zero and then zeroed. A second clear, or a
				// Dispose after clear, therefore frees nothing twice.
				if (value != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(value);
					value = IntPtr.Zero;
				}
				if (nominal != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(nominal);
					nominal = IntPtr.Zero;
				}
				if (min != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(min);
					min = IntPtr.Zero;
				}
				if (max != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(max);
					max = IntPtr.Zero;
				}
				if (last_value != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(last_value);
					last_value = IntPtr.Zero;
				}
				if (old_min != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(old_min);
					old_min = IntPtr.Zero;
				}
				if (old_max != IntPtr.Zero)
				{
					DSH_Malloc.FreeMemory(old_max);
					old_max = IntPtr.Zero;
				}

				// The link arrays are replaced with empty arrays, so code that reads their Length
				// sees 0 instead of hitting null.
				link_v_size = link_v_count = 0;
				link_vid_list = new UInt32[0];
				link_vname_list = new String[0];

				// Frees the bounds for the first limitid_count entries, then nulls the list so a
				// later clear skips this loop.
				if (limit != null && limit.limitid_list != null)
				{
					for (int i = 0; i < limit.limitid_count; i++)
					{
						if (limit.limitid_list[i].lowerdb != IntPtr.Zero) {
							DSH_Malloc.FreeMemory(limit.limitid_list[i].lowerdb);
							limit.limitid_list[i].lowerdb = IntPtr.Zero;
						}
						if (limit.limitid_list[i].upperdb != IntPtr.Zero) {
							DSH_Malloc.FreeMemory(limit.limitid_list[i].upperdb);
							limit.limitid_list[i].upperdb = IntPtr.Zero;
						}
					}
					limit.limitid_list = null;
				}
				// ce_count and the CEID arrays are not reset here. A copy replaces them.
				asize = min_asize = max_asize = 0;
			}

            // Setting all :: V_ID, categ는 그대로 입력되어 있음. This value should be index=0 Variable
            public int set_value(IntPtr val)
            {
                int retval = 0;
                int categ = class_V.get_v_categ(this.vid);
                int size;
                int chkVar;
                // Takes the class_V mutex. Both exits, the early return on a failed range check
                // and the normal end, release it before returning.
                class_V.get_mutex();

                size = asize;

                // For a string the element count is the byte length of the ANSI string read at
                // val, not the stored asize. Storing a longer or shorter string therefore changes
                // asize.
                if (format == HSMS_LIB.FMT_A)
                {
                    string v = Marshal.PtrToStringAnsi(val);
                    size = class_str.get_str_byte_length(v);
                }
                else
                {
                    size = asize;
                }

                // Checks size elements at val against the min and max buffers; a negative result
                // means the check failed.
                retval = class_data_lib.prilavel_check_min_max(format, val, min, max, size);

                if (retval < 0)
                {
                    EngAPI.OutLog(" !!! VID=" + this.vid.ToString() + " name = " + this.name + " max, min error ");
                    // The early -1 happens only when class_vconf reports a busy flag of 0. When it
                    // is nonzero, the value is still stored and the negative check result is
                    // returned.
                    chkVar = class_vconf.get_vconf_busy_flag();
                    if (chkVar == 0)
                    {
                        class_V.rls_mutex();
                        return -1;
                    }
                }

				// Both branches store a fresh buffer from PtrToFormatData and set asize to size.
				// The else branch frees the old buffer first.
				if (value == IntPtr.Zero)
				{
					value = class_data_lib.PtrToFormatData(val, format, size, 5566);
					asize = size;
				}
				else
				{
					DSH_Malloc.FreeMemory(value);
				
					int nele = 0;
					nele = HSMS_LIB.get_data_fmt_size(format);
					value = class_data_lib.PtrToFormatData(val, format, size, 5567);
					asize = size;
				}
				// The mutex is released before returning, whether or not the range check passed.
				class_V.rls_mutex();

                return retval;
            }

            /// <summary>
            /// Accepts only FMT_A or FMT_J and returns -1 for any other format without touching
            /// value. This path takes no mutex, runs no min/max check and leaves asize as it was.
            /// </summary>
            public int set_value(String val)
            {
                if (this.format != HSMS_LIB.FMT_A && this.format != HSMS_LIB.FMT_J)
                    return -1;

				// The old buffer is freed before set_value_to_ptr, which receives value by ref and
				// stores the replacement in this record.
				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            /// <summary>
            /// The scalar setters from here on follow one pattern: return -1 if format is not the
            /// matching code, otherwise free the current buffer and let set_value_to_ptr store the
            /// new one.
            /// </summary>
            public int set_value(bool val)
            {
                if (this.format != HSMS_LIB.FMT_BOOL)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }


            /// <summary>
            /// A byte is accepted for both FMT_B and FMT_U1.
            /// </summary>
            public int set_value(byte val)
            {
                if (this.format != HSMS_LIB.FMT_B && this.format != HSMS_LIB.FMT_U1)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(SByte val)
            {
                if (this.format != HSMS_LIB.FMT_I1)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(Int16 val)
            {
                if (this.format != HSMS_LIB.FMT_I2)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(UInt16 val)
            {
                if (this.format != HSMS_LIB.FMT_U2)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(Int32 val)
            {
                if (this.format != HSMS_LIB.FMT_I4)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }
            public int set_value(UInt32 val)
            {
                if (this.format != HSMS_LIB.FMT_U4)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(Int64 val)
            {
                if (this.format != HSMS_LIB.FMT_I8)
                    return -1;

                if (value != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(value);
                }

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(UInt64 val)
            {
                if (this.format != HSMS_LIB.FMT_U8)
                    return -1;

                if (value != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(value);
                }

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(Single val)
            {
                if (this.format != HSMS_LIB.FMT_F4)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            public int set_value(Double val)
            {
                if (this.format != HSMS_LIB.FMT_F8)
                    return -1;

				if (value != IntPtr.Zero) {
					DSH_Malloc.FreeMemory(value);
				}

                return class_data_lib.set_value_to_ptr(ref value, val);
            }

            /// <summary>
            /// The array setters pass size to class_V_ope as the element count, together with this
            /// record.
            /// </summary>
            public int set_value(IntPtr value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(bool[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(byte[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(SByte[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(Int16[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(UInt16[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(Int32[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(UInt32[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(Int64[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(UInt64[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(Single[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }
            public int set_value(Double[] value, int size)
            {
                return class_V_ope.set_value(this, value, size);
            }

            // ValueList Arrary에 데이터 쓰기
            public int set_value(int pos, IntPtr value)
            {
                return class_V_ope.set_value(this, pos, value);
            }
            public int set_value(bool value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(byte value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(SByte value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(Int16 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(UInt16 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(Int32 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(UInt32 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(Int64 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(UInt64 value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(Single value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }
            public int set_value(Double value, int pos)
            {
                return class_V_ope.set_value(this, value, pos);
            }

            // Getting all
            public int get_value(ref string value)
            {
                // The scalar getters return -1 on a format mismatch. Otherwise they read
                // this.value through get_ptr_to_value and return its result.
                if (this.format != HSMS_LIB.FMT_A && this.format != HSMS_LIB.FMT_J)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Boolean value)
            {
                if (this.format != HSMS_LIB.FMT_BOOL)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            /// <summary>
            /// Like the byte setter, this getter accepts both FMT_U1 and FMT_B.
            /// </summary>
            public int get_value(ref Byte value)
            {
                if (this.format != HSMS_LIB.FMT_U1 && this.format != HSMS_LIB.FMT_B)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref SByte value)
            {
                if (this.format != HSMS_LIB.FMT_I1)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Int16 value)
            {
                if (this.format != HSMS_LIB.FMT_I2)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref UInt16 value)
            {
                if (this.format != HSMS_LIB.FMT_U2)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Int32 value)
            {
                if (this.format != HSMS_LIB.FMT_I4)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }
            public int get_value(ref UInt32 value)
            {
                if (this.format != HSMS_LIB.FMT_U4)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Int64 value)
            {
                if (this.format != HSMS_LIB.FMT_I8)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref UInt64 value)
            {
                if (this.format != HSMS_LIB.FMT_U8)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Single value)
            {
                if (this.format != HSMS_LIB.FMT_F4)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            public int get_value(ref Double value)
            {
                if (this.format != HSMS_LIB.FMT_F8)
                    return -1;

                return class_data_lib.get_ptr_to_value(this.value, ref value);
            }

            /// <summary>
            /// The array getters pass size to class_V_ope as the number of elements to read into
            /// the caller's array.
            /// </summary>
            public int get_value(IntPtr value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }

            public int get_value(bool[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(byte[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(SByte[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(Int16[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(UInt16[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(Int32[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(UInt32[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(Int64[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(UInt64[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(Single[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }
            public int get_value(Double[] value, int size)
            {
                return class_V_ope.get_value(this, value, size);
            }

            // ValueList Arrary에 데이타 읽기
            public int get_value(int pos, IntPtr value)
            {
                // One element at pos; class_V_ope.get_value(this, value, pos) would take pos as
                // the element count and read from the start.
                if ((value == IntPtr.Zero) || (class_V.check_num_format(this.format) < 0)) return -1;
                // -1 comes first for a null destination or a format check_num_format rejects.
                // After that, pos must lie in [0, asize), otherwise -3.
                if ((pos < 0) || (pos >= this.asize)) return -3;
                int fsize = HSMS_LIB.get_data_fmt_size(this.format);
                // Copies one element at byte offset fsize * pos. For example, with fsize 4 and pos
                // 2 it copies bytes 8 to 11 of the value buffer.
                class_data_lib.copy_memory(value, this.value + (fsize * pos), fsize);
                return 0;
            }
            /// <summary>
            /// The typed positional getters hand the ref target and pos to class_V_ope, which
            /// chooses the overload by the target's type.
            /// </summary>
            public int get_value(ref bool value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref byte value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref SByte value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref Int16 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref UInt16 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref Int32 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref UInt32 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref Int64 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref UInt64 value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref Single value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }
            public int get_value(ref Double value, int pos)
            {
                return class_V_ope.get_value(this, ref value, pos);
            }

            // Setting change flag from categ
            private void set_v_change_flag(int categ, int flag)
            {
                // A categ other than the three CATEG codes changes no flag.
                switch (categ)
                {
                    case CATEG_EC:
                        class_EC.v_change = flag;
                        break;
                    case CATEG_SV:
                        class_SV.v_change = flag;
                        break;
                    case CATEG_DV:
                        class_DV.v_change = flag;
                        break;
                }
            }

            /// <summary>
            /// Returns 0, meaning pass, when val, min or max is missing. Otherwise it checks
            /// exactly one element, even for an array variable.
            /// </summary>
            public int check_value(IntPtr val)
            {
                int retval = 0;

                if (val == IntPtr.Zero || min == IntPtr.Zero || max == IntPtr.Zero) return retval;

                retval = class_data_lib.prilavel_check_min_max(format, val, min, max, 1);
                return retval;
            }

            // Source info 복사

            public int copy(TV_INFO src_info)
            {
                // Returns -1 for a null source and leaves this record untouched. Unlike the static
                // copy it runs no min/max check and does not set flag or valid.
                if (src_info == null)
                    return -1;

                // Frees this record's own buffers before they are refilled, so the old allocations
                // are not lost.
                clear();
                this.vid = src_info.vid;
                this.categ = src_info.categ;
                this.name = src_info.name;
                this.format = src_info.format;
                this.asize = src_info.asize;
                this.max_asize = src_info.max_asize;
                this.min_asize = src_info.min_asize;
                this.units = src_info.units;

                if (src_info.format == HSMS_LIB.FMT_A && src_info.nominal != IntPtr.Zero)
                {
                    string v = Marshal.PtrToStringAnsi(src_info.nominal);
                    this.asize = class_str.get_str_byte_length(v);
                }

                // The value copy and the three below use this.asize, which for FMT_A may differ
                // from the source's asize.
                class_data_lib.CopyPtrToFormatData(ref this.value, src_info.value, src_info.format, this.asize);

                class_data_lib.CopyPtrToFormatData(ref this.nominal, src_info.nominal, src_info.format, this.asize);
                class_data_lib.CopyPtrToFormatData(ref this.min, src_info.min, src_info.format, this.asize);
                class_data_lib.CopyPtrToFormatData(ref this.max, src_info.max, src_info.format, this.asize);

                // Link lists are copied only for FMT_L with at least one entry. The arrays get
                // link_v_size slots, of which the first link_v_count are filled.
                if (src_info.format == HSMS_LIB.FMT_L && src_info.link_v_count > 0)
                {
                    this.link_v_size = src_info.link_v_size;
                    this.link_v_count = src_info.link_v_count;
                    this.link_vid_list = new UInt32[this.link_v_size];
                    this.link_vname_list = new String[this.link_v_size];
                    for (int i = 0; i < this.link_v_count; i++)
                    {
                        this.link_vid_list[i] = src_info.link_vid_list[i];
                        this.link_vname_list[i] = src_info.link_vname_list[i];
                    }
                }

                if (src_info.limit != null)
                {
                    if (src_info.limit.limitid_list != null)
                    {
                        int i_size = src_info.limit.limitid_count;
                        if (i_size > 0)
                        {
                            // A new TLIMIT_INFO is built, and each bound is copied as a single
                            // element in the source format.
                            this.limit = new TLIMIT_INFO(src_info.vid);
                            this.limit.limitid_count = i_size;
                            int i = 0;

                            this.limit.limitid_list = new TLIMIT_ID_INFO[i_size];

                            for (i = 0; i < i_size; i++)
                            {
                                this.limit.limitid_list[i] = new TLIMIT_ID_INFO();
                                this.limit.limitid_list[i].limit_id = src_info.limit.limitid_list[i].limit_id;
                                class_data_lib.CopyPtrToFormatData(ref this.limit.limitid_list[i].lowerdb, src_info.limit.limitid_list[i].lowerdb, src_info.format, 1);
                                class_data_lib.CopyPtrToFormatData(ref this.limit.limitid_list[i].upperdb, src_info.limit.limitid_list[i].upperdb, src_info.format, 1);
                            }
                        }
                    }
                }

                // The CEID and name arrays are rebuilt with exactly ce_count entries, or set to
                // null when there are none.
                this.ce_count = src_info.ce_count;
                this.ceid_list = null;
                this.ce_name_list = null;
                if (src_info.ce_count > 0)
                {
                    this.ceid_list = new UInt32[src_info.ce_count];
                    this.ce_name_list = new String[src_info.ce_count];
                    for (int i = 0; i < src_info.ce_count; i++)
                    {
                        this.ceid_list[i] = src_info.ceid_list[i];
                        this.ce_name_list[i] = src_info.ce_name_list[i];
                    }
                }
                return 0;
            }


            /// <summary>
            /// Checks the source value against the source's own min and max first. A failure
            /// returns -1 only when the class_vconf busy flag is 0; otherwise the copy goes ahead.
            /// </summary>
            public static int copy(ref TV_INFO dst_info, TV_INFO src_info)
            {
				if (dst_info == null || src_info == null)
					return -1;

                int ret = class_V_ope.check_val_min_max(src_info, src_info.value);

                if (ret < 0)
                {
                    EngAPI.OutLog(" !!! VID=" + src_info.vid.ToString() + " name = " + src_info.name + " max, min error ");
                    int chkVar = class_vconf.get_vconf_busy_flag();
                    if (chkVar == 0)
                        return -1;
                }
				// The self test comes after the range check, so a self copy is still validated. It
				// also comes before dst_info.clear(), which would free the very buffers being
				// copied when both references are the same object.
				if (dst_info == src_info) return 0;	// a table entry set with itself (S2F15) keeps its value

				dst_info.clear();
				dst_info.vid = src_info.vid;
				dst_info.categ = src_info.categ;
				dst_info.name = src_info.name;
				dst_info.format = src_info.format;
				// Takes asize straight from the source. Unlike the instance copy, it makes no
				// FMT_A adjustment from the nominal string.
				dst_info.asize = src_info.asize;
				dst_info.max_asize = src_info.max_asize;
				dst_info.min_asize = src_info.min_asize;
				dst_info.units = src_info.units;
				dst_info.flag = src_info.flag;	// 削除フラグ

				// Uses the _B variant of the buffer copy for value, nominal, min and max. The
				// limit bounds below use the plain variant.
				class_data_lib.CopyPtrToFormatData_B(ref dst_info.value, src_info.value, src_info.format, dst_info.asize);

				class_data_lib.CopyPtrToFormatData_B(ref dst_info.nominal, src_info.nominal, src_info.format, dst_info.asize);
                class_data_lib.CopyPtrToFormatData_B(ref dst_info.min, src_info.min, src_info.format, dst_info.asize);
                class_data_lib.CopyPtrToFormatData_B(ref dst_info.max, src_info.max, src_info.format, dst_info.asize);

				// The test here is link_v_size > 0, whereas the instance copy tests link_v_count >
				// 0. Only the first link_v_count entries are copied either way.
				if (src_info.format == HSMS_LIB.FMT_L && src_info.link_v_size > 0)
				{
					dst_info.link_v_size = src_info.link_v_size;
					dst_info.link_v_count = src_info.link_v_count;
					dst_info.link_vid_list = new UInt32[dst_info.link_v_size];
					dst_info.link_vname_list = new String[dst_info.link_v_size];
					for (int i = 0; i < dst_info.link_v_count; i++)
					{
						dst_info.link_vid_list[i] = src_info.link_vid_list[i];
						dst_info.link_vname_list[i] = src_info.link_vname_list[i];
					}					
				}

				if (src_info.limit != null)
				{
					if (src_info.limit.limitid_list != null)
					{
						int i_size = src_info.limit.limitid_count;
						if (i_size > 0)
						{
							dst_info.limit = new TLIMIT_INFO(src_info.vid);
							dst_info.limit.limitid_count = i_size;

							dst_info.limit.limitid_list = new TLIMIT_ID_INFO[i_size];

							for (int i = 0; i < i_size; i++)
							{
								dst_info.limit.limitid_list[i] = new TLIMIT_ID_INFO();
								dst_info.limit.limitid_list[i].limit_id = src_info.limit.limitid_list[i].limit_id;
								class_data_lib.CopyPtrToFormatData(ref dst_info.limit.limitid_list[i].lowerdb, src_info.limit.limitid_list[i].lowerdb, src_info.format, 1);
								class_data_lib.CopyPtrToFormatData(ref dst_info.limit.limitid_list[i].upperdb, src_info.limit.limitid_list[i].upperdb, src_info.format, 1);
							}
						}
					}
				}

                dst_info.ce_count = src_info.ce_count;
                dst_info.ceid_list = null;
                dst_info.ce_name_list = null;
                if (src_info.ce_count > 0)
                {
		            dst_info.ceid_list = new UInt32[src_info.ce_count];
		            dst_info.ce_name_list = new String[src_info.ce_count];
                    for (int i = 0; i < src_info.ce_count; i++)
                    {
			            dst_info.ceid_list[i] = src_info.ceid_list[i];
			            dst_info.ce_name_list[i] = src_info.ce_name_list[i];
                    }
                }

				// A destination filled by this copy is marked valid, even if it was built without
				// a table lookup.
				dst_info.valid = true;
                return 0;
            }

            /// <summary>
            /// Compares two values by using val2 as both min and max. It returns 0 when the check
            /// passes, -1 when the check returns -2, and 1 for any other nonzero result.
            /// </summary>
            public static int compare_vdval(IntPtr val1, IntPtr val2, int fmt, int size)
            {
                int ret = class_data_lib.prilavel_check_min_max(fmt, val1, val2, val2, size);
                if (ret == 0)
                    return 0;

                if (ret == -2)
                    return -1;

                return 1;
            }
        }

        /// <summary>
        /// Growable VID array. count always equals the number of filled slots, and add returns the
        /// new count.
        /// </summary>
        public class TVID_LIST
        {
            public int count;	// SV0 count = Max_SVCnt
			public UInt32[] id_list; // 맨앞이 VID 이고, 뒤에 value        
            public TVID_LIST()         // 아무~~ 생성자
            {

            }

            public void clear()
            {
                count = 0;
                // Leaves an empty array rather than null.
                this.id_list = new UInt32[0];
            }

            public int add(UInt32 vid)
            {
                // When count is 0, a fresh one-element array replaces any old array. Otherwise the
                // array grows by one slot.
                if (count == 0)
                    id_list = new UInt32[1];
                else
                    Array.Resize<UInt32>(ref this.id_list, count + 1);

                this.id_list[count] = vid;
                count++;
                return count;
            }
        }

        // For PM S1F12 57 : Get Variable
        public class TVID_VAL : IDisposable
        {
            public UInt32 id;		
            public int format;
            public int size;
            public IntPtr value;
			private bool disposed = false;

			public TVID_VAL() {
			}

			public void Dispose()
			{
				if (disposed == false)
				{
					clear();
					disposed = true;
				}
			}

			public void clear() {
				DSH_Malloc.FreeMemory(value);
				value = IntPtr.Zero;
			}
        }

        /// <summary>
        /// Each add stores a new buffer from PtrToFormatData, so entries do not point at the source
        /// record's value buffer.
        /// </summary>
        public class TVID_VAL_LIST : IDisposable
        {
            public int count;		//  = Max_SVCnt;
			public TVID_VAL[] list;
			private bool disposed = false;

			public bool dbg = false;

            public TVID_VAL_LIST()         // 아무~~ 생성자
            {

            }

			~TVID_VAL_LIST()
			{
				Dispose();
			}
			public void Dispose()
			{
				if (disposed == false)
				{
					// Dispose skips clear when list is null, because clear indexes list for count
					// entries.
					if (list != null)
						clear();
					disposed = true;
				}
			}
			/// <summary>
			/// Frees each entry's value but keeps the array. Because count goes to 0, the next add
			/// resizes the array to one slot and drops the old entries.
			/// </summary>
			public void clear() {
				for (int i = 0; i < count; i++) {
					if (list[i].value != IntPtr.Zero) {
						list[i].clear();
					}
				}
				count = 0;
			}

			/// <summary>
			/// Returns -1 for a null record. Otherwise it appends the VID, format, asize and a
			/// buffer from PtrToFormatData, and returns the new count.
			/// </summary>
			public int add(TV_INFO vinfo) {
                if (vinfo == null) {
                    return -1;
                }

                Array.Resize<TVID_VAL>(ref list, count + 1);
                list[count] = new TVID_VAL();

                list[count].id = vinfo.vid;
				list[count].format = vinfo.format;

				list[count].size = vinfo.asize;
				list[count].value = class_data_lib.PtrToFormatData(vinfo.value, vinfo.format, vinfo.asize, 23543);
				count++;
                return count;
			}

			/// <summary>
			/// Same as the TV_INFO overload, but it takes id, format and size from another
			/// TVID_VAL.
			/// </summary>
			public int add(TVID_VAL info)
            {
                if (info == null)
                {
                    return -1;
                }

                Array.Resize<TVID_VAL>(ref list, count + 1);
                list[count] = new TVID_VAL();

                list[count].id = info.id;
                list[count].format = info.format;

                list[count].size = info.size;
                list[count].value = class_data_lib.PtrToFormatData(info.value, info.format, info.size, 23544);
                count++;
                return count;
            }
        }

        /// <summary>
        /// A scalar or array value lives in value. For FMT_L the child values live in V_L_list
        /// instead, and value stays zero.
        /// </summary>
        public class TV_VALUE : IDisposable
        {
            public UInt32 vid;
            public int format;
            public int size;
            public IntPtr value;
            public TV_VALUE_LIST V_L_list;    // We can specify a list format Value for this V_ID;

            private bool disposed = false;

            public bool dbg = false;

            public TV_VALUE()         // 아무~~ 생성자
            {

            }

            ~TV_VALUE()
            {
                Dispose();
            }

            public void Dispose()
            {
                if (disposed == false)
                {
                    clear();
                    disposed = true;
                }
            }

            /// <summary>
            /// Frees value, clears any nested list and zeroes vid, format and size. After clear the
            /// record no longer counts as a list, so add_link_TV_VALUE rejects it.
            /// </summary>
            public void clear()
            {
                if (value != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(value);
                    value = IntPtr.Zero;
                }
                if (V_L_list != null)
                    V_L_list.clear();

				V_L_list = null;
                vid = 0;
                format = 0;
                size = 0;
            }

            /// <summary>
            /// Only FMT_L records accept children. Each child is deep-copied, and the method
            /// returns the new child count.
            /// </summary>
            public int add_link_TV_VALUE(TV_VALUE val_info)
            {
                if (this.format != HSMS_LIB.FMT_L)  // List일때만 가능
                    return -1;

                if (val_info == null)
                {
                    return -1;
                }

                if (V_L_list == null)
                {
                    V_L_list = new TV_VALUE_LIST();
                }

                // A count of 0 means the array may be stale after a clear, so it restarts from an
                // empty array before growing.
                if (V_L_list.count == 0)
                    V_L_list.list = new TV_VALUE[0];

                Array.Resize<TV_VALUE>(ref V_L_list.list, V_L_list.count + 1);
                V_L_list.list[V_L_list.count] = new TV_VALUE();

                int ret = TV_VALUE.copy(ref V_L_list.list[V_L_list.count], val_info);
                if (ret < 0)
                {
                    // A failed child copy clears and drops the whole child list, not only the new
                    // slot, and returns -1.
                    V_L_list.clear();
                    V_L_list = null;
                    return -1;
                }
                else
                    V_L_list.count++;
                return V_L_list.count;
            }

            public int set_link_TV_VALUE(TV_VALUE_LIST list)
            {
                if (this.format != HSMS_LIB.FMT_L)  // List일때만 가능
                    return -1;

                // The incoming list must have exactly size entries, so for FMT_L size holds the
                // child count. Any mismatch returns -1.
                if (this.size != list.count)
                    return -1;

                if (V_L_list == null)
                {
                    V_L_list = new TV_VALUE_LIST();
                }
                else
                {
                    V_L_list.clear();
                }

                // Returns 0 whether or not the copy succeeds. After a failure V_L_list is null.
                int ret = TV_VALUE_LIST.copy(ref V_L_list, list);
                if (ret < 0)
                {
                    V_L_list.clear();
                    V_L_list = null;
                }
                return 0;
            }

            /// <summary>
            /// Because dst is passed by ref, a null dst is replaced with a new record; otherwise it
            /// is cleared first. It returns the copy result and clears dst on failure.
            /// </summary>
            public static int copy(ref TV_VALUE dst, TV_VALUE src)
            {
                if (src == null)
                    return -1;

                if (dst != null)
                    dst.clear();
                else
                    dst = new TV_VALUE();

                dst.vid = src.vid;
                dst.format = src.format;
                dst.size = src.size;

                int ret = 0;
                // Non-list formats copy the value buffer. FMT_L copies the nested list recursively
                // through TV_VALUE_LIST.copy and leaves value zero.
                if (dst.format != HSMS_LIB.FMT_L)
                    dst.value = class_data_lib.PtrToFormatData(src.value, src.format, src.size, 5579);
                else
                {				 
                    // A list source without children leaves dst with no list and a result of 0.
                    if (src.V_L_list != null)
                    {
                        dst.V_L_list = new TV_VALUE_LIST();
                        ret = TV_VALUE_LIST.copy(ref dst.V_L_list, src.V_L_list);
                    }
                }
                if (ret < 0)
                {
                    dst.clear();
                }

                return ret;
            }
        }

        // Standard list of TV_VALUE
		public class TV_VALUE_LIST : IDisposable

        {
			/// <summary>
			/// Standard list of TV_VALUE. count is the number of filled slots, and each slot is a
			/// deep copy made by TV_VALUE.copy.
			/// </summary>
			public int count;		//  = Max_SVCnt;
			public TV_VALUE[] list;
            private bool disposed = false;

            public TV_VALUE_LIST()         // 아무~~ 생성자
            {

            }

			~TV_VALUE_LIST()
			{
				Dispose();
			}

            public void Dispose()
            {
                if (disposed == false)
                {
                    clear();
                    disposed = true;
                }
            }

            /// <summary>
            /// Does nothing when count is 0. Otherwise it frees each entry's value buffer, then
            /// drops the array and resets count.
            /// </summary>
            public void clear()
            {
                if (count > 0)
				{
					for (int i = 0; i < count; i++)
					{
                        if (list[i].value != IntPtr.Zero)
                        {
                            DSH_Malloc.FreeMemory(list[i].value);
                            list[i].value = IntPtr.Zero;
                        }
                    }
                    list = null;
					count = 0;
				}
            }

            /// <summary>
            /// Unlike the other add methods, this returns the copy result (0 on success) rather
            /// than the new count. On failure the whole list is cleared.
            /// </summary>
            public int add(TV_VALUE vinfo)
            {
                if (count == 0)
                    list = new TV_VALUE[0];

                Array.Resize<TV_VALUE>(ref list, count + 1);
                list[count] = new TV_VALUE();
                int ret = TV_VALUE.copy(ref (list[count]), vinfo);
                if (ret < 0)
                    clear();
                else
                    count++;
                return ret;
            }

            /// <summary>
            /// dst is created when null, otherwise cleared, then sized to src.count. count rises
            /// once per successful entry copy.
            /// </summary>
            public static int copy(ref TV_VALUE_LIST dst, TV_VALUE_LIST src)
            {
                if (src == null)
                    return -1;

                if (dst == null)
                {
                    dst = new TV_VALUE_LIST();
                }
                else
                    dst.clear();

                int ret = 0;
                dst.list = new TV_VALUE[src.count];

                for (int i = 0; i < src.count; i++)
                {
                    // A null source entry or a failed entry copy stops the loop, and dst is
                    // cleared below. The method still returns 0.
                    if (src.list[i] == null)
                    {
                        ret = -1;
                        break;
                    }
                    dst.list[i] = new TV_VALUE();

                    ret = TV_VALUE.copy(ref dst.list[i], src.list[i]);
                    if (ret < 0)
                    {
                        ret = -1;
                        break;
                    }
                    else
                    {
                        dst.count++;
                    }
                }

                if (ret < 0)
                {
                    dst.clear();
                }

                return 0;
            }
        }

        public class TSV_NAME : IDisposable
        {
            public UInt32 svid;
            /// <summary>
            /// Name and units start as empty strings, so readers of an unset entry get "" rather
            /// than null.
            /// </summary>
            public String name = "";
            public String units = "";
            private bool disposed = false;
            public TSV_NAME()         // 아무~~ 생성자
            {

            }
            /// <summary>
            /// svid stays 0 until set_id is called.
            /// </summary>
            public TSV_NAME(String name, String units)
            {
                set(name, units);
            }
			~TSV_NAME()
            {
                Dispose();
            }

			public void Dispose()
            {
                if (disposed == false)
                {
                    clear();
                    disposed = true;
                }
            }

            public void clear()
            {
                svid = 0;
                name = units = "";
            }

            public void set_id(UInt32 vid)
            {
                svid = vid;
            }

            public void set(String name, String units)
            {
                this.name = name;
                this.units = units;
            }
        }

		// List of SVID Name-info
		public class TSV_NAME_LIST : IDisposable
		{
			public int count;
			public TSV_NAME[] name_list;
			private bool disposed = false;

			public TSV_NAME_LIST()         // 아무~~ 생성자
			{

			}

			~TSV_NAME_LIST()
			{
				Dispose();
			}

			public void Dispose()
			{
				if (disposed == false)
				{
					clear();
					disposed = true;
				}
			}

			/// <summary>
			/// Blanks each entry's fields but keeps the array. Because count becomes 0, the next
			/// add replaces the array.
			/// </summary>
			public void clear() {
				for (int i = 0; i < count; i++) {
					name_list[i].svid = 0;
					name_list[i].name = "";
					name_list[i].units = "";
				}
				count = 0;
			}

			// only SVID,NAME,UNITS
			public int add(String name,String units) {
                if (units == null)
                    units = "";

                if (count == 0) {
					name_list = new TSV_NAME[0];
				}
				Array.Resize<TSV_NAME>(ref name_list, count + 1);
				name_list[count] = new TSV_NAME();

				name_list[count].name = name;
				name_list[count].units = units;

				count++;
				return count;
			}
			/// <summary>
			/// Returns -1 for null. Otherwise only name and units are carried over; info.svid is
			/// not copied.
			/// </summary>
			public int add(TSV_NAME info)
            {
                if (info == null)
                    return -1;

                return add(info.name, info.units);
            }
		}

        /// <summary>
        /// Owns the ecmin, ecmax and nominal buffers, which clear frees and zeroes.
        /// </summary>
        public class TEC_NAME : IDisposable
        {
            public UInt32 ecid;
            public String name;
            public int format;
            public int asize;            
            public IntPtr ecmax;
            public IntPtr ecmin;
            public IntPtr nominal;
            public String units;
			private bool disposed = false;

			public TEC_NAME()         // 아무~~ 생성자
            {

            }

            ~TEC_NAME()
            {
                Dispose();
            }
            public void Dispose()
			{
				if (disposed == false)
				{
					clear();
					disposed = true;
				}
			}
            public void clear()
            {
                ecid = 0;
                name = "";
                format = 0;
                asize = 0;

                if (ecmax != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(ecmax);
                    ecmax = IntPtr.Zero;
                }

                if (ecmin != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(ecmin);
                    ecmin = IntPtr.Zero;
                }
                if (nominal != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(nominal);
                    nominal = IntPtr.Zero;
                }

                units = "";
            }

            /// <summary>
            /// Stores the buffers that PtrToFormatData builds from each source pointer with this
            /// format and asize. clear frees them later.
            /// </summary>
            public void set_name_info(String name, int format, int asize, IntPtr ecmin, IntPtr ecmax, IntPtr nominal, String units)
            {
                this.name = name;
                this.format = format;
                this.asize = asize;
                this.ecmin = class_data_lib.PtrToFormatData(ecmin, format, asize, 5586);
                this.ecmax = class_data_lib.PtrToFormatData(ecmax, format, asize, 5587);
                this.nominal = class_data_lib.PtrToFormatData(nominal, format, asize, 5588);
                this.units = units;
            }
        }

		public class TEC_NAME_LIST : IDisposable
        {
			public int count;
			public TEC_NAME[] name_list;
			private bool disposed = false;

			public TEC_NAME_LIST()         // 아무~~ 생성자
			{

			}

			~TEC_NAME_LIST()
			{
				Dispose();
			}

			public void Dispose()
			{
				if (disposed == false)
				{
					clear();
					disposed = true;
				}
			}

			/// <summary>
			/// Frees each entry's buffers and resets count, so later adds start from the front.
			/// </summary>
			public void clear() {
                for (int i = 0; i < count; i++) {
                    name_list[i].clear();
                }
				count = 0;
			}

			/// <summary>
			/// Copies ecid directly, and the name, format, size, bounds, nominal and units through
			/// set_name_info. It returns the new count.
			/// </summary>
			public int add(TEC_NAME info) {
                // A count of 0 may follow a clear that left old entries in the array, so the array
                // restarts empty before growing by one.
                if (count == 0) {
					name_list = new TEC_NAME[0];
				}
				Array.Resize<TEC_NAME>(ref name_list, count + 1);
                name_list[count] = new TEC_NAME();

				name_list[count].ecid = info.ecid;
                name_list[count].set_name_info(info.name, info.format, info.asize, info.ecmin, info.ecmax, info.nominal, info.units);                

                count++;
				return count;
            }
        }
    }
