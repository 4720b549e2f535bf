/*
 * Keeps a fixed-capacity table of records keyed by string id, together with the record and
 * location-history types it stores and a set of structs that each hold callback delegates.
 * class_SUBST maps each id to an array slot through class_hash_string and keeps unused slots on a
 * linked free list threaded through index_id_list. All of its changes are guarded by one static
 * Monitor lock that every instance shares. Its set and get copy TSUBST_INFO contents into or out
 * of the stored slot object, so callers work on their own copies, while get_TSUBST_INFO returns
 * the stored object itself. Each TSUBST_INFO carries an array of TSUBST_LOC_HIST entries, and the
 * copy routines duplicate that array entry by entry.
 */
using System;
using System.Threading;
using System.Windows.Forms;

namespace CYVADOR
{
    #region API Classes

    /// <summary>
    /// Holds only nested types: an enum and a series of plain structs; it has no fields or
    /// behaviour of its own.
    /// </summary>
    public class class_struct
    {
        public class_struct(){}
        public enum E_MEM_KIND { SECS = 9101, SECS2 = 9102 }

        /// <summary>
        /// Every struct in this series has the same shape: a uint upara, an IntPtr cb_ptr, and two
        /// delegates from class_CALLBACK, one stored as callback_app and one as callback_class. In
        /// most of them, the struct named for a message number holds delegate types named for the
        /// next function number, for example TS1F11_save holds callback_S1F12. Nothing in this file
        /// reads or writes these fields.
        /// </summary>
        public struct TS1F11_save
        { public uint    upara;
          public IntPtr  cb_ptr;
          public class_CALLBACK.callback_S1F12 callback_app;
          public class_CALLBACK.callback_S1F12_ptr callback_class;
        };
        public struct TS1F15_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S1F16 callback_app;
          public class_CALLBACK.callback_S1F16_ptr callback_class;
        };
        public struct TS1F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S1F18 callback_app;
          public class_CALLBACK.callback_S1F18_ptr callback_class;
        };
        public struct TS1F3_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S1F4 callback_app;
          public class_CALLBACK.callback_S1F4_ptr callback_class;
        };
        public struct TS2F13_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F14 callback_app;
          public class_CALLBACK.callback_S2F14_ptr callback_class;
        };
        public struct TS2F15_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F16 callback_app;
          public class_CALLBACK.callback_S2F16_ptr callback_class;
        };
        public struct TS2F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F18 callback_app;
          public class_CALLBACK.callback_S2F18_ptr callback_class;
        };
        public struct TS2F23_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F24 callback_app;
          public class_CALLBACK.callback_S2F24_ptr callback_class;
        };
        public struct TS2F29_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F30 callback_app;
          public class_CALLBACK.callback_S2F30_ptr callback_class;
        };
        public struct TS2F31_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F32 callback_app;
          public class_CALLBACK.callback_S2F32_ptr callback_class;
        };
        /// <summary>
        /// This struct, TS2F35_save, TS6F1_save and TTYPE_ACK_save break the numbering pattern and
        /// use the shared callback_ack and callback_ack_ptr delegate types instead.
        /// </summary>
        public struct TS2F33_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_ack callback_app;
          public class_CALLBACK.callback_ack_ptr callback_class;
        };
        public struct TS2F35_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_ack callback_app;
          public class_CALLBACK.callback_ack_ptr callback_class;
        };
        public struct TS2F37_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F38 callback_app;
          public class_CALLBACK.callback_S2F38_ptr callback_class;
        };
        public struct TS2F41_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F42 callback_app;
          public class_CALLBACK.callback_S2F42_ptr callback_class;
        };
        public struct TS2F43_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F44 callback_app;
          public class_CALLBACK.callback_S2F44_ptr callback_class;
        };
        public struct TS2F45_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F46 callback_app;
          public class_CALLBACK.callback_S2F46_ptr callback_class;
        };
        public struct TS2F47_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F48 callback_app;
          public class_CALLBACK.callback_S2F48_ptr callback_class;
        };
        public struct TS2F49_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S2F50 callback_app;
          public class_CALLBACK.callback_S2F50_ptr callback_class;
        };
       public struct TS3F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S3F18 callback_app;
          public class_CALLBACK.callback_S3F18_ptr callback_class;
        };
        public struct TS3F25_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S3F26 callback_app;
          public class_CALLBACK.callback_S3F26_ptr callback_class;
        };
        public struct TS3F23_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S3F24 callback_app;
          public class_CALLBACK.callback_S3F24_ptr callback_class;
        };
        public struct TS3F27_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S3F28 callback_app;
          public class_CALLBACK.callback_S3F28_ptr callback_class;
        };
           public struct TS5F1_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S5F2 callback_app;
          public class_CALLBACK.callback_S5F2_ptr callback_class;
        };
        public struct TS5F3_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S5F4 callback_app;
          public class_CALLBACK.callback_S5F4_ptr callback_class;
        };
        public struct TS5F5_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S5F6 callback_app;
          public class_CALLBACK.callback_S5F6_ptr callback_class;
        };
         /// <summary>
         /// Besides the usual fields, this struct carries a uint ceid, and TS6F19_save below
         /// carries a uint rpid. These are the only structs in the series with an extra field.
         /// </summary>
         public struct TS6F11_save
        { public uint         upara;
          public uint   ceid;
          public IntPtr       cb_ptr;
          public class_CALLBACK.callback_S6F12 callback_app;
          public class_CALLBACK.callback_S6F12_ptr callback_class;
        };
        public struct TS6F15_save
        { public uint         upara;
          public IntPtr       cb_ptr;
          public class_CALLBACK.callback_S6F16 callback_app;
          public class_CALLBACK.callback_S6F16_ptr callback_class;
        };
        public struct TS6F19_save
        { public uint         upara;
          public uint   rpid;
          public IntPtr       cb_ptr;
          public class_CALLBACK.callback_S6F20 callback_app;
          public class_CALLBACK.callback_S6F20_ptr callback_class;
        };
        public struct TS6F23_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S6F24 callback_app;
          public class_CALLBACK.callback_S6F24_ptr callback_class;
        };
         public struct TS6F1_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_ack callback_app;
          public class_CALLBACK.callback_ack_ptr callback_class;
        };
        public struct TTYPE_ACK_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_ack callback_app;
          public class_CALLBACK.callback_ack_ptr callback_class;
        };


        public struct TS7F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F18 callback_app;
          public class_CALLBACK.callback_S7F18_ptr callback_class;
        };
        public struct TS7F19_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F20 callback_app;
          public class_CALLBACK.callback_S7F20_ptr callback_class;
        };
        public struct TS7F1_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F2 callback_app;
          public class_CALLBACK.callback_S7F2_ptr callback_class;
        };
        public struct TS7F23_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F24 callback_app;
          public class_CALLBACK.callback_S7F24_ptr callback_class;
        };
        public struct TS7F25_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F26 callback_app;
          public class_CALLBACK.callback_S7F26_ptr callback_class;
        };
        public struct TS7F27_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F28 callback_app;
          public class_CALLBACK.callback_S7F28_ptr callback_class;
        };
        public struct TS7F29_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F30 callback_app;
          public class_CALLBACK.callback_S7F30_ptr callback_class;
        };
        public struct TS7F3_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F4 callback_app;
          public class_CALLBACK.callback_S7F4_ptr callback_class;
        };
        public struct TS7F5_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S7F6 callback_app;
          public class_CALLBACK.callback_S7F6_ptr callback_class;
        };
        public struct TS10F1_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S10F2 callback_app;
          public class_CALLBACK.callback_S10F2_ptr callback_class;
        };
        public struct TS10F3_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S10F4 callback_app;
          public class_CALLBACK.callback_S10F4_ptr callback_class;
        };
        public struct TS10F5_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S10F6 callback_app;
          public class_CALLBACK.callback_S10F6_ptr callback_class;
        };
        public struct TS15F5_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F6 callback_app;
          public class_CALLBACK.callback_S15F6_ptr callback_class;
        };
        public struct TS15F3_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F4 callback_app;
          public class_CALLBACK.callback_S15F4_ptr callback_class;
        };
        public struct TS15F9_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F10 callback_app;
          public class_CALLBACK.callback_S15F10_ptr callback_class;
        };
        public struct TS15F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F18 callback_app;
          public class_CALLBACK.callback_S15F18_ptr callback_class;
        };
        public struct TS15F13_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F14 callback_app;
          public class_CALLBACK.callback_S15F14_ptr callback_class;
        };
        public struct TS15F7_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S15F8 callback_app;
          public class_CALLBACK.callback_S15F8_ptr callback_class;
        };
        public struct TS14F9_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S14F10 callback_app;
          public class_CALLBACK.callback_S14F10_ptr callback_class;
        };
        public struct TS14F11_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S14F12 callback_app;
          public class_CALLBACK.callback_S14F12_ptr callback_class;
        };
        public struct TS16F5_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F6 callback_app;
          public class_CALLBACK.callback_S16F6_ptr callback_class;
        };
        public struct TS16F27_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F28 callback_app;
          public class_CALLBACK.callback_S16F28_ptr callback_class;
        };
        public struct TS16F15_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F16 callback_app;
          public class_CALLBACK.callback_S16F16_ptr callback_class;
        };
        public struct TS16F17_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F18 callback_app;
          public class_CALLBACK.callback_S16F18_ptr callback_class;
        };
        public struct TS16F21_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F22 callback_app;
          public class_CALLBACK.callback_S16F22_ptr callback_class;
        };
        public struct TS16F11_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F12 callback_app;
          public class_CALLBACK.callback_S16F12_ptr callback_class;
        };
        public struct TS16F19_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_S16F20 callback_app;
          public class_CALLBACK.callback_S16F20_ptr callback_class;
        };
        /// <summary>
        /// The same shape again, keyed to the callback_send_request delegate types rather than a
        /// numbered message.
        /// </summary>
        public struct TSendReq_save
        { public uint      upara;
          public IntPtr    cb_ptr;
          public class_CALLBACK.callback_send_request callback_app;
          public class_CALLBACK.callback_send_request_ptr callback_class;
        };

    }

     /// <summary>
     /// Fixed-size store of TSUBST_INFO records, with one array slot per id. A slot index is found
     /// through hash_tab, taken from the free list on allocate_id and handed back to it on delete.
     /// substid_list mirrors which slots are in use, so the ids can be listed without walking the
     /// hash table.
     /// </summary>
     public class class_SUBST : IDisposable
    {
        private bool disposed = false;
        
        /// <summary>
        /// Static, so it is shared by every instance. set, delete and delete_all_id set it to 1,
        /// and nothing in this file resets it to 0.
        /// </summary>
        public static int v_change = 0;
        
        public int max_count;                 //max record count
        public TSUBST_INFO[] subst_info_tab; //Array

        /// <summary>
        /// top_ptr is the head and bottom_ptr the tail of the free-slot list stored in
        /// index_id_list. Allocation takes slots from the head and delete appends them at the tail,
        /// so a freed slot is reused only after every slot that was already free. top_ptr is -1
        /// once the list has been used up.
        /// </summary>
        private int top_ptr;
        private int bottom_ptr;
        
        /// <summary>
        /// free_count and id_count move in opposite directions on allocate and delete, so while the
        /// table is intact their sum stays equal to max_count.
        /// </summary>
        private int free_count;
        public int id_count;
        /// <summary>
        /// For a free slot, the entry holds the index of the next free slot, with -1 marking the
        /// end of the list. For a slot in use, the entry is not read.
        /// </summary>
        public int[]   index_id_list;
        /// <summary>
        /// Holds the id stored in each slot, or null when the slot is free. get_id_list reads only
        /// this array.
        /// </summary>
        public string[]  substid_list;

        public class_hash_string hash_tab;

        /// <summary>
        /// One lock object for every class_SUBST instance. Monitor is re-entrant, so methods here
        /// that already hold the lock can call other locking methods on the same thread, as set and
        /// delete_all_id do.
        /// </summary>
        private static object syncObject = new object();
        public static void get_mutex() { Monitor.Enter(syncObject); }
        public static void rls_mutex() { Monitor.Exit(syncObject); }


        /// <summary>
        /// Builds the free list in slot order. For max_id 3, index_id_list becomes [1, 2, -1], with
        /// top_ptr 0, bottom_ptr 2 and free_count 3. The last-slot line needs max_id of at least 1,
        /// or the index is out of range.
        /// </summary>
        public class_SUBST(int max_id)
        {
            int i;
            
            max_count = max_id;
            subst_info_tab = new TSUBST_INFO[max_count];
            hash_tab = new class_hash_string();
            index_id_list = new int[max_count];
            this.substid_list = new string[max_count];

            for(i=0; i<max_count -1; i++)  index_id_list[i] = i+1;
            index_id_list[max_count-1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count -1;
            id_count = 0;
            free_count = max_count;
        }

        /// <summary>
        /// The finalizer runs the same teardown as Dispose. Dispose calls GC.SuppressFinalize, so
        /// an object already disposed does not run it again.
        /// </summary>
        ~class_SUBST()
        {
            Dispose();
        }
        /// <summary>
        /// Runs once, guarded by disposed. It removes every id through delete_all_id, then calls
        /// terminate_hash_tab and swaps index_id_list for an empty array, so the table cannot be
        /// used for allocation afterwards.
        /// </summary>
        public void Dispose()
        {
            if (disposed == false)
            {
                this.delete_all_id();
                this.hash_tab.terminate_hash_tab();
                this.index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

       //////////////////////////////////
        public int get_x(string id)
        {
            // Returns the slot index stored for id in hash_tab, or -1 when the id is unknown. It
            // takes no lock.
            int x = 0;
            if (this.hash_tab.get_id_x(id, ref x))
            {
                return x;
            }
            return -1;
        }
        
        /// <summary>
        /// Returns the stored object itself, not a copy, so changes made by the caller show up in
        /// the table. It returns null for an unknown id and takes no lock.
        /// </summary>
        public TSUBST_INFO get_TSUBST_INFO(string id)
        {
            int x = 0;
            if(!this.hash_tab.get_id_x(id, ref x))
            {
                return null;
            }
            return subst_info_tab[x];
        }


        /// <summary>
        /// Takes the head of the free list for a new id. For a fresh table of 3, the first call
        /// gets slot 0 and top_ptr moves to 1. The second gets slot 1 and top_ptr moves to 2. The
        /// third gets slot 2 and top_ptr becomes -1, with free_count 0.
        /// </summary>
        public int allocate_id(string id)
        {
            int x = 0;
            // A full table returns -1. An id that is already stored gets
            // its existing slot back and no counter changes.
            get_mutex();
            if (free_count == 0) { rls_mutex(); return -1; }

            if(hash_tab.get_id_x(id, ref x) == false)
            {        
                // The slot is registered in hash_tab first. Only if that succeeds are the free
                // list and the counters changed, so a failed insert returns -1 and leaves the
                // table as it was.
                if (hash_tab.put_x_id(top_ptr, id) == true) //hash list
                {
                    x = top_ptr;
                    top_ptr = index_id_list[x];
                    
                    free_count--;
                    id_count++;

                    // A new, empty record is made for the slot, with only its substid set. Callers
                    // such as set then fill it.
                    subst_info_tab[x] = new TSUBST_INFO();
                    subst_info_tab[x].substid = id;
                    
                    this.substid_list[x] = id;
                }
                else
                {
                    x = -1;
                }
            }

            rls_mutex();
            return x;
        }

        /// <summary>
        /// Stores a copy of src_info under id and returns 0, or -1 if a new slot cannot be
        /// allocated. It also writes id into src_info.substid, which changes the caller's object.
        /// </summary>
        public int set(string id, TSUBST_INFO src_info)
        {
            int res;
            
            get_mutex();

            src_info.substid = id;
            TSUBST_INFO info = get_TSUBST_INFO(id);
            if (info == null)
            {
                // allocate_id takes the same lock again. Monitor's re-entrancy lets this nested
                // call succeed while set already holds the lock.
                if (this.allocate_id(id) == -1) { rls_mutex(); return -1; }
                info = get_TSUBST_INFO(id);
            }
            else
            {
                info.clear();
            }
            // info is not null at this point, so copy clears and fills that same object in place
            // instead of making a new one. This is what makes the values land in the object held
            // by subst_info_tab.
            res = TSUBST_INFO.copy(ref info, src_info);

            v_change = 1;
            rls_mutex();
            return res;
        }

        /// <summary>
        /// Copies the stored record into dst_info, making a new TSUBST_INFO if dst_info is null,
        /// and returns 0. It returns -1 for an unknown id and leaves dst_info untouched. The caller
        /// gets its own copy, so changes to it do not reach the table.
        /// </summary>
        public int get(string id, ref TSUBST_INFO dst_info)
        {
            int res;
            get_mutex();

            TSUBST_INFO info = this.get_TSUBST_INFO(id);
            if (info == null)
            {
                res = -1;
            }
            else 
            {
                if(dst_info == null)
                {
                    dst_info = new TSUBST_INFO();
                }
                else
                {
                    dst_info.clear();
                }
                res = TSUBST_INFO.copy(ref dst_info, info);
            }

            rls_mutex();
            return res;
        }

        /// <summary>
        /// Returns 0 when the table is empty and -1 when it holds more ids than max_id. Otherwise
        /// it writes the ids into id_list and returns how many were written. These count checks run
        /// before the lock is taken.
        /// </summary>
        public int get_id_list(string[] id_list, int max_id)
        {
            int i;
            int x;

            x = 0;

            if (id_count == 0)
            {
                return 0;
            }
            if (id_count > max_id)
            {
                return -1;
            }
            if (id_list == null)
            {
                id_list = new string[max_count];
            }


            get_mutex();
            // Ids come out in slot order, not in the order they were added, because freed slots
            // are reused from the tail of the free list.
            for (i = 0; i < max_count; i++)
            {
                if (this.substid_list[i] != null)
                {
                    id_list[x++] = this.substid_list[i];
                    if (x == max_id)
                    {
                        break;
                    }
                }
            }
            rls_mutex();

            return x;
        }
      
        public int get_id_count()
        {
            return id_count;
        }

        /// <summary>
        /// Removes every stored id by calling delete on each one, which runs under the same lock
        /// through re-entrancy.
        /// </summary>
        public void delete_all_id()
        {
            get_mutex();

            for (int i = 0; i < max_count; i++)
            {
                if (subst_info_tab[i] != null)
                {
                    // Each delete also removes the hash entry and appends the slot to the free
                    // list. The table array is replaced only after this loop.
                    this.delete(subst_info_tab[i].substid);
                }
            }
            // Leaves an empty table with every slot free; Dispose uses
            // this as teardown.
            subst_info_tab = new TSUBST_INFO[max_count];
            
            id_count = 0;
            v_change = 1;

            rls_mutex();
        }
 
        /// <summary>
        /// Returns quietly when id is unknown. Otherwise it clears the record, frees the slot and
        /// removes the id from hash_tab.
        /// </summary>
        public void delete(string id)
        {
            TSUBST_INFO info;
            int x;

            get_mutex();
            x = this.get_x(id);
            if (x == -1) { rls_mutex(); return; }
            info = this.get_TSUBST_INFO(id);
            if (info == null) { rls_mutex(); return; }
            
            info.clear();
            subst_info_tab[x] = null;
            this.hash_tab.hash_tab_delete(x, id);
            // Appends x at the tail of the free list. For example, if slots 0 to 2 are all in use
            // with bottom_ptr 2 and top_ptr -1, deleting slot 1 sets index_id_list[2] = 1 and
            // index_id_list[1] = -1. Because the list was used up, top_ptr becomes 1, and
            // bottom_ptr becomes 1.
            index_id_list[bottom_ptr] = x;
            index_id_list[x] = -1;
            if (top_ptr == -1) top_ptr = x;

            this.substid_list[x] = null;

            bottom_ptr = x;
            free_count++;
            id_count--;

            v_change = 1;

            rls_mutex();
        }

    }

    /// <summary>
    /// One stored record: strings and int fields, plus a location history held in hist_list.
    /// hist_count, not hist_list.Length, is what the copy and clear loops here use as the number of
    /// history entries.
    /// </summary>
    public class TSUBST_INFO: IDisposable
    {
        public int index;
        public int state;

        public string name;
        public string substid;
        public string acquired_id;
        public string lotid;
        public string location;
        public string source;
        public string destination;
        public string batch_location;
        public string pos_in_batch;

        public int  id_status;
        public int  material_status;
        public int  proc_state;
        public int  subst_state;
        public int  loc_state;
        public int  usage;
        public int  type;

        public int hist_count;
        public TSUBST_LOC_HIST[] hist_list;

        private bool disposed = false;
        public TSUBST_INFO() {}
        /// <summary>
        /// Starts with only substid set. It then asks EngAPI.M_SUBST's get_TSUBST_INFO for the same
        /// id and, if a record is found, copies all of its fields in through copy.
        /// </summary>
        public TSUBST_INFO(string id)
        {
            this.substid = id;

            TSUBST_INFO tmp_info = CYVADOR.EngAPI.M_SUBST.get_TSUBST_INFO(id);
            if (tmp_info == null) return;
            this.copy(tmp_info);
            return;
        }
        ~TSUBST_INFO()
        {
            Dispose();
        }

        /// <summary>
        /// Clears the fields once and marks the object disposed. GC.SuppressFinalize keeps the
        /// finalizer from running it again.
        /// </summary>
        public void Dispose()
        {
            if (disposed == false)
            {
                this.clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Resets every field except name to null or 0, then empties the history. index is reset
        /// here, but the copy methods below do not copy index back.
        /// </summary>
        public void clear()
        {
            this.index = 0;
            this.state = 0;
            this.substid = null;
            this.acquired_id = null;
            this.lotid = null;
            this.location = null;
            this.source = null;
            this.destination = null;
            this.batch_location = null;
            this.pos_in_batch = null;
            this.id_status = 0;
            this.material_status = 0;
            this.proc_state = 0;
            this.subst_state = 0;
            this.loc_state = 0;
            this.usage = 0;
            this.type = 0;
            clear_hist_list();
        }


        /// <summary>
        /// Clears each of the first hist_count entries, then replaces hist_list with an empty array
        /// and sets hist_count to 0.
        /// </summary>
        public void clear_hist_list()
        {
            TSUBST_LOC_HIST info;

            if (this.hist_count > 0)
            {
                for (int x = 0; x < this.hist_count; x++)
                {
                    info = hist_list[x];
                    info.clear();
                }
            }
            this.hist_count = 0;
            this.hist_list = new TSUBST_LOC_HIST[0];
        }
        /// <summary>
        /// Overwrites this record from info, but takes its history from list and count instead of
        /// from info. It returns -1 only when info is null. list must hold at least count entries.
        /// A count of 0 or less leaves an empty history.
        /// </summary>
        public int set(TSUBST_INFO info, TSUBST_LOC_HIST[] list , int count)
        {
            if (info == null) return -1;

            this.clear();

            this.state = info.state;
            this.substid = info.substid;
            this.acquired_id = info.acquired_id;
            this.lotid = info.lotid;
            this.location = info.location;
            this.source = info.source;
            this.destination = info.destination;
            this.batch_location = info.batch_location;
            this.pos_in_batch = info.pos_in_batch;

            this.id_status = info.id_status;
            this.material_status = info.material_status;
            this.proc_state = info.proc_state;
            this.subst_state = info.subst_state;
            this.loc_state = info.loc_state;
            this.usage = info.usage;
            this.type = info.type;
            this.type = info.type;
            
            hist_count = count;
            if (hist_count > 0)
            {
                this.hist_list = new TSUBST_LOC_HIST[count];
                for (int i = 0; i < count; i++)
                {
                    this.hist_list[i] = new TSUBST_LOC_HIST();
                    TSUBST_LOC_HIST.copy(ref hist_list[i] , list[i]);
                }
            }
            else
            {
                this.hist_list = new TSUBST_LOC_HIST[0];

            }

            return 0;
        }
 
        /// <summary>
        /// Appends a copy of info to the history and returns 0, or returns -1 when info is null. A
        /// null hist_list is first replaced by an empty array.
        /// </summary>
        public int add_TSUBST_LOC_HIST(TSUBST_LOC_HIST info)
        {
            if (info == null) return -1;
            if (hist_list == null)
            {
                this.hist_list = new TSUBST_LOC_HIST[0];
                hist_count = 0;
            }
            // Grows the array to hist_count + 1 and writes at index hist_count. For example, with
            // 2 entries the array becomes length 3, the copy goes into index 2, and hist_count
            // becomes 3.
            Array.Resize<TSUBST_LOC_HIST>(ref this.hist_list, hist_count + 1);
            this.hist_list[hist_count] = new TSUBST_LOC_HIST();
            TSUBST_LOC_HIST.copy(ref hist_list[hist_count], info);
            hist_count++;
            return 0;
        }

        /// <summary>
        /// Replaces the history with fresh copies of the first count entries of list and returns 0,
        /// or returns -1 when list is null. When count is 0 or less, hist_count is set to count and
        /// hist_list is left as it was.
        /// </summary>
        public int set_TSUBST_LOC_HIST_list(TSUBST_LOC_HIST[] list, int count)
        {
            if (list == null) return -1;
            hist_count = count;
            if (hist_count > 0)
            {
                this.hist_list = new TSUBST_LOC_HIST[count];
                for (int i = 0; i < count; i++)
                {
                    this.hist_list[i] = new TSUBST_LOC_HIST();
                    TSUBST_LOC_HIST.copy(ref hist_list[i], list[i]);
                }
            }
            return 0;
        }

        /// <summary>
        /// Copies every field except index and name from src_info into this object after clearing
        /// it, and returns 0, or -1 when src_info is null.
        /// </summary>
        public int copy(TSUBST_INFO src_info)
        {
            int res = 0;
            if (src_info == null) return -1;

            this.clear();

            this.state = src_info.state;
            this.substid = src_info.substid;
            this.acquired_id = src_info.acquired_id;
            this.lotid = src_info.lotid;
            this.location = src_info.location;
            this.source = src_info.source;
            this.destination = src_info.destination;
            this.batch_location = src_info.batch_location;
            this.pos_in_batch = src_info.pos_in_batch;
            this.id_status = src_info.id_status;
            this.material_status = src_info.material_status;
            this.proc_state = src_info.proc_state;
            this.subst_state = src_info.subst_state;
            this.loc_state = src_info.loc_state;
            this.usage = src_info.usage;
            this.type = src_info.type;
            this.type = src_info.type;

            // The history entries are duplicated into new objects. When the source count is 0,
            // copy_list returns -1 and leaves the empty array set by clear.
            this.hist_count = src_info.hist_count;
            if (src_info.hist_list != null)
            {
                TSUBST_LOC_HIST.copy_list(ref this.hist_list, src_info.hist_list, src_info.hist_count);
            }
            
            return res;
        }
        /// <summary>
        /// Works like the instance copy, but dst_info is passed by ref. A null dst_info is replaced
        /// by a new object, and an existing one is cleared and filled in place, which is what
        /// class_SUBST.set relies on.
        /// </summary>
        public static int copy(ref TSUBST_INFO dst_info, TSUBST_INFO src_info)
        {
            int res = 0;
            if (src_info == null) return -1;

            if (dst_info == null)
            {
                dst_info = new TSUBST_INFO();
            }
            else
            {
                dst_info.clear();
            }

            dst_info.state = src_info.state;
            dst_info.substid = src_info.substid;
            dst_info.acquired_id = src_info.acquired_id;
            dst_info.lotid = src_info.lotid;
            dst_info.location = src_info.location;
            dst_info.source = src_info.source;
            dst_info.destination = src_info.destination;
            dst_info.batch_location = src_info.batch_location;
            dst_info.pos_in_batch = src_info.pos_in_batch;
            dst_info.id_status = src_info.id_status;
            dst_info.material_status = src_info.material_status;
            dst_info.proc_state = src_info.proc_state;
            dst_info.subst_state = src_info.subst_state;
            dst_info.loc_state = src_info.loc_state;
            dst_info.usage = src_info.usage;
            dst_info.type = src_info.type;
            dst_info.type = src_info.type;
          
            dst_info.hist_count = src_info.hist_count;
            if (src_info.hist_list != null)
            {
                TSUBST_LOC_HIST.copy_list(ref dst_info.hist_list, src_info.hist_list, src_info.hist_count);
            }

            return res;
        }

    }

    /// <summary>
    /// One history entry: a location id with time_in and time_out strings.
    /// </summary>
    public class TSUBST_LOC_HIST
    {
        public string location;
        public string time_in;
        public string time_out;

        private bool disposed;

        public TSUBST_LOC_HIST() {}
        public TSUBST_LOC_HIST(string locid, string timein, string timeout)
        {
            this.location = locid;
            this.time_in = timein;
            this.time_out = timeout;
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                this.clear();
                disposed = true;
            }
        }

        public void clear()
        {
            this.location = null;
            this.time_in = null;
            this.time_out = null;
        }
        public void set(string locid, string t_in, string t_out)
        {
            this.location = locid;
            this.time_in = t_in;
            this.time_out = t_out;
        }

        /// <summary>
        /// Returns -1 when src_info is null. Otherwise it copies the three strings into dst_info,
        /// making a new entry first when dst_info is null, and returns 0.
        /// </summary>
        public static int copy(ref TSUBST_LOC_HIST dst_info, TSUBST_LOC_HIST src_info)
        {
            if (src_info == null)   return -1;

            if (dst_info == null)   dst_info = new TSUBST_LOC_HIST();

            dst_info.location = src_info.location;
            dst_info.time_in = src_info.time_in;
            dst_info.time_out = src_info.time_out;

            return 0;
        }

        /// <summary>
        /// Returns -1 and leaves dst_list unchanged when src_list is null or count is 0. Otherwise
        /// it replaces dst_list with count new entries copied from src_list, which must hold at
        /// least count entries.
        /// </summary>
        public static int copy_list(ref TSUBST_LOC_HIST[] dst_list, TSUBST_LOC_HIST[] src_list, int count)
        {
            if (src_list == null || count == 0)   return -1;

            dst_list = new TSUBST_LOC_HIST[count];

            for (int i = 0; i < count; i++)
            {
                dst_list[i]  = new TSUBST_LOC_HIST();
                TSUBST_LOC_HIST.copy(ref dst_list[i], src_list[i]);
            }
            return 0;
        }

        /// <summary>
        /// Formats the current local time as 16 digits with no separators: a four-digit year, then
        /// two digits each for month, day, hour (24-hour clock), minute, second and hundredths of a
        /// second. It reads no fields of the entry.
        /// </summary>
        public string GetTime()
        {
            DateTime now = DateTime.Now;
            string format = now.ToString("yyyyMMddHHmmssff");
            return format;
        }
    }
  #endregion
}   
