/*
 * Holds one SECS data item as either a single value in unmanaged memory, a list of plain items, or
 * a list of named parameters. A set_case call picks the shape, and set_data, add_link_data or
 * add_link_para then fill it. Each of these copies the caller's data through PtrToFormatData, so
 * the caller keeps and frees its own buffer. clear frees the copies and resets the item to an
 * empty single value, copy builds a deep copy, and decode_dataitem reads items from a received
 * message into an array, nesting lists as they occur.
 */
using System;
using System.Collections.Generic;

namespace CYVADOR
{
    /// <summary>
    /// Data item whose shape is set by link_case. CASE_1 holds a single value. CASE_2 holds plain
    /// items, capped at link_size. CASE_3 holds named parameters, capped at linkx_size. value
    /// points to unmanaged memory released through PRILAVEL_Malloc.
    /// </summary>
    public class TDATA_ITEM : IDisposable
    {
        public const int CASE_1 = 0;       // (format, size, value)
        public const int CASE_2 = 1;       // set LIST (format F_L)
        public const int CASE_3 = 2;       // set LIST (format F_L) for Link-para
        /// <summary>
        /// Starts at 0, which is CASE_1, so a new item accepts set_data until set_case_2 or
        /// set_case_3 is called.
        /// </summary>
        public int link_case;

        public int format;
        public int size;
        public IntPtr value;


        /// <summary>
        /// link_size caps add_link_data, while link_count counts the entries actually added; clear
        /// frees exactly link_count entries.
        /// </summary>
        public int link_size;             // count of item
        public int link_pos;              // current count
        public int link_count;           // current used item count
        public TDATA_ITEM[] link_list;          // for format L

        // for Link-para
        public int linkx_size;         /* count of item */
        public int linkx_count;        /* current count */
        public TOBJ_PARA[] linkx_list;

        /// <summary>
        /// Makes Dispose run clear only once, whether it is called directly or by the finalizer.
        /// </summary>
        private bool disposed = false;

        public TDATA_ITEM()
        {
        }

        public TDATA_ITEM(int format, int size, IntPtr value)
        {
            set_data(format, size, value);
        }

        /// <summary>
        /// Frees the unmanaged memory if the item is dropped without a call to Dispose.
        /// </summary>
        ~TDATA_ITEM()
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

        // free the inner of TDATA_ITEM
        public void clear()
        {
            int i;

            // A single value without memory has nothing to free, so its fields are left as they
            // are.
            if (link_case == CASE_1 && value == IntPtr.Zero)
            {
                return;
            }

            switch (link_case)
            {
                // single value
                case CASE_1:

                    PRILAVEL_Malloc.FreeMemory(value);
                    value = IntPtr.Zero;

                    break;

                // link list
                case CASE_2:
                    // Only the value of each added entry is freed, and then the array is dropped.
                    for (i = 0; i < link_count; ++i)
                    {
                        PRILAVEL_Malloc.FreeMemory(link_list[i].value);
                        link_list[i].value = IntPtr.Zero;
                    }
                    link_list = null;

                    break;

                case CASE_3:
                    for (i = 0; i < linkx_count; ++i)
                    {
                        PRILAVEL_Malloc.FreeMemory(linkx_list[i].val_data.value);
                        linkx_list[i].val_data.value = IntPtr.Zero;
                    }
                    linkx_list = null;

                    break;
            }

            // Afterwards the item is an empty single value again, ready for set_data.
            link_case = CASE_1;
            format = 0;
            size = 0;
            link_size = 0;
            link_count = 0;
            linkx_size = 0;
            linkx_count = 0;
        }

        public void set_case_1()
        {
            link_case = CASE_1;
        }

        /// <summary>
        /// Starts an empty list with capacity size; a size of 0 makes every add_link_data call
        /// return -1.
        /// </summary>
        public void set_case_2(int size)
        {
            link_case = CASE_2;
            link_size = size;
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
            // Returns -1 for a list-shaped item, a null pointer or format F_L, and changes nothing
            // in those cases.
            if (link_case != CASE_1)
            {
                return -1;
            }
            if (value == IntPtr.Zero)
            {
                return -1;
            }
            if (format == (int)F_FORMAT.F_L)
            {
                return -1;
            }

            this.format = format;
            this.size = size;
            // The data is copied, so the caller still owns value and must free it.
            this.value = class_data_lib.PtrToFormatData(value, format, size, 5572);

            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }

        /// <summary>
        /// A null string is stored as empty, and size is the string's character count. The
        /// temporary unmanaged buffer is freed right after set_data has copied it, and set_data's
        /// result is not passed on.
        /// </summary>
        public void set_data(string value)
        {
            IntPtr pval;

            if (value == null)
            {
                value = "";
            }

            pval = PRILAVEL_Malloc.StrToTasmMem(value, 1351);
            set_data((int)F_FORMAT.F_A, value.Length, pval);
            PRILAVEL_Malloc.FreeMemory(pval);
        }

        // link list item for case_2
        public int add_link_data(int format, int size, IntPtr value)
        {
            if (link_case != CASE_2)
            {
                return -1;
            }
            if (value == IntPtr.Zero)
            {
                return -1;
            }
            if (format == (int)F_FORMAT.F_L)
            {
                return -1;
            }

            // Capacity check: with link_size 3, the fourth call returns -1.
            if (link_size == 0 || link_count >= link_size)
            {
                return -1;
            }

            if (link_list == null)
            {
                link_list = new TDATA_ITEM[0];
            }

            // The array grows by one per added entry, so its length equals link_count after the
            // increment.
            Array.Resize(ref link_list, link_count + 1);

            link_list[link_count] = new TDATA_ITEM();

            link_list[link_count].format = format;
            link_list[link_count].size = size;
            link_list[link_count].value = class_data_lib.PtrToFormatData(value, format, size, 5526);

            link_count++;

            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }

        public int add_link_data(string value)
        {
            IntPtr pval;

            if (value == null)
            {
                value = "";
            }

            pval = PRILAVEL_Malloc.StrToTasmMem(value, 1351);

            int rtcd = add_link_data((int)F_FORMAT.F_A, value.Length, pval);

            PRILAVEL_Malloc.FreeMemory(pval);

            return rtcd;
        }

        // for case 3 link_para
        public int add_link_para(TOBJ_PARA para)
        {
            // Checks only the capacity of the parameter list, not link_case. The name is shared
            // and val_data is deep-copied, so the caller may dispose para afterwards.
            if (para == null)
            {
                return -1;
            }

            if (linkx_size == 0 || linkx_count >= linkx_size)
            {
                return -1;
            }

            if (linkx_list == null)
            {
                linkx_list = new TOBJ_PARA[0];
                linkx_count = 0;
            }

            Array.Resize(ref linkx_list, linkx_count + 1);

            linkx_list[linkx_count] = new TOBJ_PARA();
            linkx_list[linkx_count].name = para.name;
            linkx_list[linkx_count].val_data = new TDATA_ITEM();

            copy(ref linkx_list[linkx_count].val_data, para.val_data);

            linkx_count++;

            return (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
        }

        public static int copy(ref TDATA_ITEM dst_info, TDATA_ITEM src_info)
        {
            // Starts at -1, so a source with an unknown link_case, or a list with no entries,
            // returns -1 even though the shape was copied.
            int rtcd = -1;

            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TDATA_ITEM();
            }

            // link_case is set first so that set_data and add_link_data in the switch accept the
            // destination.
            dst_info.link_case = src_info.link_case;

            switch (src_info.link_case)
            {
                // single value
                case CASE_1:
                    rtcd = dst_info.set_data(src_info.format, src_info.size, src_info.value);
                    break;

                // link list
                case CASE_2:
                    dst_info.size = src_info.size;
                    dst_info.link_size = src_info.link_size;
                    dst_info.link_list = new TDATA_ITEM[0];
                    // Walks the link_count entries that src holds. The first failing add
                    // stops the copy, and its code is returned.
                    for (int i = 0; i < src_info.link_count; i++)
                    {
                        // Entries are added through add_link_data, which rejects F_L, so a source
                        // entry that is itself a list stops the copy with -1.
                        rtcd = dst_info.add_link_data(src_info.link_list[i].format,
                                        src_info.link_list[i].size,
                                        src_info.link_list[i].value);
                        if (rtcd < 0)
                            break;
                    }

                    break;

                // Link-para
                case CASE_3:
                    dst_info.size = src_info.size;
                    dst_info.linkx_size = src_info.linkx_size;
                    dst_info.linkx_list = new TOBJ_PARA[0];

                    for (int i = 0; i < src_info.linkx_count; i++)
                    {
                        rtcd = dst_info.add_link_para(src_info.linkx_list[i]);
                        if (rtcd < 0)
                        {
                            break;
                        }
                    }

                    break;
            }

            return rtcd;
        }

        /// <summary>
        /// Reads size top-level items from smsg into list[0] to list[size-1], taking each item's
        /// format from smsg.next. The result is the negative code of a failed read, 0 when the last
        /// read count was 0, and ECG_PRILAVEL_NORMAL otherwise. Items read before a failure stay in
        /// list.
        /// </summary>
        public static int decode_dataitem(ref DSHMSG smsg, IntPtr buff, int BUFF_SIZE, TDATA_ITEM[] list, int size)
        {
            int count = (int)RETURN_CODE.ECG_PRILAVEL_NORMAL, format;
            int top = 0;
            TDATA_ITEM item;

            // nested lists are decoded with explicit stacks; list items are collected as they are read
            Stack<TDATA_ITEM> owners = new Stack<TDATA_ITEM>();
            Stack<List<TDATA_ITEM>> items = new Stack<List<TDATA_ITEM>>();
            // remain holds, for each open list, how many children are still to be read. Example:
            // L,2 {A, L,0} pushes 2. The A child drops it to 1, and the empty list drops it to 0
            // and pushes its own 0. The next two passes close the inner list with no entries and
            // the outer list with two entries.
            Stack<int> remain = new Stack<int>();

            while (true)
            {
                if (owners.Count == 0)
                {
                    if (top >= size)
                        break;
                    item = new TDATA_ITEM();
                    list[top++] = item;
                }
                else if (remain.Peek() == 0)
                {
                    // A list whose children have all been read is closed, and its collected
                    // children become link_list and link_count.
                    remain.Pop();
                    item = owners.Pop();
                    item.link_list = items.Pop().ToArray();
                    item.link_count = item.link_list.Length;
                    continue;
                }
                else
                {
                    remain.Push(remain.Pop() - 1);
                    item = new TDATA_ITEM();
                    items.Peek().Add(item);
                }

                format = item.format = smsg.next;

                if (format != (int)F_FORMAT.F_L)
                {
                    // D_GetItem copies the item into buff and returns its size; a size of 0 leaves
                    // value as IntPtr.Zero.
                    count = HSMS.D_GetItem(ref smsg, format, buff, BUFF_SIZE);
                    if (count < 0)
                        break;

                    item.size = count;
                    if (count > 0)
                    {
                        item.value = class_data_lib.PtrToFormatData(buff, format, count, 5528);
                    }
                }
                else // if format == F_L, then LINK_ITEM set
                {
                    // For a list only the header is read here; its children are read in the passes
                    // that follow.
                    count = HSMS.D_GetITEM_L(ref smsg);
                    if (count < 0)
                        break;
                    item.link_case = CASE_2;
                    // link_size records the count announced in the message, while link_count is
                    // later set to the number of children actually read.
                    item.link_size = count;
                    owners.Push(item);
                    items.Push(new List<TDATA_ITEM>());
                    remain.Push(count);
                }
            }

            // After a failed read, lists still open are closed with the children read so far.
            while (owners.Count > 0)
            {
                item = owners.Pop();
                item.link_list = items.Pop().ToArray();
                item.link_count = item.link_list.Length;
            }

            if (count > 0)
            {
                count = (int)RETURN_CODE.ECG_PRILAVEL_NORMAL;
            }

            return count;
        }
    }
}
