using System;

namespace CYVADOR
{
    /// <summary>
    /// Holds one named parameter whose content lives in val_data; the constructors, set_para and
    /// the add_link methods fill it, and clear or Dispose release its native buffers.
    /// </summary>
    public class TOBJ_PARA : IDisposable
    {
        #region 成员变量
        public string       name;       //! 参数名
        public TDATA_ITEM   val_data;   //! 数据内容
        /// <summary>
        /// Guards Dispose so that clear and SuppressFinalize run at most once, whether Dispose is
        /// called directly or from the finalizer.
        /// </summary>
        bool    disposed = false;
        #endregion
        public TOBJ_PARA()
        {
            val_data = new TDATA_ITEM();
        }

        public TOBJ_PARA(string name,
                         int format, int size, IntPtr value)
        {
            val_data = new TDATA_ITEM();
            set_para(name, format, size, value);
        }
        /// <summary>
        /// A null value is turned into an empty string before it is stored, so the string overload
        /// never receives null.
        /// </summary>
        public TOBJ_PARA(string name, string value)
        {
            val_data = new TDATA_ITEM();
            if (value == null) value = "";
            set_para(name, value);
        }
        /// <summary>
        /// The finalizer falls back to Dispose, so the native buffers are still freed when a caller
        /// never disposes the object.
        /// </summary>
        ~TOBJ_PARA()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();

                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Frees the main value buffer and the value of each of the first link_size link items,
        /// zeroing each pointer so a repeated call skips it; name is reset, but val_data and
        /// link_list stay in place.
        /// </summary>
        public void clear()
        {
            name = null;
            if (val_data != null)
            {
                if (val_data.value != IntPtr.Zero)
                {
                    DSH_Malloc.FreeMemory(val_data.value);
                    val_data.value = IntPtr.Zero;
                }
                for (int i = 0; i < val_data.link_size; i++)
                {
                    TDATA_ITEM item = val_data.link_list[i];
                    if (item.value != IntPtr.Zero)
                    {
                        DSH_Malloc.FreeMemory(item.value);
                        item.value = IntPtr.Zero;
                    }
                }
            }
        }
        public void set_case_1()
        {
            val_data.set_case_1();
        }
        /// <summary>
        /// Copies the string into a native buffer, stores it with format 16 and the string length
        /// as size, then frees that temporary buffer; for example "ABC" is stored with size 3.
        /// </summary>
        public void set_para(string name,
                             string value)
        {
            if (value == null) value = "";
            IntPtr pval = DSH_Malloc.StrToTasmMem(value, 1350);
            this.set_para(name,
                16,
                value.Length, pval);
            DSH_Malloc.FreeMemory(pval);
        }
        public int set_para(string name,
                            int format, int size, IntPtr value)
        {
            // The name is assigned before the format check, so a call rejected with -1 for
            // HSMS.ICODE_L still changes the name while val_data is left untouched.
            this.name = name;
            if (format == HSMS.ICODE_L)
                return -1;
            val_data.set_data(format, size, value);
            return 0;
        }
        public void set_case_2(int size)
        {
            val_data.set_case_2(size);
        }
        /// <summary>
        /// Accepted only after set_case_1 has made link_case 1 and link_size is positive; a format
        /// equal to HSMS.ICODE_L also returns -1, and otherwise the result of
        /// val_data.add_link_data is returned.
        /// </summary>
        public int add_link_data(int format, int size,
                                 IntPtr pval)
        {
            if (val_data.link_case != 1)
                return -1;
            if (format == HSMS.ICODE_L)
                return -1;
            if (val_data.link_size <= 0)
                return -1;
            int ret = val_data.add_link_data(format, size, pval);
            return ret;
        }
        /// <summary>
        /// Stores the string as an HSMS.ICODE_A link item whose size is its length, then frees the
        /// temporary native buffer.
        /// </summary>
        public int add_link_data(string pval)
        {
            if (pval == null) pval = "";    //! 增加空字符
            IntPtr ptr = DSH_Malloc.StrToTasmMem(pval, 1352);
            int ret = add_link_data(HSMS.ICODE_A,
                                    pval.Length, ptr);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
        public void set_case_3(int size)
        {
            val_data.set_case_3(size);
        }
        /// <summary>
        /// Needs link_case 2 and a positive linkx_size; it builds a temporary child parameter,
        /// passes it to val_data.add_link_para and then disposes the child.
        /// </summary>
        public int add_link_para(string name, int format,
                                  int size, IntPtr pval)
        {
            if (val_data.link_case != 2)
                return -1;
            if (format == HSMS.ICODE_L)
                return -1;
            if (val_data.linkx_size <= 0)
                return -1;

            TOBJ_PARA child_para = new TOBJ_PARA(name, format, size, pval);
            int ret = val_data.add_link_para(child_para);
            child_para.Dispose();
            return ret;
        }
        /// <summary>
        /// Returns -1 only for a null source; dst_info must already hold a non-null val_data. Name,
        /// format and size are always copied.
        /// </summary>
        public static int copy(ref TOBJ_PARA dst_info, 
                                TOBJ_PARA src_info)
        {
            if (src_info == null)
                return -1;
            dst_info.name = src_info.name;
            dst_info.val_data.format = src_info.val_data.format;
            dst_info.val_data.size = src_info.val_data.size;
            if (src_info.val_data.format != HSMS.ICODE_L)
            {
                // A format other than HSMS.ICODE_L gets a fresh buffer converted by
                // class_data_lib.PtrToFormatData rather than sharing the source pointer.
                dst_info.val_data.value = class_data_lib.PtrToFormatData(
                              src_info.val_data.value,
                              src_info.val_data.format,
                              src_info.val_data.size,
                              5525);
            }
           else
            {
                int link_size = dst_info.val_data.link_size = src_info.val_data.link_size;
                if (link_size > 0)
                {
                    // A new link_list is allocated and each item is copied with TDATA_ITEM.copy;
                    // when link_size is zero, no list is built and link_count is not copied.
                    dst_info.val_data.link_list = new TDATA_ITEM[link_size];
                    for (int i = 0; i < link_size; i++)
                    {
                        dst_info.val_data.link_list[i] = new TDATA_ITEM();
                        TDATA_ITEM.copy(
                            ref dst_info.val_data.link_list[i],
                                 src_info.val_data.link_list[i]);
                    }
                    dst_info.val_data.link_count = src_info.val_data.link_count;
                }
            }
            return 0;
        }
    }
    
}
