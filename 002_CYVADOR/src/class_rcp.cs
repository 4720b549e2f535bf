/*
 * Keeps a fixed-capacity table of recipe records keyed by string id, and defines the record,
 * attribute, section and reply holder types that carry recipe data and error lists. class_RCP maps
 * each id to a slot through class_hash_string and hands out slots from a free chain in
 * index_id_list, taking from the head and returning deleted slots to the tail. Most operations
 * copy records in or out under one static Monitor shared by every instance; because it is
 * reentrant, set and rename_rcpid can call allocate_id and delete while holding it. Holder types
 * grow arrays one element per add and deep-copy nested lists.
 */
using System;

namespace CYVADOR
{
    public class class_RCP :IDisposable
    {
          /// <summary>
          /// Capacity is fixed at construction. Every slot index x used below lies in
          /// 0..max_count-1, and the same bound sizes rcp_info_tab, index_id_list and rcpid_list.
          /// </summary>
          public int max_count;
          /// <summary>
          /// Holds one record per slot, with null marking a free slot. A slot's record is replaced
          /// by a new TRCP_INFO each time an id is allocated there.
          /// </summary>
          public TRCP_INFO[] rcp_info_tab;
          /// <summary>
          /// Static, so shared by all instances. set writes 1 after storing a recipe, and no method
          /// of class_RCP resets it.
          /// </summary>
          public static int v_change = 0;
          //..................................
          private int top_ptr;
	      /// <summary>
	      /// Tail of the free chain, after which delete links a freed slot. top_ptr is the head,
	      /// from which allocate_id takes the next slot; it becomes -1 when the last free slot is
	      /// taken.
	      /// </summary>
	      private int bottom_ptr;
	      /// <summary>
	      /// Counts free slots. allocate_id refuses with -1 once this reaches zero, before
	      /// consulting the hash.
	      /// </summary>
	      private int free_count;
          //............................
          public int id_count;
          /// <summary>
          /// Doubles as the free chain: for a free slot x, index_id_list[x] names the next free
          /// slot, or -1 at the end. Entries of occupied slots are not read until the slot is freed
          /// again.
          /// </summary>
          public int[] index_id_list;
          /// <summary>
          /// Mirrors the stored ids by slot, with null for free slots; get_id_list scans it in slot
          /// order.
          /// </summary>
          public string[] rcpid_list;
          public class_hash_string hash_tab;
          //...........................
          private static object syncObject = new object();
          //...........
          public static void get_mutex()
          {
              // Blocks until the shared lock is free. Each get_mutex is paired with rls_mutex on
              // the same thread, and every locking method below does so on each of its return
              // paths.
              System.Threading.Monitor.Enter(syncObject);
          }
          public static void rls_mutex()
          {
              System.Threading.Monitor.Exit(syncObject);
          }
          //...............................




        public class_RCP(int max_id)
        {
            //id chain init

            max_count = max_id;

	        rcp_info_tab  = new TRCP_INFO[max_count];        
            hash_tab = new class_hash_string();
            //
            index_id_list = new int[max_count];
            rcpid_list = new string[max_count];

            //Å}©l¤Æ array_top, array_bottom
			for(int i=0; i<max_count-1; i++)
			{
                // Builds the initial free chain 0 → 1 → … → max_count-1 → -1. For max_id = 4 the
                // list is [1, 2, 3, -1], with top_ptr 0, bottom_ptr 3 and four free slots.
                index_id_list[i] = i+1;
			}
            // max_id must be at least 1, since this terminator write needs index max_count-1 to
            // exist.
            index_id_list[max_count-1] = -1;

			top_ptr = 0;
			bottom_ptr = max_count-1;
			id_count = 0;
			free_count = max_count;
        }

        ~class_RCP()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡A¦h¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                // Removes every id first, which also clears each record's attribute data, then
                // shuts down the hash table. The flag makes later calls, including the
                // finalizer's, do nothing.
                this.delete_all_id();
                this.hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Returns the slot for id, or -1 when the hash has no entry. Neither this nor
        /// get_TRCP_INFO takes the lock; the locking methods call them while holding it.
        /// </summary>
        public int get_x(string id)
        {
            int x = 0;
            if (this.hash_tab.get_id_x(id, ref x)) return (x);
            else return (-1);
        }

        /// <summary>
        /// Returns the stored record itself rather than a copy, so changes made through it alter
        /// the table. Returns null for an unknown id.
        /// </summary>
        public TRCP_INFO get_TRCP_INFO(string id)
        {
            int x = 0;
            if (!this.hash_tab.get_id_x(id, ref x)) return (null);
            else return (this.rcp_info_tab[x]);
        }

        public int allocate_id(string id)
        {
            // The full-table check happens before locking, so even an id already present gets -1
            // here when no slot is free.
            if (this.free_count == 0) return (-1);
            get_mutex();
            int x = 0;
            int new_x;
            // An id already in the hash keeps its slot: the method returns that slot and leaves
            // its record untouched.
            if (!this.hash_tab.get_id_x(id, ref x))
            {
               new_x = this.top_ptr;
               // The slot is registered in the hash before the chain moves, and if put_x_id fails,
               // top_ptr and the counters stay as they were and -1 is returned. Tracing the
               // initial chain: new_x = 0, top_ptr becomes index_id_list[0] = 1, free_count goes 4
               // → 3 and id_count 0 → 1.
               if (this.hash_tab.put_x_id(new_x, id))
               {
                   //hash ok,  update chain
                   this.top_ptr = this.index_id_list[new_x];
                   this.free_count--;
                   this.id_count++;
                   // A fresh empty record is stored with only rcpid set; callers such as set fill
                   // it by copying.
                   this.rcp_info_tab[new_x] = new TRCP_INFO();
                   this.rcp_info_tab[new_x].rcpid = id;

                   this.rcpid_list[new_x] = id;
               }
               else
               {
                   new_x = -1;
               }
            }
            else
            {
                new_x = x;
            }
            rls_mutex();
            return (new_x);
        }

        public int set(string id, TRCP_INFO src_info)
        {
            int rc = 0;
            get_mutex();
            // Writes id into the caller's object before copying, so the stored record and src_info
            // both carry this id.
            src_info.rcpid = id;
            TRCP_INFO dst_info = this.get_TRCP_INFO(id);
            // An unknown id gets a slot first. A full table or a hash failure releases the lock
            // and returns -1 with nothing stored.
            if (dst_info == null)
            {
                if (this.allocate_id(id) < 0)
                {
                    rls_mutex();
                    return (-1);
                }
                dst_info = this.get_TRCP_INFO(id);                
            }
            else
            {
                // An existing record is emptied, freeing its attribute data, before the incoming
                // contents are copied over it.
                dst_info.clear();
            }
            
            // Deep copy: the table keeps its own TRCP_INFO and TRCP_ATTR objects rather than the
            // caller's.
            rc = TRCP_INFO.copy(ref dst_info, src_info);
            // Raised on every store that reaches the copy, whether the id was new or already
            // present.
            v_change = 1;
            rls_mutex();
            return (rc);
        }

        public int get(string id, ref TRCP_INFO dst_info)
        {
            int rc = 0;
            get_mutex();
            TRCP_INFO src_info = this.get_TRCP_INFO(id);
            if (src_info == null) rc = -1;
            else
            {
                // Fills dst_info with a deep copy, creating it when null and clearing it first
                // otherwise, so the caller's object never aliases the stored record.
                rc = TRCP_INFO.copy(ref dst_info, src_info);
            }
            rls_mutex();
            return (rc);
        }
        //...........................................
        public string get_rcpbody(string id)
        {
            string body;
            get_mutex();
            TRCP_INFO id_info = this.get_TRCP_INFO(id);
            // An unknown id yields an empty string rather than null. A stored record's body is
            // returned as is, and may itself be null or empty.
            if (id_info == null) body = "";
            else
            {
                body = id_info.rcpbody;
            }
            rls_mutex();
            return (body);
        }
        //...........................................
        public int set_state(string id, int state)
        {
            int rc = -1;
            get_mutex();
            TRCP_INFO id_info = this.get_TRCP_INFO(id);
            // Returns -1 and changes nothing for an unknown id. No range check is made on state.
            if (id_info != null)
            {
                id_info.state = state;
                rc = 0;
            }
            rls_mutex();
            return (rc);
        }

        public int get_state(string id, ref int state)
        {
            int rc = -1;
            get_mutex();
            TRCP_INFO id_info = this.get_TRCP_INFO(id);
            if (id_info != null)
            {
                // state is written only on success, so on -1 the caller's value is left as passed
                // in.
                state = id_info.state;
                rc = 0;
            }
            rls_mutex();
            return (rc);
        }
        //-------------------------------------
        public int rename_rcpid(string id, string new_id)
        {
            int rc = 0;
            int new_d = 0;
            // Renaming to the same id does nothing and returns 0, checked before the lock.
            if (id == new_id) return (rc);
            get_mutex();
            // The loop runs once and uses break as an early exit, so every path reaches the single
            // rls_mutex below.
            while (true)
            {
                TRCP_INFO id_info = this.get_TRCP_INFO(id);
                if (id_info == null)
                {
                    rc = -1;
                    break;
                }
                // If new_id already exists, allocate_id returns its current slot and the copy
                // below overwrites that record. A full table gives -1, and the old id stays
                // intact.
                rc = new_d = this.allocate_id(new_id);
                if (rc < 0)
                {
                    break;
                }

                TRCP_INFO new_id_info = this.get_TRCP_INFO(new_id);
                if (new_id_info == null)
                {
                    rc = -1;
                    break;
                }
                // copy clears the target and duplicates everything, including the old rcpid, which
                // is why rcpid is reset afterwards. On success rc becomes 0, so the method returns
                // 0 rather than the new slot.
                rc = TRCP_INFO.copy(ref new_id_info, id_info);
                if (rc < 0)
                {
                    this.delete(new_id);
                    break;
                }

                new_id_info.rcpid = new_id;
                // The old id is deleted only after the copy succeeded, so a failure leaves the
                // original record in place.
                this.delete(id);
                break;
            }
            rls_mutex();
            return (rc);
        }
        //......................................
        public int get_id_count()
        {
            return (this.id_count);
        }

        public int get_id_list(string[] id_list, int max_id)
        {

            // Returns 0 for an empty table, and -1 with nothing copied when id_list cannot hold
            // all ids. Otherwise it returns the count copied, in slot order rather than insertion
            // order: with ids in slots 2 and 0, slot 0's id comes first.
            if (this.id_count == 0) return (0);
            if (this.id_count > max_id) return (-1);
            int k = 0;
            get_mutex();
            for (int i = 0; i < max_count; i++)
            {
                if (this.rcpid_list[i]==null) continue;                
                id_list[k++] = this.rcpid_list[i];
                // Stops once max_id entries are written, so id_list is never indexed past max_id.
                if (k == max_id)
                {
                    break;
                }
            }
            rls_mutex();
            return (k);
        }
        
        /// <summary>
        /// Besides removing every ID, this replaces rcp_info_tab with a fresh array of empty slots,
        /// so new recipes can be stored afterwards.
        /// </summary>
        public void delete_all_id()
        {
            get_mutex();
            for (int i = 0; i < max_count; i ++)
            {
                // Free slots are skipped. Each stored record is removed through delete, which also
                // returns its slot to the free chain and drops it from the hash.
                if (this.rcp_info_tab[i] == null) continue;
                this.delete(this.rcp_info_tab[i].rcpid);
            }
            this.rcp_info_tab = new TRCP_INFO[max_count];
            // Each delete already decremented id_count; here it is set to 0 directly as well.
            this.id_count = 0;

            rls_mutex();
        }

        public void delete(string id)
        {
            // The lookup happens before the lock, and an unknown id returns silently.
            int x = get_x(id);
            if (x == -1) return;
            //..........
            TRCP_INFO id_info = this.get_TRCP_INFO(id);            
            if (id_info == null) return;
            get_mutex();
            // clear empties the record and frees its attribute data. The id argument still holds
            // the key, so the hash entry can be removed after it.
            id_info.clear();
            this.rcp_info_tab[x] = null;
            // update chains
            this.hash_tab.hash_tab_delete(x, id);
            // Appends x to the tail of the free chain. Continuing the trace, deleting slot 0 while
            // bottom_ptr is 3 sets index_id_list[3] = 0, index_id_list[0] = -1 and bottom_ptr = 0.
            // If every slot was in use, top_ptr is -1 and the freed slot also becomes the head.
            this.index_id_list[bottom_ptr] = x;
            this.index_id_list[x] = -1;
            if (this.top_ptr == -1) this.top_ptr = x;
            //.............
            this.rcpid_list[x] = null;
            bottom_ptr = x;
            this.free_count++;
            this.id_count--;
            
            rls_mutex();
        }

    }

   

    /// <summary>
    /// One stored recipe: id, name, state, body text and a list of formatted parameters. Each
    /// TRCP_ATTR frees its own data pointer in its clear.
    /// </summary>
    public class TRCP_INFO :IDisposable
    {
        public int index;
		public int state;
        public string name;
        public string rcpid;
        /// <summary>
        /// Number of used entries in attr_list; clear and the copy methods rely on it rather than
        /// on the array length.
        /// </summary>
        public int para_count;
		public TRCP_ATTR[] attr_list;
        public string rcpbody;

        public bool update_flag;

        public int flag =0;

        public TRCP_INFO()
        {

        }
        public TRCP_INFO(string rcpid)
        {
            this.rcpid = rcpid;
            // Loads the current contents of the record stored under rcpid in the EngAPI.M_RCP
            // table. An unknown id leaves only rcpid set.
            TRCP_INFO src = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (src == null) return;
            this.copy(src);
        }

        ~TRCP_INFO()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            
            // Strings are reset to empty rather than null. Attributes are cleared, freeing their
            // data, only when para_count is above zero.
            this.name = this.rcpid = "";
            this.rcpbody = "";
            if (this.para_count > 0)
            {
                for (int i = 0; i < this.para_count; i++)
                {
                    if (this.attr_list[i] == null) continue;
                    this.attr_list[i].clear();
                }
                this.attr_list = null;
                this.para_count = 0;
            }
        }
        //-------------------------------------------------------------------//
        public void set_rcpbody(string body)
        {
            this.rcpbody = body;
        }
        //-------------------------------------------------------------------//
        public void add_para(string para_name, int format, int size, IntPtr para_val)
        {
            // A null attr_list is first replaced by a one-element array. The resize then makes the
            // length para_count + 1, so it is 1 after the first call and 3 after the third.
            if (this.attr_list == null) this.attr_list = new TRCP_ATTR[1];
            System.Array.Resize<TRCP_ATTR>(ref this.attr_list, this.para_count + 1);
            this.attr_list[this.para_count] = new TRCP_ATTR();
            this.attr_list[this.para_count].attrid = para_name;
            this.attr_list[this.para_count].format = format;
            this.attr_list[this.para_count].asize = size;
            // The stored data is the result of PtrToFormatData applied to para_val with the given
            // format and size, not para_val itself.
            this.attr_list[this.para_count].attrdata = class_data_lib.PtrToFormatData(para_val, format, size, 0x159D);
            this.para_count++;
        }//....

        public void add_para(string para_name, string para_val)
        {
            if (this.attr_list == null) this.attr_list = new TRCP_ATTR[1];
            System.Array.Resize<TRCP_ATTR>(ref this.attr_list, this.para_count + 1);
            this.attr_list[this.para_count] = new TRCP_ATTR();
            this.attr_list[this.para_count].attrid = para_name;
            // String parameters always use FormatCode.A; asize comes from get_str_byte_length of
            // the value, and the data from set_value_to_ptr.
            this.attr_list[this.para_count].format = FormatCode.A;
            this.attr_list[this.para_count].asize = class_str.get_str_byte_length(para_val);
            this.attr_list[this.para_count].attrdata = class_data_lib.set_value_to_ptr(para_val);
            this.para_count++;
        }//.....
        //------------------------------------------------------------------//
        public int set_attr_list(TRCP_ATTR[] p_list, int p_count)
        {
            int i;
            if (this.attr_list != null)
            {
                // Old attributes are cleared, freeing their data, before the list is rebuilt from
                // scratch.
                for (i = 0; i < this.para_count; i++)
                {
                    if (this.attr_list[i] == null) continue;
                    this.attr_list[i].clear();
                }
            }
            this.attr_list = new TRCP_ATTR[0];
            this.para_count = 0;
            // Reads p_count entries of p_list, so p_count must not exceed its length, and null
            // entries are not skipped. Each entry is re-added through add_para, so the stored data
            // comes from PtrToFormatData.
            for (i = 0; i < p_count; i++)
            {
                this.add_para(p_list[i].attrid, p_list[i].format, p_list[i].asize, p_list[i].attrdata);
            }
            return (0);
        }
        //-----------------------------------------------------------------//
        public int copy(TRCP_INFO src_info)//
        {
            int rc = 0;
            // Unlike the static copy, this one does not clear the target first. When src has no
            // attributes, the existing attr_list and para_count stay as they were.
            if (src_info == null) return (-1);
            this.rcpid = src_info.rcpid;
            this.index = src_info.index;
            this.state = src_info.state;
            this.name = src_info.name;
            //..............
            this.rcpbody = src_info.rcpbody;
            if (src_info.para_count > 0 && src_info.attr_list != null)
            {
                this.attr_list = new TRCP_ATTR[src_info.para_count];
                this.para_count = src_info.para_count;
                for (int i = 0; i < src_info.para_count; i++)
                {
                    // A null source entry leaves a null slot in the new array, which clear later
                    // skips.
                    if (src_info.attr_list[i] == null) continue;
                    this.attr_list[i] = new TRCP_ATTR();
                    TRCP_ATTR.copy(ref this.attr_list[i], src_info.attr_list[i]);
                }
            }

            return (rc);
        }//
        //-----------------------------------------------------------//

     public static int copy(ref TRCP_INFO dst_info, TRCP_INFO src_info)
     {
            int rc = 0;
            if (src_info == null) return (-1);
            // The target is cleared, freeing its attribute data, or created if null, so after the
            // call it holds only src's contents. A dst_info that is null on entry comes back as a
            // new object.
            if (dst_info != null)
            {
                dst_info.clear();
            }//20180415
            else dst_info = new TRCP_INFO();
            dst_info.rcpid = src_info.rcpid;
            dst_info.index = src_info.index;
            dst_info.state = src_info.state;
            dst_info.name = src_info.name;
            //..............
            dst_info.rcpbody = src_info.rcpbody;
            if (src_info.para_count > 0 && src_info.attr_list != null)
            {
                dst_info.attr_list = new TRCP_ATTR[src_info.para_count];
                dst_info.para_count = src_info.para_count;
                for (int i = 0; i < src_info.para_count; i++)
                {
                    if (src_info.attr_list[i] == null) continue;
                    dst_info.attr_list[i] = new TRCP_ATTR();
                    TRCP_ATTR.copy(ref dst_info.attr_list[i], src_info.attr_list[i]);
                }
            }

            return (rc);
        }//******
     static string[] state_name = new string[] { "SETUP", "READY", "SELECTING", "STOP" };
     public static string get_state_name(int state)
     {
            // Maps 0..3 to the four names; for example 2 gives SELECTING, while 4 or -1 give ????.
            if (state <0 || state >=4) return ("????");
            return (state_name[state]);
        }

    }

    public class TRCP_ERR_INFO : IDisposable
    {
		/// <summary>
		/// Acknowledgement code for the reply; the list that follows holds TERR_INFO code/text
		/// errors, grown by one element per add.
		/// </summary>
		public int rmack;
		public int err_count;
		public TERR_INFO[] err_list;

        public TRCP_ERR_INFO()
        {

        }
        public TRCP_ERR_INFO(int ack)
        {
            this.rmack = ack;
        }
        ~TRCP_ERR_INFO()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            
            this.rmack = 0;
            // Clears each error entry before dropping the list, and resets rmack to 0 as well.
            for (int i = 0; i < this.err_count; i++)
            {
                if (this.err_list[i] == null) continue;
                this.err_list[i].clear();
            }
            this.err_list = null;
            this.err_count = 0;
        }
        public void set_rmack(int ack)
        {
            this.rmack = ack;
        }
        public void add_err(int err_code, string err_text)
        {
            // Allocates one element on first use, then resizes to err_count + 1 on each later add.
            if (this.err_count == 0) this.err_list = new TERR_INFO[1];
            else System.Array.Resize<TERR_INFO>(ref this.err_list, this.err_count + 1);
            this.err_list[this.err_count] = new TERR_INFO();
            this.err_list[this.err_count].errcode = err_code;
            this.err_list[this.err_count].errtext = err_text;
            this.err_count++;
        }
        public void add_err_info(TERR_INFO rsp_info)
        {
            if (this.err_count == 0) this.err_list = new TERR_INFO[1];
            else System.Array.Resize<TERR_INFO>(ref this.err_list, this.err_count + 1);
            this.err_list[this.err_count] = new TERR_INFO();
            // Copies code and text into a new TERR_INFO rather than keeping rsp_info, so the
            // caller's object stays separate from the list.
            this.err_list[this.err_count].errcode = rsp_info.errcode;
            this.err_list[this.err_count].errtext = rsp_info.errtext;
            this.err_count++;
        }

        public static int copy(ref TRCP_ERR_INFO dst, TRCP_ERR_INFO src)
        {
            if (src == null) return (-1);
            if (dst == null) dst = new TRCP_ERR_INFO();

            dst.rmack = src.rmack;
            dst.err_count = src.err_count;

            // A new array is always allocated, zero-length when src has no errors, and
            // TERR_INFO.copy fills each entry.
            dst.err_list = new TERR_INFO[src.err_count];
            for (int i = 0; i < src.err_count; i++)
            {
                dst.err_list[i] = new TERR_INFO();
                TERR_INFO.copy(ref dst.err_list[i], src.err_list[i]);
            }
            return (0);
        }

    }

    /*****************************************
     * MS_S15F1/F16 - ACTION
     */
    public class TRCP_ACT_INFO
    {
        /// <summary>
        /// Names the recipe an action applies to; set_rcpid writes it and clear resets it to an
        /// empty string.
        /// </summary>
        public string rmnsspec;
        /// <summary>
        /// Action command code, set by set_action and reset to 0 by clear.
        /// </summary>
        public int rmnscmd;

        public TRCP_ACT_INFO()
        {

        }
        public void clear()
        {
            this.rmnsspec = "";
            this.rmnscmd = 0;
        }
        public void set_rcpid(string id)
        {
            this.rmnsspec = id;
        }
        public void set_action(int cmd)
        {
            this.rmnscmd = cmd;
        }
    }
    /******************************************
     * MS_S15F2/F17 = RENAME
     */
    public class TRCP_RENAME_INFO
    {
        /// <summary>
        /// Current recipe id; rmnewns holds the id to rename it to, and clear resets both to empty
        /// strings.
        /// </summary>
        public string rmnsspec;
        public string rmnewns;

        public TRCP_RENAME_INFO()
        {

        }
        public void clear()
        {
            this.rmnsspec = "";
            this.rmnewns = "";
        }
        public void set_rmnsspec(string id)
        {
            this.rmnsspec = id;
        }
        public void set_rmnewns(string new_id)
        {
            this.rmnewns = new_id;
        }
    }

    public class TRCP_S15F8_INFO
    {
        /// <summary>
        /// The error reply lives in rcp_rsp. Both constructors create it, and add_err creates it
        /// again if it has been set to null.
        /// </summary>
        public uint rmspace;
        //
        public TRCP_ERR_INFO rcp_rsp;
        //

        public TRCP_S15F8_INFO()
        {
            this.rcp_rsp = new TRCP_ERR_INFO();
        }
        public TRCP_S15F8_INFO(uint rmspace, int rmack)
        {
            this.rcp_rsp = new TRCP_ERR_INFO();
            this.rmspace = rmspace;
            this.rcp_rsp.rmack = rmack;
        }
        ~TRCP_S15F8_INFO()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            this.rmspace = 0;
            if (this.rcp_rsp != null) this.rcp_rsp.clear();
        }
        public void set_rmspace(uint space)
        {
            this.rmspace = space;
        }
        public void add_err(int err_code, string err_text)
        {
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.add_err(err_code, err_text);
        }
        public void add_err(TERR_INFO rsp_info)
        {
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.add_err_info(rsp_info);
        }
        public static int copy(ref TRCP_S15F8_INFO dst, TRCP_S15F8_INFO src)
        {
            if (src == null) return (-1);
            if (dst == null) dst = new TRCP_S15F8_INFO();

            dst.rmspace = src.rmspace;
            // TRCP_ERR_INFO.copy creates dst.rcp_rsp when it is null. Its -1 for a null
            // src.rcp_rsp is not passed on, so this method returns 0 whenever src is non-null.
            TRCP_ERR_INFO.copy(ref dst.rcp_rsp, src.rcp_rsp);
            return (0);
        }
    }

    /***************************************************
     * SF15F10 : RWC MSG
     * struct 
     *  TRCP_S15F10_INFO
     */
    public class TRCP_S15F10_INFO : IDisposable
    {
        /// <summary>
        /// Unlike TRCP_S15F8_INFO, the parameterless constructor here leaves rcp_rsp null, so each
        /// setter creates it on demand.
        /// </summary>
        public int rcpstat;
        public string rcpver;
        //
        public TRCP_ERR_INFO rcp_rsp;
        public TRCP_S15F10_INFO()
        {

        }
        public TRCP_S15F10_INFO(int stat, string ver, int ack)
        {
            rcpstat = stat;
            rcpver = ver;
            // rcp_rsp is always null at this point in a constructor, so a new one is created
            // before rmack is set.
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.rmack = ack;
        }
        ~TRCP_S15F10_INFO()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            this.rcpstat = 0;
            this.rcpver = "";
            if (this.rcp_rsp != null)
            {
                this.rcp_rsp.clear();
            }
            
        }
        public void set_status_version(int status, string version)
        {
            this.rcpstat = status;
            this.rcpver = version;
        }
        public void set_rmack(int ack)
        {
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.rmack = ack;
        }
        public void add_err(int err_code, string err_text)
        {
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.add_err(err_code, err_text);
        }
        public void add_err_info(TERR_INFO rsp_info)
        {
            if (this.rcp_rsp == null) this.rcp_rsp = new TRCP_ERR_INFO();
            this.rcp_rsp.add_err_info(rsp_info);
        }
        //.........................................
        public static int copy(ref TRCP_S15F10_INFO dst, TRCP_S15F10_INFO src)
        {
            if (src == null) return (-1);
            if (dst == null) dst = new TRCP_S15F10_INFO();

            dst.rcpstat = src.rcpstat;
            dst.rcpver = src.rcpver;
            TRCP_ERR_INFO.copy(ref dst.rcp_rsp, src.rcp_rsp);
            return (0);
        }
 

    }
    /******************************************************
     * MSG SECTION
     * struct :
     * 
     */
    public class TRCP_RETRIEVE_INFO
    {
        /// <summary>
        /// Recipe id and section code; clear resets them to an empty string and 0.
        /// </summary>
        public string rcpid;
        public int seccode;

        public TRCP_RETRIEVE_INFO()
        {

        }
        ~TRCP_RETRIEVE_INFO()
        {
            
        }
        ///
        public void clear()
        {

            this.rcpid = "";
            this.seccode = 0;
        }
        public void set_rcpid(string id)
        {
            this.rcpid = id;
        }
        public void set_seccode(int code)
        {
            this.seccode = code;
        }
    }

    public class TRCP_ATTR :IDisposable
    {
        /// <summary>
        /// Attribute id, format code, size and a data pointer. clear releases the pointer through
        /// DSH_Malloc.FreeMemory.
        /// </summary>
        public string attrid;
		public int format;
		public int asize;
		public IntPtr attrdata;

        public TRCP_ATTR()
        {

        }
        public TRCP_ATTR(string attrid)
        {
            this.attrid = attrid;
        }
        public TRCP_ATTR(string attrid, int fmt, int size, IntPtr adata)
        {
            this.set(attrid, fmt, size, adata);
        }

        ~TRCP_ATTR()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            attrid = "" ;
			format = asize = 0;
            // A zero pointer means no data, and the pointer is zeroed after freeing, so repeated
            // clear or Dispose calls free it at most once.
            if (this.attrdata != (IntPtr)0)
			    DSH_Malloc.FreeMemory(this.attrdata);
            this.attrdata = (IntPtr)0;
        }
        public void set(string attrid, int fmt, int size, IntPtr attrdata)
        {
            this.attrid = attrid;
            this.format = fmt;
            this.asize = size;
            // With a size of 0 or less, attrdata is left as it was, so a fresh attribute keeps a
            // zero pointer. Otherwise the stored pointer is what PtrToFormatData returns for the
            // given pointer.
            if (size > 0)
            {
                this.attrdata = class_data_lib.PtrToFormatData(attrdata, fmt, size, 0x15A0);
            }
        }
        public void set(string attrid, string attrstr)
        {
            IntPtr p;
            // The string is placed in temporary memory, passed to set and freed right after. set
            // stores the pointer that PtrToFormatData returns, not p.
            p =DSH_Malloc.StrToTasmMem(attrstr, 0x0559);
            this.set(attrid, FormatCode.A, class_str.get_str_byte_length(attrstr), p);
            DSH_Malloc.FreeMemory(p);
        }
        public static int copy(ref TRCP_ATTR dst, TRCP_ATTR src)
        {
            if (src == null) return (-1);
            if (dst == null) dst = new TRCP_ATTR();
            dst.attrid = src.attrid;
            dst.format = src.format;
            dst.asize = src.asize;
            // Data is set only when asize is positive. Otherwise dst keeps whatever attrdata it
            // had, which is a zero pointer for a newly created dst.
            if (src.asize > 0)
            {
                dst.attrdata = class_data_lib.PtrToFormatData(src.attrdata, src.format, src.asize, 0x15A1);
            }

            return (0);
        }
    }

    public class TRCP_S15F18_INFO : IDisposable
    {
        /// <summary>
        /// r_count counts general sections added into g_secnm, which holds only one; m_secnm is a
        /// list of sections, and an ack code and error list follow.
        /// </summary>
        public int q_count;
		public int r_count;
		public string rcpsecm;
		public TRCP_SECNM g_secnm;
		public string rcpbody;
		public int m_count;
		public TRCP_SECNM[] m_secnm;
		public int rmack;
		public int err_count;
		public TERR_INFO[] err_list;

        public TRCP_S15F18_INFO()
        {
        }
        public TRCP_S15F18_INFO(string rcpbody, int rmack)
        {
            this.rcpbody = rcpbody;
            this.rmack = rmack;
        }
        ~TRCP_S15F18_INFO()
        {
            Dispose();
        }

        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        public void clear()
        {
            // The general section is cleared only when r_count records one. q_count, rcpsecm and
            // rmack are left as they are.
            if (this.r_count > 0 && this.g_secnm != null)
            {
                this.g_secnm.clear();
            }
            this.r_count = 0;
            this.g_secnm = null;
            this.rcpbody = "";
            for (int i = 0; i < this.m_count; i++)
            {
                if (this.m_secnm[i] == null) continue;
                this.m_secnm[i].clear();
            }
            this.m_count = 0;
            this.m_secnm = null;
            //...........................
            for (int i = 0; i < this.err_count; i++)
            {
                if (this.err_list[i] == null) continue;
                this.err_list[i].clear();
            }
            this.err_list = null;
            this.err_count = 0;
        }

        public void set_rcpbody(string rcpbody)
        {
            this.rcpbody = rcpbody;
        }
        public void set_rmack(int ack)
        {
            this.rmack = ack;
        }
        //----------------------------------------------
        public void add_g_sect_info(TRCP_SECNM sinfo)
        {
            // Each call replaces g_secnm with a copy of sinfo while r_count keeps rising. After
            // two calls r_count is 2, but only the second section is held.
            this.g_secnm = new TRCP_SECNM();
            TRCP_SECNM.copy(ref this.g_secnm, sinfo);
             this.r_count++;
        }
        //........
        public void add_m_sect_info(TRCP_SECNM sinfo)
        {
            if (this.m_count == 0)
            {
                this.m_secnm = new TRCP_SECNM[1];
            }
            else System.Array.Resize<TRCP_SECNM>(ref this.m_secnm, this.m_count + 1);
            this.m_secnm[this.m_count] = new TRCP_SECNM();
            TRCP_SECNM.copy(ref this.m_secnm[this.m_count], sinfo);
            this.m_count++;
        }
        //................
        public void add_err_info(int errcode, string errtext)
        {
            if (this.err_count == 0)
            {
                this.err_list = new TERR_INFO[1];
            }
            else
            {
                System.Array.Resize<TERR_INFO>(ref this.err_list, this.err_count + 1);
            }
            this.err_list[this.err_count] = new TERR_INFO();
            this.err_list[this.err_count].errcode = errcode;
            this.err_list[this.err_count].errtext = errtext; 
            this.err_count++;
        }

        public static int copy(ref TRCP_S15F18_INFO dst, TRCP_S15F18_INFO src)
        {
            if (src == null) return (-1);
            if (dst == null) dst= new TRCP_S15F18_INFO();

            dst.q_count = src.q_count;
            dst.r_count = src.r_count;
            // g_secnm is copied only when r_count is positive, and m_secnm and err_list only when
            // their counts are; otherwise dst's existing arrays stay. rcpsecm is not copied.
            if (src.r_count > 0)
            {
                dst.g_secnm = new TRCP_SECNM();
                TRCP_SECNM.copy(ref dst.g_secnm, src.g_secnm);
            }
            dst.rcpbody = src.rcpbody;
            dst.m_count = src.m_count;
            if (src.m_count > 0)
            {
                dst.m_secnm = new TRCP_SECNM[src.m_count];
                for(int i=0; i<src.m_count; i++)
                {
                    dst.m_secnm[i]=new TRCP_SECNM();
                    TRCP_SECNM.copy(ref dst.m_secnm[i], src.m_secnm[i]);
                }
            }
            dst.rmack = src.rmack;

            dst.err_count = src.err_count;
            if (src.err_count > 0)
            {
                dst.err_list = new TERR_INFO[src.err_count];
                for (int i = 0; i < src.err_count; i++)
                {
                    dst.err_list[i] = new TERR_INFO();
                    TERR_INFO.copy(ref dst.err_list[i], src.err_list[i]);
                }
            }
            return (0);
        }
    }

    public class TRCP_SECNM :IDisposable
    {
        /// <summary>
        /// Section name of a recipe section whose attributes are grown one per add_attr.
        /// </summary>
        public string rcpsecnm;
        public int attr_count;
        public TRCP_ATTR[] attr_list;

        public TRCP_SECNM()
        {

        }
        public TRCP_SECNM(string rcpsecnm)
        {
            this.rcpsecnm = rcpsecnm;
        }
        ~TRCP_SECNM()
        {
            Dispose();
        }
        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        //.....................
        public void clear()
        {
            this.rcpsecnm = "";
            for (int i = 0; i < this.attr_count; i++)
            {
                if (this.attr_list[i] == null) continue;
                this.attr_list[i].clear();
            }
            this.attr_list = null;
            this.attr_count = 0;
        }
        public void set_rcpsecnm(string rcpsecnm)
        {
            this.rcpsecnm = rcpsecnm;
        }
        //....................
        public void add_attr(string attrid, int format, int size, IntPtr data)
        {
            if (this.attr_count == 0)
            {
                this.attr_list = new TRCP_ATTR[1];
            }
            else System.Array.Resize<TRCP_ATTR>(ref this.attr_list, this.attr_count + 1);
            this.attr_list[this.attr_count] = new TRCP_ATTR();
            // Goes through TRCP_ATTR.set, so a size of 0 stores the id and format but no data.
            this.attr_list[this.attr_count].set(attrid, format, size, data);
            this.attr_count++;
        }


        public static int copy(ref TRCP_SECNM dst, TRCP_SECNM src)
        {
            if (src == null) return (-1);
            if (dst == null) dst = new TRCP_SECNM();
            dst.rcpsecnm = src.rcpsecnm;
            dst.attr_count = src.attr_count;

            // Always allocates a new array of attr_count entries, zero-length when src has none,
            // and deep-copies each attribute.
            dst.attr_list = new TRCP_ATTR[src.attr_count];
            for (int i = 0; i < src.attr_count; i++)
            {
                dst.attr_list[i] = new TRCP_ATTR();
                TRCP_ATTR.copy(ref dst.attr_list[i], src.attr_list[i]);
            }
            return (0);
        }


    }
}
