/*
 * Holds one data item in one of three modes chosen by link_case: CASE_1 keeps a single value
 * buffer with its format and size, CASE_2 a list of child TDATA_ITEM entries, and CASE_3 a list of
 * TOBJ_PARA entries, each with a name and its own val_data. set_case_2 or set_case_3 must fix the
 * mode and a capacity before add_link_data or add_link_para will accept entries, while set_data
 * works only in CASE_1. Stored buffers come from class_data_lib.PtrToFormatData, and clear
 * releases them with DSH_Malloc.FreeMemory. decode_dataitem fills an array from a DSHMSG and
 * recurses into nested lists.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    public class TDATA_ITEM : IDisposable
    {
        public const int CASE_1 = 0;
        public const int CASE_2 = 1;
        public const int CASE_3 = 2;

        public int format;
        public int size;
        public IntPtr value;

        /// <summary>
        /// Defaults to CASE_1, so a fresh item accepts set_data without a set_case call.
        /// </summary>
        public int link_case = CASE_1;
        /// <summary>
        /// link_size is the capacity limit for CASE_2 and link_count the number of entries filled;
        /// link_list grows one slot per added entry.
        /// </summary>
        public int link_size;
        public int link_pos;
        public int link_count;
        public TDATA_ITEM[] link_list;

        /// <summary>
        /// CASE_3 counterparts of link_size, link_count and link_list.
        /// </summary>
        public int linkx_size;
        public int linkx_count;
        public TOBJ_PARA[] linkx_list;

        private bool disposed = false;

        public TDATA_ITEM() { }

        public TDATA_ITEM(int format, int size, IntPtr value)
        {
            set_data(format, size, value);
        }

        ~TDATA_ITEM() { Dispose(); }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public void clear()
        {
            // An empty CASE_1 item has nothing to free, so it returns before any field is reset.
            if (link_case == CASE_1 && value == IntPtr.Zero) return;

            switch (link_case)
            {
                case CASE_1:
                    DSH_Malloc.FreeMemory(value);
                    value = IntPtr.Zero;
                    break;

                case CASE_2:
                    // Frees each child's value buffer, then drops the array.
                    for (int i = 0; i < link_count; i++)
                    {
                        DSH_Malloc.FreeMemory(link_list[i].value);
                        link_list[i].value = IntPtr.Zero;
                    }

                    link_list = null;
                    break;

                case CASE_3:
                    for (int i = 0; i < linkx_count; i++)
                    {
                        DSH_Malloc.FreeMemory(linkx_list[i].val_data.value);
                        linkx_list[i].val_data.value = IntPtr.Zero;
                    }

                    linkx_list = null;
                    break;
            }

            // Returning to CASE_1 lets the item be reused with set_data.
            link_case = CASE_1;
            format = 0;
            size = 0;

            link_size = 0;
            link_count = 0;

            linkx_size = 0;
            linkx_count = 0;
        }

        public void set_case_1() { link_case = CASE_1; }

        public void set_case_2(int size)
        {
            link_case = CASE_2;
            link_size = size;
            // The array starts empty; the capacity is enforced by link_size, not by the array
            // length.
            link_list = new TDATA_ITEM[0];
        }

        public void set_case_3(int size)
        {
            link_case = CASE_3;
            linkx_size = size;
            linkx_list = new TOBJ_PARA[0];
        }

        public int set_data(int format, int size, IntPtr value)
        {
            // Returns -1 with no field changed when the item is not in CASE_1, the pointer is zero
            // or the format is ICODE_L.
            if (link_case != CASE_1 || value == IntPtr.Zero || format == HSMS.ICODE_L) return -1;

            this.format = format;
            this.size = size;
            // Stores the pointer returned by PtrToFormatData, not the caller's pointer.
            this.value = class_data_lib.PtrToFormatData(value, format, size, 5572);

            return 0;
        }

        public void set_data(string value)
        {
            // A null string becomes an empty one, so the size passed is 0.
            if (value == null) value = "";

            // The string goes into a temporary buffer that is freed after set_data stores its own
            // result; set_data's return code is discarded.
            IntPtr temp = DSH_Malloc.StrToTasmMem(value, 1351);
            set_data(HSMS.ICODE_A, value.Length, temp);
            DSH_Malloc.FreeMemory(temp);
        }

        public int add_link_data(int format, int size, IntPtr value)
        {
            if (link_case != CASE_2 || value == IntPtr.Zero || format == HSMS.ICODE_L) return -1;

            // With link_size 0 every add fails; with link_size 2, two adds succeed and the third
            // returns -1.
            if (link_size == 0 || link_count >= link_size) return -1;

            if (link_list == null) link_list = new TDATA_ITEM[0];

            Array.Resize(ref link_list, link_count + 1);

            link_list[link_count] = new TDATA_ITEM();
            link_list[link_count].format = format;
            link_list[link_count].size = size;
            link_list[link_count].value = class_data_lib.PtrToFormatData(value, format, size, 5526);

            link_count++;

            return 0;
        }

        public int add_link_data(string value)
        {
            if (value == null) value = "";

            IntPtr temp = DSH_Malloc.StrToTasmMem(value, 1351);
            int ret = add_link_data(HSMS.ICODE_A, value.Length, temp);
            DSH_Malloc.FreeMemory(temp);

            return ret;
        }

        public int add_link_para(TOBJ_PARA para)
        {
            if (para == null) return -1;

            // The same capacity rule applies: linkx_size caps how many parameters can be added.
            if (linkx_size == 0 || linkx_count >= linkx_size) return -1;

            if (linkx_list == null)
            {
                linkx_list = new TOBJ_PARA[0];
                linkx_count = 0;
            }

            Array.Resize(ref linkx_list, linkx_count + 1);

            linkx_list[linkx_count] = new TOBJ_PARA();
            linkx_list[linkx_count].name = para.name;
            linkx_list[linkx_count].val_data = new TDATA_ITEM();

            // The parameter's value goes through copy, so nested lists are rebuilt in the new
            // entry.
            copy(ref linkx_list[linkx_count].val_data, para.val_data);

            linkx_count++;

            return 0;
        }

        /// <summary>
        /// Returns -1 for a null source and creates the destination when it is null. Because ret
        /// starts at -1, a CASE_2 or CASE_3 source with no entries also returns -1.
        /// </summary>
        public static int copy(ref TDATA_ITEM dst_info, TDATA_ITEM src_info)
        {
            if (src_info == null) return -1;

            if (dst_info == null) dst_info = new TDATA_ITEM();

            int ret = -1;
            // The mode is set first, so set_data's CASE_1 check passes and the add methods see the
            // right mode.
            dst_info.link_case = src_info.link_case;

            switch (src_info.link_case)
            {
                case CASE_1:
                    ret = dst_info.set_data(src_info.format, src_info.size, src_info.value);
                    break;

                case CASE_2:
                    dst_info.size = src_info.size;
                    dst_info.link_size = src_info.link_size;
                    dst_info.link_list = new TDATA_ITEM[0];

                    for (int i = 0; i < src_info.link_count; i++)
                    {
                        ret = dst_info.add_link_data(src_info.link_list[i].format, src_info.link_list[i].size, src_info.link_list[i].value);

                        // Stops at the first failed add, leaving the entries copied so far.
                        if (ret < 0)
                            break;
                    }

                    break;

                case CASE_3:
                    dst_info.size = src_info.size;
                    dst_info.linkx_size = src_info.linkx_size;
                    dst_info.linkx_list = new TOBJ_PARA[0];

                    for (int i = 0; i < src_info.linkx_count; i++)
                    {
                        ret = dst_info.add_link_para(src_info.linkx_list[i]);

                        if (ret < 0)
                            break;
                    }

                    break;
            }

            return ret;
        }

        /// <summary>
        /// Reads size items from smsg into list. A non-zero format is read through D_GetItem into
        /// buff, and its return value is the byte count. Format 0 marks a list header: D_GetITEM_L
        /// gives the child count, and the method recurses into the child array. Returns 0 on
        /// success or the first negative code.
        /// </summary>
        public static int decode_dataitem(ref DSHMSG smsg, IntPtr buff, int BUFF_SIZE, TDATA_ITEM[] list, int size)
        {
            int ret = 0;

            for (int i = 0; i < size; i++)
            {
                list[i] = new TDATA_ITEM();

                int temp = list[i].format = smsg.next;

                if (temp != 0)
                {
                    ret = HSMS.D_GetItem(ref smsg, temp, buff, BUFF_SIZE);

                    if (ret < 0)
                        break;

                    list[i].size = ret;

                    // A zero-length item keeps value as IntPtr.Zero.
                    if (ret > 0)
                        list[i].value = class_data_lib.PtrToFormatData(buff, temp, ret, 5528);
                }
                else
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);

                    if (ret < 0)
                        break;

                    list[i].link_case = CASE_2;
                    list[i].link_size = ret;
                    // The count equals the capacity because the recursion fills every slot.
                    list[i].link_count = ret;
                    list[i].link_list = new TDATA_ITEM[ret];

                    if (ret > 0)
                    {
                        ret = decode_dataitem(ref smsg, buff, BUFF_SIZE, list[i].link_list, ret);

                        if (ret < 0)
                            break;
                    }
                }
            }

            // A final positive byte or child count is turned into 0 so callers see success.
            if (ret > 0) ret = 0;

            return ret;
        }
    }
}
