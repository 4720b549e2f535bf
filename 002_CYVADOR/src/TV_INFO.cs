/*
 * Keeps one equipment variable as a record whose current, nominal, min and max values live in
 * unmanaged buffers from PRILAVEL_Malloc. Alongside them it holds further buffers plus the
 * linked-variable, limit and CEID lists. An object is filled by copying an entry from class_V's
 * table (the id constructor, the instance copy or the static copy) or by the set_value overloads,
 * and is read back through get_value. The single-value overloads check the object's format code
 * and work on this.value directly, while the array and position overloads pass the object to
 * class_V_ope. clear frees every buffer the object holds and zeroes its pointer, which is why both
 * copy methods call it before refilling.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Holds one equipment variable (EC, SV or DV) with its value, nominal, min and max kept in
    /// unmanaged buffers from PRILAVEL_Malloc. Those buffers belong to this object and are freed by
    /// clear(), so call clear() or Dispose() before dropping or reusing it.
    /// </summary>
    public class TV_INFO : IDisposable
    {
        /// <summary>
        /// Category codes compared with categ; set_v_change_flag uses them to choose whether
        /// class_EC, class_SV or class_DV gets its v_change flag set.
        /// </summary>
        public const int CATEG_EC = 0;      ///< E 구분
        public const int CATEG_SV = 1;      ///< S 구분
        public const int CATEG_DV = 2;      ///< D 구분

        public int categ;    ///< TV 구분
        public int index;    ///< E28 여기용, S2F29 응답용
        public UInt32 vid;	   ///< ID
		public string name;	   ///< name string
		/// <summary>
		/// MSG_FORMAT code that every typed setter and getter checks before touching value; it also
		/// selects element size and how the min/max check reads the buffers.
		/// </summary>
		public int	 format; 	///< Value format
		/// <summary>
		/// Element count of value: set_value(IntPtr) stores 1 for non-ASCII formats and the
		/// string's reported byte length for ASCII, and the instance copy sizes all four copied
		/// buffers with it.
		/// </summary>
		public int	 asize;	///< value size
        /// <summary>
        /// Copied by both copy methods and zeroed by clear, along with max_asize.
        /// </summary>
        public int min_asize;
        public int max_asize;
		/// <summary>
		/// Unmanaged buffer owned by this object; the single-value setters free it and let
		/// class_data_lib store a new pointer, and clear frees it and resets it to IntPtr.Zero.
		/// </summary>
		public IntPtr  value;  ///< Current value string ptr
		public IntPtr  min;    ///< Min value string ptr
		public IntPtr  max;	///< MAX value string ptr
		public IntPtr  nominal;	///< nominal value string ptr
		public string units;	///< engineering units string
        /// <summary>
        /// Filled by both copy methods only for LIST-format variables with a positive link_v_count;
        /// clear resets both lists to empty arrays and link_v_count to 0.
        /// </summary>
        public UInt32[] link_vid_list; ///< DVVAL NAME이 SVID일때, SVID list(ASCII)
        public string[] link_vname_list;    ///< DVVAL NAME이 SVID일때, SVID list(ASCII)
        public int link_v_size;      ///< Data type size
        public int link_v_count;     ///< Number of SVID
        /// <summary>
        /// Parallel arrays of ce_count entries; both copy methods reset them and then copy them or
        /// leave them null, while clear does not touch them.
        /// </summary>
        public UInt32[] ceid_list;
        public string[] ce_name_list;
        public int ce_count;     ///< Number of CEID
		public int count; 	///< check list count
		/// <summary>
		/// Owned buffer that clear frees and zeroes, as it does old_min and old_max.
		/// </summary>
		public IntPtr last_value;
		public int flag = 0; 	///< last report flag
		/// <summary>
		/// Each limit entry has its own lower and upper buffers; clear frees them and drops the
		/// entry list but keeps this TLIMIT_INFO object with limitid_count 0.
		/// </summary>
		public TLIMIT_INFO limit;   ///< VID에 해당하는 Limit Vid 정보
		public string[] capt;	///< for Cross Reference
		public IntPtr old_min;
		public IntPtr old_max;
		/// <summary>
		/// Set true by the id constructor when class_V has an entry for the id, and by the static
		/// copy on its success path.
		/// </summary>
		public bool valid = false;	///< vid valid
		public class_DateTime tstamp;
        /// <summary>
        /// Guards Dispose so the buffers are released at most once, whether Dispose is called
        /// directly or from the finalizer.
        /// </summary>
        private bool disposed = false;

        /// <summary>
        /// Creates an empty record; every pointer starts at IntPtr.Zero, so clear and the setters
        /// treat it as unallocated.
        /// </summary>
        public TV_INFO()
        { }

        /// <summary>
        /// Builds a deep copy of the registered entry for id. If class_V has no entry, only vid is
        /// set and valid stays false. copy cannot return -1 here because p_info is non-null.
        /// </summary>
        public TV_INFO(UInt32 id)
        {
            vid = id;

            TV_INFO p_info = class_V.get_TV_INFO(id);
            if (p_info != null)
            {
                {
                    int ret = copy(p_info);
                    valid = true;
                }
            }
        }

        /// <summary>
        /// Sets only vid and index without looking anything up in class_V, so valid stays false and
        /// no buffer is allocated.
        /// </summary>
        public TV_INFO(UInt32 id, int x)
        {
            vid = id;
            index = x;

            this.disposed = false;
        }

        /// <summary>
        /// Finalizer path that releases the unmanaged buffers when Dispose was never called.
        /// </summary>
        ~TV_INFO()
        {
            if (!this.disposed)
            {
                this.Dispose();
            }
        }

        /// <summary>
        /// Frees the buffers through clear once, marks the object disposed, and tells the GC to
        /// skip the finalizer because nothing is left for it to release.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();

                this.disposed = true;

                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Frees each unmanaged buffer and zeroes its pointer, so calling clear twice, or clear
        /// then Dispose, never frees the same block again. vid, name, format, units and the CEID
        /// arrays are kept; only sizes, link lists and limit buffers are reset.
        /// </summary>
        public void clear()
        {
            if (value != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(value);
                value = IntPtr.Zero;
            }
            if (nominal != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(nominal);
                nominal = IntPtr.Zero;
            }
            if (min != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(min);
                min = IntPtr.Zero;
            }
            if (max != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(max);
                max = IntPtr.Zero;
            }
            if (last_value != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(last_value);
                last_value = IntPtr.Zero;
            }
            if (old_min != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(old_min);
                old_min = IntPtr.Zero;
            }
            if (old_max != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(old_max);
                old_max = IntPtr.Zero;
            }

            // Empty arrays rather than null, so loops over the link lists after clear find zero
            // entries.
            this.link_v_size = this.link_v_count = 0;
            link_vid_list = new UInt32[0];

            link_vname_list = new string[0];

            if (limit != null)
            {
                if (limit.limitid_list != null)
                {
                    // Only the first limitid_count entries are visited, so that count must match
                    // the filled part of limitid_list.
                    for (int ii = 0; ii < limit.limitid_count; ii++)
                    {
                        if (limit.limitid_list[ii].lowerdb != IntPtr.Zero)
                        {
                            PRILAVEL_Malloc.FreeMemory(limit.limitid_list[ii].lowerdb);
                            limit.limitid_list[ii].lowerdb = IntPtr.Zero;
                        }
                        if (limit.limitid_list[ii].upperdb != IntPtr.Zero)
                        {
                            PRILAVEL_Malloc.FreeMemory(limit.limitid_list[ii].upperdb);
                            limit.limitid_list[ii].upperdb = IntPtr.Zero;
                        }
                    }
                    limit.limitid_list = null;
                }
                // The TLIMIT_INFO object itself survives; copy replaces it only when the source
                // has limit entries.
                limit.limitid_count = 0;
            }

            this.asize = 0;
            this.min_asize = 0;
            this.max_asize = 0;
        }

        /// <summary>
        /// Makes this object a deep copy of src_info: clear releases the old buffers first, scalars
        /// are assigned, and each buffer is duplicated through CopyPtrToFormatData. Returns -1 only
        /// for a null source, otherwise 0. No min/max check is made, unlike the static copy.
        /// </summary>
        public int copy(TV_INFO src_info)
        {
            if (src_info == null) return -1;
            this.clear();

            this.vid = src_info.vid;
            this.categ = src_info.categ;
            this.name = src_info.name;
            this.format = src_info.format;
            this.asize = src_info.asize;
            this.max_asize = src_info.max_asize;
            this.min_asize = src_info.min_asize;
            this.units = src_info.units;

            string str;
            // For ASCII, asize is replaced by the length get_str_byte_length reports for the
            // source nominal string, and that one length is used for value, nominal, min and max
            // alike; a reported length of 4 sizes all four copies at 4.
            if (src_info.format == (int)MSG_FORMAT.ASCII)
            {
                if (src_info.nominal != IntPtr.Zero)
                {
                    str = Marshal.PtrToStringAnsi(src_info.nominal);
                    asize = class_str.get_str_byte_length(str);
                }
            }
            // Each of the four buffers gets its own copy of asize elements in the source format,
            // and the new address is written to the log in hex.
            class_data_lib.CopyPtrToFormatData(ref value, src_info.value, src_info.format, asize);
            EngAPI.OutLog("## TV_INFO.copy val= " + value.ToString("X"));
            class_data_lib.CopyPtrToFormatData(ref nominal, src_info.nominal, src_info.format, asize);
            EngAPI.OutLog("## TV_INFO.copy nom= " + nominal.ToString("X"));
            class_data_lib.CopyPtrToFormatData(ref min, src_info.min, src_info.format, asize);
            EngAPI.OutLog("## TV_INFO.copy min= " + min.ToString("X"));
            class_data_lib.CopyPtrToFormatData(ref max, src_info.max, src_info.format, asize);
            EngAPI.OutLog("## TV_INFO.copy max= " + max.ToString("X"));

            // Link lists are copied only for LIST format with a positive count; otherwise they
            // stay as the empty arrays clear left.
            if (src_info.format == (int)MSG_FORMAT.LIST)  // ECV의 시뮬레이션 변수인 경우
            {
                if (src_info.link_v_count > 0)
                {
                    this.link_v_size = src_info.link_v_size;
                    this.link_v_count = src_info.link_v_count;
                    this.link_vid_list = new UInt32[this.link_v_count];
                    this.link_vname_list = new string[this.link_v_count];
                    for (int ii = 0; ii < this.link_v_count; ii++)
                    {
                        this.link_vid_list[ii] = src_info.link_vid_list[ii];
                        this.link_vname_list[ii] = src_info.link_vname_list[ii];
                    }
                }
            }

            // A new TLIMIT_INFO is built only when the source has at least one limit entry, and
            // each bound is copied as a single element of the variable's format. With no source
            // entries, this.limit keeps the emptied object clear left.
            if (src_info.limit != null)
            {
                if (src_info.limit.limitid_list != null)
                {
                    int ll_cnt;
                    if ((ll_cnt = src_info.limit.limitid_count) > 0)
                    {
                        this.limit = new TLIMIT_INFO(src_info.vid);
                        this.limit.limitid_count = ll_cnt;
                        this.limit.limitid_list = new TLIMIT_ID_INFO[ll_cnt];
                        for (int ii = 0; ii < ll_cnt; ii++)
                        {
                            this.limit.limitid_list[ii] = new TLIMIT_ID_INFO();
                            this.limit.limitid_list[ii].limit_id = src_info.limit.limitid_list[ii].limit_id;
                            class_data_lib.CopyPtrToFormatData(ref this.limit.limitid_list[ii].lowerdb,
                                                               src_info.limit.limitid_list[ii].lowerdb,
                                                               src_info.format, 1);
                            class_data_lib.CopyPtrToFormatData(ref this.limit.limitid_list[ii].upperdb,
                                                               src_info.limit.limitid_list[ii].upperdb,
                                                               src_info.format, 1);
                        }
                    }
                }
            }

            // The CEID arrays are reset here because clear leaves them in place; they are copied
            // element by element when the source has any, otherwise they stay null.
            this.ce_count = 0;
            this.ceid_list = null;
            this.ce_name_list = null;
            if (src_info.ce_count > 0)
            {
                this.ce_count = src_info.ce_count;
                this.ceid_list = new UInt32[src_info.ce_count];
                this.ce_name_list = new string[src_info.ce_count];
                for (int ii = 0; ii < src_info.ce_count; ii++)
                {
                    this.ceid_list[ii] = src_info.ceid_list[ii];
                    this.ce_name_list[ii] = src_info.ce_name_list[ii];
                }
            }
            return 0;
        }

        /// <summary>
        /// Stores a value read from a raw pointer while holding class_V's mutex. ASCII values take
        /// their length from the string, and every other format counts as one element. A failed
        /// min/max check rejects the value with ERR_VALUE unless get_vconf_busy_flag is nonzero; in
        /// that case the value is still stored and the negative check code is returned.
        /// </summary>
        public int set_value(IntPtr value)
        {
            int categ = class_V.get_v_categ(vid);

            int chk_ret = (int)ERR_CODE.ERR_NORMAL;

            // Every return below releases this mutex, and a new early return must release it as
            // well.
            class_V.get_mutex();

            // Size 1 means one element; only ASCII sets it from the string, so a reported length
            // of 5 gives size 5 for both the range check and the copy.
            int size = 1;
            if (this.format == (int)MSG_FORMAT.ASCII)
            {
                string scValue = Marshal.PtrToStringAnsi(value);
                size = class_str.get_str_byte_length(scValue);
            }

            // for Host simulation
            chk_ret = class_data_lib.prilavel_check_min_max(this.format, value, this.min, this.max, size);
            if (chk_ret < (int)ERR_CODE.ERR_NORMAL)
            {
                EngAPI.OutLog(" !!! VID=" + this.vid + " name = " + this.name + " max, min error ");
                if (class_vconf.get_vconf_busy_flag() == 0)
                {
                    class_V.rls_mutex();
                    return (int)ERR_CODE.ERR_VALUE;
                }
            }

            // Both branches build a new buffer of size elements from the caller's pointer and set
            // asize to match; the else branch first frees the previous buffer.
            if (this.value == IntPtr.Zero)
            {
                this.value = class_data_lib.PtrToFormatData(value, this.format, size, 0x15BE);
                this.asize = size;
            }
            else
            {
                PRILAVEL_Malloc.FreeMemory(this.value); // Free
                int one_fmt_size = HSMS_LIB.get_data_fmt_size(this.format);
                int new_size = one_fmt_size * size;

                this.value = class_data_lib.PtrToFormatData(value, this.format, size, 0x15BF);
                this.asize = size; 
            }
            
            class_V.rls_mutex();
            return (int)chk_ret;
        }

        /// <summary>
        /// The single-value setters share one pattern. When the object's format does not match the
        /// argument type they return ERR_VALUE and leave value untouched. Otherwise they free the
        /// old buffer and let set_value_to_ptr store a new one through ref. This string form
        /// accepts ASCII and TACK.
        /// </summary>
        public int set_value(String value)
        {
            if (
                (this.format != (int)MSG_FORMAT.ASCII) &&
                (this.format != (int)MSG_FORMAT.TACK))
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(Boolean value)
        {
            if (this.format != (int)MSG_FORMAT.BOOLEAN)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(byte value)
        {
            // A byte is accepted for both BINARY and UBYTE1 formats.
            if ((this.format != (int)MSG_FORMAT.BINARY) &&
                (this.format != (int)MSG_FORMAT.UBYTE1))
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(sbyte value)
        {
            if (this.format != (int)MSG_FORMAT.SBYTE1)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(short value)
        {
            if (this.format != (int)MSG_FORMAT.SHORT2)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }       

        public int set_value(ushort value)
        {
            if (this.format != (int)MSG_FORMAT.UINT2)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(int value)
        {
            if (this.format != (int)MSG_FORMAT.INT4)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(uint value)
        {
            if (this.format != (int)MSG_FORMAT.UINT4)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            // The uint is widened to long, so for UINT4 the call resolves to the long overload of
            // set_value_to_ptr.
            return class_data_lib.set_value_to_ptr(ref this.value, (long)value);
        }

        public int set_value(long value)
        {
            if (this.format != (int)MSG_FORMAT.LONG8)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }      

        public int set_value(ulong value)
        {
            if (this.format != (int)MSG_FORMAT.ULONG8)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(float value)
        {
            if (this.format != (int)MSG_FORMAT.FLOAT4)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        public int set_value(double value)
        {
            if (this.format != (int)MSG_FORMAT.FLOAT8)
                return (int)ERR_CODE.ERR_VALUE;

            if (this.value != IntPtr.Zero)
                PRILAVEL_Malloc.FreeMemory(this.value);

            return class_data_lib.set_value_to_ptr(ref this.value, value);
        }

        /// <summary>
        /// Array forms delegate to class_V_ope, which receives this object along with the source
        /// and its element count.
        /// </summary>
        public int set_value(IntPtr value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(Boolean[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(byte[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(sbyte[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(short[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(ushort[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(int[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(uint[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(long[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(ulong[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(float[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        public int set_value(double[] value, int size)
        {
            return class_V_ope.set_value(this, value, size);
        }

        /// <summary>
        /// Watch the argument order: (int pos, IntPtr value) writes at one position, while (IntPtr
        /// value, int size) writes size elements, so swapping the arguments selects the other
        /// overload.
        /// </summary>
        public int set_value(int pos, IntPtr value)
        {
            return class_V_ope.set_value(this, pos, value);
        }

        /// <summary>
        /// Value-plus-position forms pass (this, value, pos) to class_V_ope; the single value is
        /// what separates them from the array forms that take a size.
        /// </summary>
        public int set_value(Boolean value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(byte value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(sbyte value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(short value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(ushort value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(int value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(uint value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(long value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(ulong value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(float value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        public int set_value(double value, int pos)
        {
            return class_V_ope.set_value(this, value, pos);
        }

        /// <summary>
        /// Getters check the format exactly as the matching setters do and return ERR_VALUE on a
        /// mismatch without touching the output; otherwise get_ptr_to_value reads from this.value.
        /// </summary>
        public int get_value(ref String value)
        {
            if ((this.format != (int)MSG_FORMAT.ASCII) &&
                (this.format != (int)MSG_FORMAT.TACK))
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref Boolean value)
        {
            if (this.format != (int)MSG_FORMAT.BOOLEAN)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref byte value)
        {
            if ((this.format != (int)MSG_FORMAT.BINARY) &&
                (this.format != (int)MSG_FORMAT.UBYTE1))
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref sbyte value)
        {
            if (this.format != (int)MSG_FORMAT.SBYTE1)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref short value)
        {
            if (this.format != (int)MSG_FORMAT.SHORT2)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref ushort value)
        {
            if (this.format != (int)MSG_FORMAT.UINT2)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref int value)
        {
            if (this.format != (int)MSG_FORMAT.INT4)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref uint value)
        {
            if (this.format != (int)MSG_FORMAT.UINT4)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref long value)
        {
            if (this.format != (int)MSG_FORMAT.LONG8)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref ulong value)
        {
            if (this.format != (int)MSG_FORMAT.ULONG8)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref float value)
        {
            if (this.format != (int)MSG_FORMAT.FLOAT4)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        public int get_value(ref double value)
        {
            if (this.format != (int)MSG_FORMAT.FLOAT8)
                return (int)ERR_CODE.ERR_VALUE;

            return class_data_lib.get_ptr_to_value(this.value, ref value);
        }

        /// <summary>
        /// Whole-array reads go through class_V_ope with the caller's destination and element
        /// count.
        /// </summary>
        public int get_value(IntPtr value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(Boolean[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(byte[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(sbyte[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(short[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(ushort[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(int[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(uint[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(long[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(ulong[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(float[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(double[] value, int size)
        {
            return class_V_ope.get_value(this, value, size);
        }

        public int get_value(int pos, IntPtr value)
        {
            // One element at pos; class_V_ope.get_value(this, value, pos) would take pos as the
            // element count and read from the start.
            if ((value == IntPtr.Zero) || (class_V.check_num_format(this.format) < 0)) return -1;
            // pos must lie in 0..asize-1; with asize 4, a pos of 4 or -1 returns -3 and nothing is
            // copied.
            if ((pos < 0) || (pos >= this.asize)) return -3;
            // The byte offset is pos times one element's size; if get_data_fmt_size gives 4, pos 2
            // copies the 4 bytes starting 8 bytes into value.
            int fsize = HSMS_LIB.get_data_fmt_size(this.format);
            class_data_lib.copy_memory(value, this.value + (fsize * pos), fsize);
            return 0;
        }

        /// <summary>
        /// Typed reads at one position are delegated with the order (this, ref value, pos).
        /// </summary>
        public int get_value(ref Boolean value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref byte value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref sbyte value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref short value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref ushort value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref int value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref uint value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref long value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref ulong value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref float value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        public int get_value(ref double value, int pos)
        {
            return class_V_ope.get_value(this, ref value, pos);
        }

        /// <summary>
        /// Sets v_change on the class that matches categ; a categ other than the three codes
        /// changes nothing.
        /// </summary>
        private void set_v_change_flag(int categ, int flag)
        {
            if (categ == CATEG_EC)
            {
                class_EC.v_change = flag;
            }
            else
                if (categ == CATEG_SV)
            {
                class_SV.v_change = flag;
            }
            else
                    if (categ == CATEG_DV)
            {
                class_DV.v_change = flag;
            }			
        }

        // for Host Simulation
        public int check_value(IntPtr val)
        {
            // Returns ERR_NORMAL (0) without checking when the value or either bound is missing,
            // so a variable with no min or max accepts anything. Otherwise one element is checked
            // against min and max.
            int rst_val = (int)ERR_CODE.ERR_NORMAL; // 0	

            if (val == IntPtr.Zero || min == IntPtr.Zero || max == IntPtr.Zero)
                return rst_val;

            // for Host simulation
            rst_val = class_data_lib.prilavel_check_min_max(format, val, min, max, 1);

            return rst_val;
        }

        // for Host Simulation
        public static int copy(ref TV_INFO dst_info, TV_INFO src_info)
        {
            // Unlike the instance copy, this first checks src_info's own value against its min and
            // max; on failure with get_vconf_busy_flag at 0 it returns -1 before dst_info is
            // touched. It copies with CopyPtrToFormatData_B at the source asize without the ASCII
            // length recount, and marks dst_info valid.
            if (dst_info == null || src_info == null)
                return -1;

            int chk_ret = class_V_ope.check_val_min_max(src_info, src_info.value);
            if (chk_ret < (int)ERR_CODE.ERR_NORMAL)
            {
                EngAPI.OutLog(" !!! VID=" + src_info.vid + " name = " + src_info.name + " max, min error ");
                if (class_vconf.get_vconf_busy_flag() == 0)
                {
                    return -1;
                }
            }

            // dst_info's old buffers are released before its pointers are overwritten below.
            dst_info.clear();

            dst_info.vid = src_info.vid;
            dst_info.categ = src_info.categ;
            dst_info.name = src_info.name;
            dst_info.format = src_info.format;
            dst_info.asize = src_info.asize;
            dst_info.max_asize = src_info.max_asize;
            dst_info.min_asize = src_info.min_asize;
            dst_info.units = src_info.units;

            class_data_lib.CopyPtrToFormatData_B(ref dst_info.value, src_info.value, src_info.format, dst_info.asize);
            class_data_lib.CopyPtrToFormatData_B(ref dst_info.nominal, src_info.nominal, src_info.format, dst_info.asize);
            class_data_lib.CopyPtrToFormatData_B(ref dst_info.min, src_info.min, src_info.format, dst_info.asize);
            class_data_lib.CopyPtrToFormatData_B(ref dst_info.max, src_info.max, src_info.format, dst_info.asize);

            if (src_info.format == (int)MSG_FORMAT.LIST)  // ECV의 시뮬레이션 변수인 경우
            {
                if (src_info.link_v_count > 0)
                {
                    dst_info.link_v_size = src_info.link_v_size;
                    dst_info.link_v_count = src_info.link_v_count;
                    dst_info.link_vid_list = new UInt32[dst_info.link_v_count];
                    dst_info.link_vname_list = new string[dst_info.link_v_count];
                    for (int ii = 0; ii < dst_info.link_v_count; ii++)
                    {
                        dst_info.link_vid_list[ii] = src_info.link_vid_list[ii];
                        dst_info.link_vname_list[ii] = src_info.link_vname_list[ii];
                    }
                }
            }

            if (src_info.limit != null)
            {
                if (src_info.limit.limitid_list != null)
                {
                    int ll_cnt;
                    if ((ll_cnt = src_info.limit.limitid_count) > 0)
                    {
                        dst_info.limit = new TLIMIT_INFO(src_info.vid);
                        dst_info.limit.limitid_count = ll_cnt;
                        dst_info.limit.limitid_list = new TLIMIT_ID_INFO[ll_cnt];
                        for (int ii = 0; ii < ll_cnt; ii++)
                        {
                            dst_info.limit.limitid_list[ii] = new TLIMIT_ID_INFO();
                            dst_info.limit.limitid_list[ii].limit_id = src_info.limit.limitid_list[ii].limit_id;
                            class_data_lib.CopyPtrToFormatData(ref dst_info.limit.limitid_list[ii].lowerdb,
                                                               src_info.limit.limitid_list[ii].lowerdb,
                                                               src_info.format, 1);
                            class_data_lib.CopyPtrToFormatData(ref dst_info.limit.limitid_list[ii].upperdb,
                                                               src_info.limit.limitid_list[ii].upperdb,
                                                               src_info.format, 1);
                        }
                    }
                }
            }

            // Same CEID reset as in the instance copy, since clear leaves these arrays in place.
            dst_info.ce_count = 0;
            dst_info.ceid_list = null;
            dst_info.ce_name_list = null;
            if (src_info.ce_count > 0)
            {
                dst_info.ce_count = src_info.ce_count;
                dst_info.ceid_list = new UInt32[src_info.ce_count];
                dst_info.ce_name_list = new string[src_info.ce_count];
                for (int ii = 0; ii < src_info.ce_count; ii++)
                {
                    dst_info.ceid_list[ii] = src_info.ceid_list[ii];
                    dst_info.ce_name_list[ii] = src_info.ce_name_list[ii];
                }
            }

            // valid is set only on this success path; the -1 returns leave dst_info's flag as it
            // was.
            dst_info.valid = true;

            return 0;
        }

        public static int compare_vdval(IntPtr val1, IntPtr val2, int fmt, int size)
        {
            // Runs the min/max check with val2 as both bounds, so the result shows where val1
            // stands against val2: 0 maps to 0, -2 maps to -1, and any other result maps to 1.
            int res = class_data_lib.prilavel_check_min_max(fmt, val1, val2, val2, size);
            if (res == 0)
                return 0;
            else if (res == -2)
                return -1;
            else
                return 1;
        }
    }   // end of TV_INFO
}
