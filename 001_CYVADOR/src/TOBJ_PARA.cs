/*
 * Pairs a name with a TDATA_ITEM value, forwarding shape and content calls to that value and
 * adding checks of its own. Every constructor creates val_data, so the other methods use it
 * without a null check. copy writes into an existing destination.
 */
using System;

namespace CYVADOR
{
    public class TOBJ_PARA : IDisposable
    {
        public string name;                   // name
        public TDATA_ITEM val_data;            // value

        private bool disposed = false;

        public TOBJ_PARA()
        {
            val_data = new TDATA_ITEM();
        }

        public TOBJ_PARA(string name, int format, int size, IntPtr value)
        {
            val_data = new TDATA_ITEM();

            // set_para's result is not kept, so a rejected value leaves a parameter with a name
            // and an empty value.
            set_para(name, format, size, value);
        }

		public TOBJ_PARA(string name, string value)
        {
            val_data = new TDATA_ITEM();
            if (value == null)
            {
                value = "";
            }

            set_para(name, value);
        }

        ~TOBJ_PARA()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                this.disposed = true;
            }
        }

        /// <summary>
        /// Frees val_data's single value and the first link_size list entries, then drops the name;
        /// link_case and the sizes are left unchanged.
        /// </summary>
        public void clear()
        {
            name = null;

            if (val_data != null)
            {
                if (val_data.value != IntPtr.Zero)
                {
                    PRILAVEL_Malloc.FreeMemory(val_data.value);
                    val_data.value = IntPtr.Zero;
                }

                for (int i = 0; i < val_data.link_size; i++)
                {
                    if (val_data.link_list[i].value != IntPtr.Zero)
                    {
                        PRILAVEL_Malloc.FreeMemory(val_data.link_list[i].value);
                        val_data.link_list[i].value = IntPtr.Zero;
                    }
                }
            }
        }

        public void set_case_1()
        {
            val_data.set_case_1();
        }

        public void set_para(string name, string value)
        {
            IntPtr pval;

            if (value == null)
            {
                value = "";
            }

            // The temporary buffer is freed once set_para has copied it into val_data.
            pval = PRILAVEL_Malloc.StrToTasmMem(value, 1350);
            set_para(name, (int)F_FORMAT.F_A, value.Length, pval);
            PRILAVEL_Malloc.FreeMemory(pval);
        }

        // case 1 : format, size, value
        public int set_para(string name, int format, int size, IntPtr value)
        {
            // The name is stored even when the format is then rejected.
            this.name = name;

            if (format == (int)F_FORMAT.F_L)
            {
                return -1;
            }
            // single data
            val_data.set_data(format, size, value);

            // set_data's own result is discarded, so any format other than F_L returns
            // ECG_PRILAVEL_NORMAL.
            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }

        // case 2 : format L
        public void set_case_2(int size)
        {
            // linked data
            val_data.set_case_2(size);
        }

        public int add_link_data(int format, int size, IntPtr pval)
        {
            int rtcd;

            if (val_data.link_case != TDATA_ITEM.CASE_2)
            {
                return -1;
            }

            if (format == (int)F_FORMAT.F_L)
            {
                return -1;
            }
            // A non-positive cap gives -1 here; the fuller capacity check is left to
            // val_data.add_link_data.
            if (val_data.link_size <= 0)
            {
                return -1;
            }

            rtcd = val_data.add_link_data(format, size, pval);

            return rtcd;
        }

        public int add_link_data(string pval)
        {
            IntPtr mem;

            if (pval == null)
            {
                pval = "";
            }

            mem = PRILAVEL_Malloc.StrToTasmMem(pval, 1352);

            int rtcd = add_link_data((int)F_FORMAT.F_A, pval.Length, mem);

            PRILAVEL_Malloc.FreeMemory(mem);

            return rtcd;
        }

        // case 3 : format L
        public void set_case_3(int size)
        {
            // link_para
            val_data.set_case_3(size);
        }

        public int add_link_para(string name, int format, int size, IntPtr pval)
        {
            int rtcd;

            if (val_data.link_case != TDATA_ITEM.CASE_3)
            {
                return -1;
            }
            if (format == (int)F_FORMAT.F_L)
            {
                return -1;
            }
            if (val_data.linkx_size <= 0)
            {
                return -1;
            }

            // The temporary parameter holds its own unmanaged copy, and add_link_para deep-copies
            // it, so disposing the temporary frees only its own memory.
            TOBJ_PARA para = new TOBJ_PARA(name, format, size, pval);

            rtcd = val_data.add_link_para(para);

            para.Dispose();

            return rtcd;
        }

        /// <summary>
        /// dst_info must already exist with a val_data, since neither is created here. Only the
        /// name, format, size, value and list are copied, and dst's link_case is left unchanged.
        /// </summary>
        public static int copy(ref TOBJ_PARA dst_info, TOBJ_PARA src_info)
        {
            int format, size, i;

            if (src_info == null)
            {
                return -1;
            }

            dst_info.name = src_info.name;

            dst_info.val_data.format = format = src_info.val_data.format;
            dst_info.val_data.size = size = src_info.val_data.size;

            if (format != (int)F_FORMAT.F_L)
            {
                dst_info.val_data.value = class_data_lib.PtrToFormatData(src_info.val_data.value, format, size, 5525);
            }
            else
            {
                // For a list, the source's link_size entries are copied one by one through
                // TDATA_ITEM.copy, and link_count is taken from the source.
                dst_info.val_data.link_size = size = src_info.val_data.link_size;
                if (size > 0)
                {
                    dst_info.val_data.link_list = new TDATA_ITEM[size];
                    for (i = 0; i < size; ++i)
                    {
                        dst_info.val_data.link_list[i] = new TDATA_ITEM();
                        TDATA_ITEM.copy(ref dst_info.val_data.link_list[i], src_info.val_data.link_list[i]);
                    }
                    dst_info.val_data.link_count = src_info.val_data.link_count;
                }
            }

            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }
    }
}
