/*
 * Keeps per-transaction records in a table of 1024 slots, with the free slots linked as a list in
 * index_tab. get_free_tab_index takes the head of that list, and put_mgr_tab stores a
 * TMSG_MGR_INFO in a slot that was taken. free_tab disposes that record and appends the slot at
 * the tail, so slots are reused in FIFO order. A separate hash maps a trid to a slot number, and a
 * lookup removes the mapping. Disposing a record frees its smsg and rmsg through
 * HSMS_LIB.free_DSHMSG.
 */
using System;
using System.Threading;

namespace CYVADOR
{
    public class TMSG_MGR_INFO : IDisposable
    {
        public int attr;
        public int state;
        public int trid;
        public int end_status;
        public int block_mode;
        public class_CALLBACK.callback_send callback;
        public class_CALLBACK.callback_send_rsp callback_rsp;
        public class_CALLBACK.callback_rsp_end callback_rsp_end;
        public DSHMSG smsg;
        public IntPtr upara;
        public DSHMSG rmsg;
        public IntPtr u_rmsg;
        public ManualResetEvent mr_event;
        public IntPtr status_ptr;
        bool disposed;

        /// <summary>
        /// The finalizer frees the messages when Dispose is never called; SuppressFinalize and the
        /// disposed flag keep them from being freed twice.
        /// </summary>
        ~TMSG_MGR_INFO() { Dispose(); }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        public void clear()
        {
            HSMS_LIB.free_DSHMSG(ref this.smsg);
            HSMS_LIB.free_DSHMSG(ref this.rmsg);
        }

        public static int copy(ref TMSG_MGR_INFO dst, TMSG_MGR_INFO src)
        {
            if (src == null)
            {
                return -1;	// error
            }
            // Assigns the reference, not a copy: the table and the caller share one object, and
            // free_tab disposes it for both.
            dst = src;
            return 0;
        }
    }

    public class TMGR_MASTER
    {
        private static int MAX_COUNT = 1024;
        public TMSG_MGR_INFO[] smgr_tab = new TMSG_MGR_INFO[MAX_COUNT];
        /// <summary>
        /// Per-slot link: the next free index, -1 at the list tail, or -2 while the slot is handed
        /// out.
        /// </summary>
        private int[] index_tab = new int[MAX_COUNT];

        private class_hash_bin hash_tab = new class_hash_bin();

        private int top_ptr;
        private int bottom_ptr;
        public int free_count;

        private Object syncObject = new Object();

        private void get_mutex()
        {
            Monitor.Enter(syncObject);
        }
        private void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
        /// <summary>
        /// Must run before any other call. Afterwards index_tab holds 1, 2, ..., 1023, -1, with
        /// top_ptr 0 and bottom_ptr 1023, so the first get_free_tab_index returns 0 and moves
        /// top_ptr to 1.
        /// </summary>
        public void init()
        {
            free_count = MAX_COUNT;
            top_ptr = 0;
            bottom_ptr = MAX_COUNT - 1;
            for (int i = 0; i < MAX_COUNT - 1; i++)
            {
                index_tab[i] = i + 1;
            }
            index_tab[MAX_COUNT - 1] = -1;
        }

        //	external call
        public int get_free_tab_index()
        {
            int index = 0;

            get_mutex();

            if (free_count == 0)
            {
                index = -1;
            }
            else
            {
                index = top_ptr;
                top_ptr = index_tab[index];
                free_count--;
                index_tab[index] = -2;
                if (free_count == 0)
                {
                    // An empty list has bottom_ptr -1; the next free_tab starts the list again
                    // from the freed slot.
                    bottom_ptr = -1;
                }
            }

            rls_mutex();
            return index;
        }

        //	external call
        public void free_tab(int index)
        {
            // index must have been returned by get_free_tab_index and filled by put_mgr_tab, since
            // the stored record is disposed here.
            get_mutex();

            if (free_count == 0)
            {
                bottom_ptr = index;
                top_ptr = index;
            }
            else
            {
                index_tab[bottom_ptr] = index;
                bottom_ptr = index;
            }
            index_tab[index] = -1;
            free_count++;
            smgr_tab[index].Dispose();

            rls_mutex();
        }

        //	external call
        public int put_mgr_tab(int index, TMSG_MGR_INFO info)
        {

            // The range and -2 checks run before the lock is taken; the result is -1 for a bad or
            // unallocated index and 0 otherwise.
            if (index < 0 || index >= MAX_COUNT)
            {
                return (-1);
            }
            //index_tab[index] != -2 means the slot was not handed out
            //(it is allocated only when get_free_tab_index is called)
            if (index_tab[index] != -2)
            {
                return (-1);
            }
            int rdata = 0;
            get_mutex();
            TMSG_MGR_INFO.copy(ref smgr_tab[index], info);
            rls_mutex();

            return rdata;
        }

        //	external call
        public TMSG_MGR_INFO get_mgr_tab(int index)
        {

            if (index < 0 || index >= MAX_COUNT)
            {
                return (null);
            }
            return smgr_tab[index];
        }

        //	external call

        public void put_mgrx_by_trid(int trid, int mgrx)
        {
            hash_tab.put_x_id(trid, (uint)mgrx);
        }
        //	external call

        public int get_mgrx_by_trid(int trid)
        {
            UInt32 mgrx = 0;

            // A successful lookup also deletes the mapping, so asking again for the same trid
            // returns -1.
            if (hash_tab.get_x_id(trid, ref mgrx))
            {
                hash_tab.del_hash_x_id_tab(trid);
                return (int)mgrx;
            }
            return (-1);
        }

        public void del_hash_trid(int trid)
        {
            hash_tab.del_hash_x_id_tab(trid);
        }
        public int get_free_count()
        {
            return (free_count);
        }
    }
}
