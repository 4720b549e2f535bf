/*
 * Stores recipes in a fixed-size table of TRCP_INFO records, keyed by recipe id through
 * class_hash_string, which maps each id to a slot index. Free slots form a chain in index_id_list
 * that is taken from top_ptr and refilled at bottom_ptr. Every table operation locks one static
 * object with Monitor. Because Monitor lets the owning thread enter again, set and rename_rcpid
 * can call allocate_id, delete and the lookups while they hold it. set and get move data with
 * TRCP_INFO.copy. The other classes carry recipe attributes, error lists, responses and request
 * fields.
 */
using System;
using System.Threading;

namespace CYVADOR
{
    public class class_RCP:IDisposable
    {
        bool          disposed;
	    public int           max_count;
	    public TRCP_INFO[]   rcp_info_tab;

        /// <summary>
        /// Static, so this one lock is shared by every class_RCP instance.
        /// </summary>
        private static object syncObject = new object();
	    /// <summary>
	    /// Set to 1 by every set call that gets past slot allocation; nothing here resets it to 0.
	    /// </summary>
	    public static int       v_change = 0;

        static public void get_mutex()
        {			//exclusive mutex
            Monitor.Enter(syncObject);
        }
        static public void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }

//-----------------------------------------------------
	    private int top_ptr;
	    private int bottom_ptr;
	    private int free_count;
	    public int id_count;

	    /// <summary>
	    /// Free-slot chain: for a free slot i, index_id_list[i] is the next free slot, and -1 ends
	    /// the chain.
	    /// </summary>
	    public int []       index_id_list;
	    /// <summary>
	    /// Id stored at each slot, or null when the slot is free; get_id_list scans this array.
	    /// </summary>
	    public string[]     rcpid_list;

        public class_hash_string    hash_tab;


        public class_RCP(int max_id):base()
	    {
             max_count = max_id;

             rcp_info_tab = new TRCP_INFO[max_count];
             hash_tab = new class_hash_string();

             index_id_list = new int[max_count];
             rcpid_list = new string[max_count];

	    	 for(int i=0;i<max_count-1;i++)				//index list 포인터 초기화
                 index_id_list[i] = i+1;

             // Example with max_id 3: index_id_list becomes [1, 2, -1], top_ptr is 0 and
             // bottom_ptr is 2, so slots are handed out as 0, 1, 2.
             index_id_list[max_count-1] = -1;
             top_ptr = 0;
             bottom_ptr = max_count - 1;
             id_count = 0;
             free_count = max_count;
        }

	    ~class_RCP()					// destructor
        {
            Dispose();
	    }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                // All ids are deleted before the hash table is terminated, because delete still
                // looks ids up in hash_tab.
                delete_all_id();		//delete all ids
                hash_tab.terminate_hash_tab();

                index_id_list = new int[0];

                GC.SuppressFinalize(this);

                disposed = true;
            }
        }

	    /// <summary>
	    /// Returns the slot index for id, or -1 when the hash has no entry.
	    /// </summary>
	    public int get_x(string id)		//RcpId -> RcpIndex
	    {
            int index = 0;

            if(hash_tab.get_id_x(id, ref index) ) return index;					//found

            return -1;			//not found
        }



        public TRCP_INFO get_TRCP_INFO(string id)
	    {
            int     index = 0;

            // Returns the stored object itself, not a copy, and takes no lock; the locked methods
            // call it while they hold the mutex.
            if(!hash_tab.get_id_x(id, ref index) ) return null;			//not found
            return rcp_info_tab[index];
	    }

//----------------------------------------------------------

	    public int allocate_id(string id)
	    {
            int index = 0;

            // With no free slot this returns -1 at once, even when id already exists.
            if(free_count == 0) return -1;
            get_mutex();

            // An id that is already present returns its current slot without touching the free
            // chain or the counters.
            if( !hash_tab.get_id_x(id, ref index) )			//find "id"
            {
                // Takes the head of the free chain. For example, after the constructor with max_id
                // 3, the first new id gets slot 0 and top_ptr moves to 1.
                index = top_ptr;
                // If the hash refuses the entry, -1 is returned and the free chain stays as it
                // was.
                if(hash_tab.put_x_id(index, id))
                {
                    top_ptr = index_id_list[index];
                    free_count--;

                    id_count++;
                    rcp_info_tab[index] = new TRCP_INFO();
                    rcp_info_tab[index].rcpid = id;
                    rcpid_list[index] = id;
                }
                else
                  index = -1;
            }

		    rls_mutex();
            return index;
        }

	    public int set(string id, TRCP_INFO src_info)
	    {
            int   err;

    	    get_mutex();

            // The caller's src_info is changed here: its rcpid is overwritten with id.
            src_info.rcpid = id;

            // An unknown id gets a new slot; a known one is cleared and then refilled, so fields
            // absent from src_info do not survive.
            TRCP_INFO dst_info = get_TRCP_INFO(id);
            if(dst_info == null)
            {
                if(allocate_id(id) < 0)
                {
                    rls_mutex();
                    return -1;
                }
                dst_info = get_TRCP_INFO(id);
            }
            else
            {
                dst_info.clear();
            }

            // TRCP_INFO.copy clears dst_info again and writes the fields into the stored object in
            // place, so existing references to it see the new data.
            err = TRCP_INFO.copy(ref dst_info, src_info);
            v_change = 1;
            rls_mutex();

            return err;
        }


	    public int get(string id, ref TRCP_INFO dst_info)
        {
            int     err = 0;

            get_mutex();

            TRCP_INFO src_info = get_TRCP_INFO(id);

            if(src_info == null)
                err = -1;
            else
		    {
                // dst_info receives a deep copy, created when it is null; for an unknown id, -1 is
                // returned and dst_info is left unchanged.
                err = TRCP_INFO.copy(ref dst_info, src_info);
            }
            rls_mutex();
            return err;
        }

        public string get_rcpbody(string id)
        {
            String  body;
            get_mutex();

            TRCP_INFO src_info = get_TRCP_INFO(id);
            // An unknown id gives an empty string rather than null.
            if(src_info == null) body = "";
            else                 body = src_info.rcpbody;

            rls_mutex();

            return body;
	    }

	    public int set_state(string id, int state)
	    {
            int     err = -1;

            get_mutex();

            TRCP_INFO src_info = get_TRCP_INFO(id);
            // Returns 0 when the id exists and -1 otherwise.
            if(src_info != null)
            {
                src_info.state = state;
                err = 0;
            }

            rls_mutex();
            return err;
        }

	    public int get_state(string id, ref int state)
	    {
            int     err = -1;

            get_mutex();

            TRCP_INFO src_info = get_TRCP_INFO(id);

            // On -1, state is left unchanged.
            if(src_info != null)
		    {
                state = src_info.state;
                err = 0;
	        }

            rls_mutex();

            return err;
        }

	    public int rename_rcpid(string id, string new_id)
	    {
            int err = 0;

            // Renaming to the same id returns 0 with no change.
            if(id == new_id) return err;

            get_mutex();

            TRCP_INFO src_info = get_TRCP_INFO(id);
            if(src_info == null) err = -1;
            else
            {
                // If new_id is already in use, allocate_id returns its slot, so that recipe is
                // overwritten by the copy below.
                err = allocate_id(new_id);		
                if(err >= 0)
	            {
                    TRCP_INFO dst_info = get_TRCP_INFO(new_id);

                    if(dst_info == null)    
                        err = -1;
                    else
                    {
                        // On a failed copy the new id is deleted. On success the old id is deleted
                        // and its slot goes back to the free chain. Returns 0 on success, or -1
                        // when the old id is unknown, no slot is free or the copy fails.
                        err = TRCP_INFO.copy(ref dst_info, src_info);
                        if(err < 0)
                        {
                            delete(new_id);
                        }
                        else
                        {
                            // copy gave the new record the old rcpid, so it is replaced with
                            // new_id here.
                            dst_info.rcpid = new_id;
                            delete(id);
                        }
                    }
                }
            }

            rls_mutex();

            return err;
        }

	    public int get_id_count()		//RCP count
        {
            return id_count;
        }


	    public int get_id_list(string[] id_list, int max_id)		//RCP ID list
        {
            int	i, cnt = 0;

            // Returns 0 when the table is empty, and -1 without copying anything when id_list
            // cannot hold every id.
            if(id_count == 0) return 0;
            if(id_count > max_id) return -1;

            get_mutex();

            // Ids come out in slot order, not in the order they were allocated.
            for(i=0; i<max_count; i++)
	    	{
                if(rcpid_list[i] != null)
                {
        		    id_list[cnt++] = rcpid_list[i];
	    	        if(cnt == max_id) break;
                }
            }

            rls_mutex();
            return cnt;
        }

	    public void delete_all_id()
	    {
            int		i;

            get_mutex();

            // delete enters again the lock held here, and it returns each slot to the free chain.
            for(i=0;i<max_count;i++)
	        {
                if(rcp_info_tab[i] != null)
                    delete( rcp_info_tab[i].rcpid);
            }

            // After this, rcp_info_tab holds only empty slots. Dispose calls it before shutting the hash
            // table.
            rcp_info_tab = new TRCP_INFO[max_count];
            id_count = 0;

            rls_mutex();
        }

	    public void delete(string id)
	    {
            int		index = get_x(id);
            // Unknown ids return quietly, with no change.
            if(index == -1) return;

            TRCP_INFO info = get_TRCP_INFO(id);
            if(info == null) return;

            get_mutex();

            info.clear();
            rcp_info_tab[index] = null;
            hash_tab.hash_tab_delete(index, id);

            // The freed slot is appended at the tail of the free chain, and it also becomes the
            // head when the chain was empty. Example with max_id 3 and all slots used (top_ptr -1,
            // bottom_ptr 2): deleting slot 1 sets index_id_list[2] to 1, top_ptr to 1 and
            // bottom_ptr to 1.
            if(top_ptr == -1) top_ptr = index;
            index_id_list[bottom_ptr]   = index;
            index_id_list[index] = -1;
            rcpid_list[index] = null;
            bottom_ptr  = index;
            free_count++;
            id_count--;
            rls_mutex();
        }
    }

//===========================================================

    public class TRCP_INFO:IDisposable
    {
        public int      flag;
        public int      index;
        public int      state;
        public string   name;
        public string   rcpid;
        /// <summary>
        /// Number of live entries in attr_list; copy and clear treat attr_list as holding
        /// para_count items.
        /// </summary>
        public int      para_count;
        public TRCP_ATTR[] attr_list;
        public string   rcpbody;
	    public bool     update_flag;
	    bool disposed;

	    public TRCP_INFO()
	    {
        }

	    /// <summary>
	    /// Fills the new object from the recipe found under rcpid in EngAPI.M_RCP, using the
	    /// instance copy; an unknown id leaves only rcpid set.
	    /// </summary>
	    public TRCP_INFO(string rcpid)
        {
            TRCP_INFO	info;

            this.rcpid = rcpid;

            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if(info == null) return;
 
            this.copy(info);
	    }

	    ~TRCP_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            int		i;

            // Strings are reset to empty rather than null.
            name = rcpid = "";
            rcpbody = "";

            // Each attribute is cleared before the array is dropped; with para_count 0, attr_list
            // is left as it is.
            if(para_count > 0)
            {
                for(i=0;i<para_count;i++)
                {
                    if(attr_list[i] != null) attr_list[i].clear();
                }
                attr_list = null;
                para_count = 0;
            }
        }

	    public void  set_rcpbody(string body)
	    {
            rcpbody = body;
        }

	    public void add_para(string para_name, int format, int size, System.IntPtr para_val)
	    {
            if(attr_list == null)
                attr_list = new TRCP_ATTR[1];

            Array.Resize(ref attr_list, para_count+1); 
            attr_list[para_count] = new TRCP_ATTR();
            attr_list[para_count].attrid = para_name;
            attr_list[para_count].format = format;
            attr_list[para_count].asize = size;
            attr_list[para_count].attrdata = class_data_lib.PtrToFormatData(para_val, format, size, 5533);
            para_count++;
        }

	    public void add_para(string para_name, string para_val)
	    {
            if(attr_list == null)
                attr_list = new TRCP_ATTR[1];

            Array.Resize(ref attr_list, para_count+1); 
            attr_list[para_count] = new TRCP_ATTR();
            attr_list[para_count].attrid = para_name;
		    attr_list[para_count].format = (int)D_FORMAT.TYPE_ASCII;
		    attr_list[para_count].asize = class_str.get_str_byte_length(para_val);
            // The string is turned into a pointer by set_value_to_ptr and recorded as TYPE_ASCII
            // with its byte length.
            attr_list[para_count].attrdata = class_data_lib.set_value_to_ptr(para_val);

            para_count++;
        }

        //---------------------------------------------------------
        public int set_attr_list(TRCP_ATTR[] p_list, int p_count)
	    {
            int	i;

            if(attr_list != null)
            {
                // Old attributes are cleared, but only up to the smaller of para_count and the
                // array length.
                for(i=0;i<para_count && i<attr_list.Length;i++)
                    if(attr_list[i] != null) attr_list[i].clear();
            }

            attr_list = new TRCP_ATTR[0];

            para_count = 0;
            // Every entry of p_list below p_count is added again through add_para, which converts
            // each attrdata with PtrToFormatData.
            for(i=0; i<p_count; i++)
            {
                add_para(p_list[i].attrid, p_list[i].format, p_list[i].asize, p_list[i].attrdata);
            }
            return 0;
        }

//-----------------------------------------------------------
        public int copy(TRCP_INFO src_info)
        {
            int		i, err = 0;

            // Unlike the static copy, this does not clear the object first, so when src_info has
            // no attributes the current attr_list and para_count stay.
            if(src_info == null) return -1;

            rcpid = src_info.rcpid;
            index = src_info.index;
            state = src_info.state;
            name = src_info.name;
            rcpbody = src_info.rcpbody;

            if(src_info.para_count > 0 && src_info.attr_list != null)
            {
                attr_list = new TRCP_ATTR[src_info.para_count];
                para_count = src_info.para_count;
                for(i=0;i<src_info.para_count;i++)
                {
                    if(src_info.attr_list[i] != null)
                    {
                        attr_list[i] = new TRCP_ATTR();
                        TRCP_ATTR.copy(ref attr_list[i], src_info.attr_list[i]);
                    }
                }
            }
            return err;

        }

	    public static int copy(ref TRCP_INFO dst_info, TRCP_INFO src_info)
        {
            int		i, err = 0;

            // Clears an existing dst_info or creates one, then deep-copies the attributes through
            // TRCP_ATTR.copy, leaving null source entries null. Returns -1 only for a null source.
            if(src_info == null) return -1;

            if(dst_info != null)
                dst_info.clear();
            else  
                dst_info = new TRCP_INFO();

            dst_info.rcpid = src_info.rcpid;
            dst_info.index = src_info.index;
            dst_info.state = src_info.state;
            dst_info.name = src_info.name;
            dst_info.rcpbody = src_info.rcpbody;

            if(src_info.para_count > 0 && src_info.attr_list != null)
            {
                dst_info.attr_list = new TRCP_ATTR[src_info.para_count];
                dst_info.para_count = src_info.para_count;
                for(i=0;i<src_info.para_count;i++)
                {
                    if(src_info.attr_list[i] != null)
                    {
                        dst_info.attr_list[i] = new TRCP_ATTR();
                        TRCP_ATTR.copy(ref dst_info.attr_list[i], src_info.attr_list[i]);
                    }
                }
            }
            return err;
        }

        static string[]    state_name = {	  "SETUP",
                                              "READY", 
                                              "SELECTING",
                                              "STOP" };
        
	    public static string  get_state_name(int state)
        {
            // States 0 to 3 map to the names above; any other value gives "????".
            if(state < 0 || state >= 4) return "????";
            return state_name[state];
        }
    }

////===========================================================

    public class TRCP_ERR_INFO:IDisposable
    {
        public int         rmack;
        public int         err_count;
        public TERR_INFO[] err_list;
        bool disposed;

	    public TRCP_ERR_INFO():base()
	    {
        }


	    public TRCP_ERR_INFO(int ack):base()
	    {
            rmack = ack;
        }

        ~TRCP_ERR_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            int		i;

            rmack = 0;
            // Each error is cleared before the list is dropped.
            for(i=0;i<err_count;i++)
            {
                if(err_list[i] != null) err_list[i].clear();
            }
            err_list = null;
            err_count = 0;
        }

	    public void set_rmack(int ack)
	    {
            rmack = ack;
        }

	    public void add_err(int err_code, string err_text)
	    {
            if(err_count == 0) err_list = new TERR_INFO[1]; 
	    	else               Array.Resize(ref err_list, err_count+1); 
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = err_code;
            err_list[err_count].errtext = err_text;
            err_count++;
        }

	    public void add_err_info(TERR_INFO rsp_info)
	    {
            if(err_count == 0) err_list = new TERR_INFO[1]; 
	    	else               Array.Resize(ref err_list, err_count+1); 
            // Code and text are copied into a new TERR_INFO, so later changes to rsp_info's fields
            // do not reach this list.
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = rsp_info.errcode;
            err_list[err_count].errtext = rsp_info.errtext;
            err_count++;
        }

        //***********************************************************

	    public static int copy(ref TRCP_ERR_INFO dst, TRCP_ERR_INFO src)
	    {
            int	 i;

            if(src == null) return -1;

            if(dst == null)
                dst = new TRCP_ERR_INFO();
            dst.rmack = src.rmack;
            dst.err_count = src.err_count;
            // The destination list is always reallocated at the source size, even when that size
            // is 0, and its entries are filled through TERR_INFO.copy.
            dst.err_list = new TERR_INFO[src.err_count];
            for(i=0; i<src.err_count; i++)
            {
                dst.err_list[i] = new TERR_INFO();
                TERR_INFO.copy(ref dst.err_list[i], src.err_list[i]);
            }
			return 0;
        }

    }
   
////====================================================================================

    public class TRCP_ACT_INFO
    {
        public String  rmnsspec;
        public int     rmnscmd;

        public TRCP_ACT_INFO()
        {
        }

        public void clear()
	    {
            rmnsspec = "";
            rmnscmd = 0;
        }

	    public void set_rcpid(String id)
	    {
            rmnsspec = id;
        }

	    public void set_action(int cmd)
	    {
            rmnscmd = cmd;
        }
    }

    /// <summary>
    /// Old and new recipe ids for a rename; clear resets both to empty strings.
    /// </summary>
    public class TRCP_RENAME_INFO
    {
        public String rmnsspec;
        public string rmnewns;

        public TRCP_RENAME_INFO()
    	{
        }

        public void clear()
	    {
            rmnsspec = "";
            rmnewns = "";
        }

	    public void set_rmnsspec(String id)
	    {
            rmnsspec = id;
        }

	    public void set_rmnewns(String new_id)
	    {
            rmnewns = new_id;
        }
    }

//===========================================================

    public class TRCP_S15F8_INFO
    {
        public uint            rmspace;
        public TRCP_ERR_INFO   rcp_rsp;
        bool disposed;

	    public TRCP_S15F8_INFO():base()
	    {
            // rcp_rsp is created here, whereas TRCP_S15F10_INFO's default constructor leaves it
            // null.
            rcp_rsp = new TRCP_ERR_INFO();
        }


	    public TRCP_S15F8_INFO(uint rmspace, int rmack):base()
	    {
            rcp_rsp = new TRCP_ERR_INFO();
            this.rmspace = rmspace;
            rcp_rsp.rmack = rmack;
        }

        ~TRCP_S15F8_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            rmspace = 0;
            if(rcp_rsp != null) rcp_rsp.clear();
        }

	    public void set_rmspace(uint	space)
	    {
            rmspace = space;
        }

	    public void add_err(int err_code, string err_text)
	    {
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.add_err( err_code, err_text);
        }

	    public void add_err(TERR_INFO rsp_info)
	    {
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.add_err_info(rsp_info);
        }

        //***********************************************************

	    public static int copy(ref TRCP_S15F8_INFO dst, TRCP_S15F8_INFO src)
	    {
            if(src == null) return -1;

            if(dst == null)
                dst = new TRCP_S15F8_INFO();
            dst.rmspace = src.rmspace;
            // The nested copy's result is not checked, so this returns 0 whenever src is not null;
            // a null src.rcp_rsp leaves dst.rcp_rsp as it was.
            TRCP_ERR_INFO.copy(ref dst.rcp_rsp, src.rcp_rsp);
			return 0;
        }

    }

//===========================================================

    public class TRCP_S15F10_INFO:IDisposable
    {
        public int            rcpstat;
        public string         rcpver;
        public TRCP_ERR_INFO  rcp_rsp;
        bool disposed;

	    public TRCP_S15F10_INFO():base()
	    {
        }


        public TRCP_S15F10_INFO(int stat, string ver, int ack):base()
	    {
            rcpstat = stat;
            rcpver = ver;
            // rcp_rsp is still null in a new object, so this constructor always creates it.
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.rmack = ack;
        }

        ~TRCP_S15F10_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            rcpstat = 0;
            rcpver = "";
            if(rcp_rsp != null) rcp_rsp.clear();
        }

	    public void set_status_version(int status, string version)
	    {
            rcpstat = status;
            rcpver = version;
        }

	    public void set_rmack(int ack)
	    {
            // These methods create rcp_rsp on first use, since the default constructor leaves it
            // null.
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.rmack = ack;
        }

	    public void add_err(int err_code, string err_text)
	    {
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.add_err(err_code, err_text);
        }

	    public void add_err_info(TERR_INFO rsp_info)
	    {
            if(rcp_rsp == null) rcp_rsp = new TRCP_ERR_INFO();
            rcp_rsp.add_err_info(rsp_info);
        }

        //***********************************************************

	    public static int copy(ref TRCP_S15F10_INFO dst, TRCP_S15F10_INFO src)
	    {
            if(src == null) return -1;

            if(dst == null)
                dst = new TRCP_S15F10_INFO();
            dst.rcpstat = src.rcpstat;
            dst.rcpver = src.rcpver;
            // As in TRCP_S15F8_INFO.copy, the nested copy's result does not affect the 0 returned
            // here.
            TRCP_ERR_INFO.copy(ref dst.rcp_rsp, src.rcp_rsp);
			return 0;
        }

    }

    /// <summary>
    /// Recipe id plus an integer code; clear resets them to an empty string and 0.
    /// </summary>
    public class TRCP_RETRIEVE_INFO
    {
        public string         rcpid;
        public int            seccode;

	    public TRCP_RETRIEVE_INFO()
	    {
        }
	
        ~TRCP_RETRIEVE_INFO()
	    {
        }	

        public void clear()
	    {
            rcpid = "";
            seccode = 0;
        }

	    public void set_rcpid(string id)
	    {
            rcpid = id;
        }

	    public void set_seccode(int code)
	    {
            seccode = code;
        }
    } 
}
