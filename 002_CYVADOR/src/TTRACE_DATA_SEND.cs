using System;

namespace CYVADOR
{
    // GPR DATA Send
    public class TTRACE_DATA_SEND
    {
        //GPR ID
        public uint svid;
        //SV format - 0:array
        public int fmt;
        //array 경우 size -1:variable length array(Blob, Fixed String)
        public int asize;
        //장비 내부 저장 포인터
        public IntPtr val_ptr;
        // fmt=0이면 연속된 포인터 연결 size
        public int next_size;
        //fmt=0이면 다음 연결된 연속된 포인터 연결
        public TTRACE_DATA_SEND[] next_link;
        /// <summary>
        /// Frees native memory for leaf values (fmt != 0). For fmt == 0, walks next_link and frees
        /// the leaves inside it. Then resets every field so a repeated call frees nothing.
        /// </summary>
        public void clear()
        {
            if (this.fmt != 0)
            {
                if (this.val_ptr != System.IntPtr.Zero)
                {
                    PRILAVEL_Malloc.FreeMemory(val_ptr);
                }
            }
            else
            {
                //next link contents free
                clear_next_link(next_link, next_size);
            }
            this.svid = 0;
            this.fmt = 0;
            this.asize = 0;
            this.val_ptr = System.IntPtr.Zero;
            this.next_size = 0;
            this.next_link = null;
        }

        /// <summary>
        /// Frees the native value pointers of the first next_size entries, recursing into nested
        /// fmt == 0 entries. The entries themselves are not reset, and each element must be
        /// non-null.
        /// </summary>
        private void clear_next_link(TTRACE_DATA_SEND[] next_list,int next_size)
        {
            int i;
            for (i = 0; i < next_size; i++)
            {
                if (next_list[i].fmt == 0)
                {
                    clear_next_link(next_list[i].next_link, next_list[i].next_size);
                }
                else
                {
                    if (next_list[i].val_ptr != System.IntPtr.Zero)
                    {
                        PRILAVEL_Malloc.FreeMemory(next_list[i].val_ptr);
                    }
                }
            }
        }
    }
}
