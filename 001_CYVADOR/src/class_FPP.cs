/*
 * class_FPP is a fixed-capacity table of TFPP_INFO records keyed by a string id. hash_tab maps an
 * id to a slot, and free slots are chained through index_id_list from top_ptr to bottom_ptr.
 * TFPP_INFO holds the id, mdln, softrev and a list of TFPP_CCODE; each code owns an unmanaged
 * buffer and a list of TFPP_PARA, which own buffers of their own. clear and the copy methods free
 * and reallocate those buffers. class_FPP_lib writes a TFPP_INFO to a DSHMSG as nested list items,
 * reads it back, and restores a backup into EngAPI.M_FPP. All instances share one static lock.
 */
using System;
using System.Threading;

namespace CYVADOR
	{
	public class class_FPP : IDisposable
	{
		/// <summary>
		/// One lock for every class_FPP instance. Monitor is re-entrant, so set can call
		/// allocate_id and delete_all_id can call delete while already holding it.
		/// </summary>
		private static object syncObject = new object();
		public	static void get_mutex() { Monitor.Enter(syncObject);}
		public	static void rls_mutex() { Monitor.Exit(syncObject);}

		private	bool	disposed	= false;

		public int		max_count;
		public TFPP_INFO[]	fpp_info_tab;

		/// <summary>
		/// top_ptr is the head of the free-slot chain and bottom_ptr its tail. index_id_list[i]
		/// gives the next free slot after i, with -1 ending the chain.
		/// </summary>
		private	int		top_ptr;
		private	int		bottom_ptr;

		private	int		free_count=0;
		public	int		id_count=0;
		public	int	[]	index_id_list;
		/// <summary>
		/// Runs parallel to the slots; a null entry marks a free slot, and get_id_list scans for
		/// non-null entries.
		/// </summary>
		public	string[] fppid_list;

		public		class_hash_string	hash_tab;
		/// <summary>
		/// Set to 1 by set, set_mdln, set_softrev and delete_all_id; nothing in this code resets
		/// it.
		/// </summary>
		public static int  v_change = 0;



		/// <summary>
		/// Chains every slot as free. For max_id 3, index_id_list is {1, 2, -1}, top_ptr is 0 and
		/// bottom_ptr is 2. A max_id below 1 throws at the index after the loop.
		/// </summary>
		public class_FPP(int max_id)
		{
            this.max_count = max_id;
			fpp_info_tab	= new TFPP_INFO[max_count];

			hash_tab		= new class_hash_string();
			index_id_list	= new int[max_count];
			fppid_list		= new string[max_count];

			for(int i=0; i<max_count-1; i++)
				index_id_list[i] = i+1;

			index_id_list[max_count -1] = -1;

			top_ptr		= 0;
			bottom_ptr	= max_count -1;
			id_count	= 0;
			free_count	= max_count;
		}


		~class_FPP()
		{
			Dispose();
		}

		public void Dispose()
		{
			if(disposed == false)
			{
				this.delete_all_id();
				this.hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
				GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}

		/// <summary>
		/// Returns the slot for id, or -1 if the id is absent; no lock is taken.
		/// </summary>
		public int get_x(string id)
        {
            int x=0;

            if(this.hash_tab.get_id_x(id, ref x) != true)
                return(-1);

            return(x);
        }

        public	TFPP_INFO get_TFPP_INFO(string id)
        {
            int x=0;

            if(this.hash_tab.get_id_x(id, ref x) != true)
                return(null);

            return(fpp_info_tab[x]);
        }

		/// <summary>
		/// Returns the existing slot if the id is already present. Otherwise it takes the head slot
		/// and advances top_ptr. In a fresh table of 3, the first id gets slot 0 and top_ptr
		/// becomes 1. When free_count is 0, it returns -1 before the lookup, even for an id already
		/// present.
		/// </summary>
		public int allocate_id(string id)
        {
			int x=0, ret_val;

			if(free_count == 0) return -1;
			
			get_mutex();

            if(this.hash_tab.get_id_x(id, ref x) != true)
            {
                int ptr = this.top_ptr;

                // If the hash insert fails, the free chain is left untouched and -1 is returned.
                if(this.hash_tab.put_x_id(ptr, id)	== true)
                {
					this.top_ptr	= index_id_list[ptr];
					this.free_count-= 1;
					this.id_count	+= 1;

					this.fpp_info_tab[ptr]	= new TFPP_INFO();
					this.fpp_info_tab[ptr].fppid = id;
					this.fppid_list[ptr] = id;
							
                }
                else
					ptr = -1;

				ret_val = ptr;
            }	
			else
				ret_val = x;
			
			rls_mutex();
			return ret_val;
			}


		/// <summary>
		/// Writes id into the caller's src_info.fppid and then stores a deep copy. An existing
		/// record is cleared and refilled, while a new id gets a slot; -1 means no slot could be
		/// allocated.
		/// </summary>
		public int set	(string id, TFPP_INFO src_info)
		{

		int ret_val=0;

			get_mutex();				
			src_info.fppid = id;
            TFPP_INFO info	= get_TFPP_INFO(id);

            if(info == null)
			{
				if(allocate_id(id) == -1)
				{
					rls_mutex();
					return -1;
				}
				info	= get_TFPP_INFO(id);
			}
			else
				info.clear();

			ret_val	= TFPP_INFO.copy(ref info, src_info);
			v_change = 1;
			rls_mutex();
			return ret_val;
		}
        
		/// <summary>
		/// Deep-copies the stored record into dst_info, creating it if it is null; returns -1 for
		/// an unknown id.
		/// </summary>
		public int get(string id, ref TFPP_INFO dst_info)
        {
            int ret_val = 0;

			get_mutex();

            TFPP_INFO info	= get_TFPP_INFO(id);

			if(info == null)
				ret_val	= -1;
			else
				ret_val = TFPP_INFO.copy(ref dst_info, info);
			
			rls_mutex();
			return ret_val;
        }

		/// <summary>
		/// The record is looked up before the lock is taken; only the field write happens under the
		/// lock.
		/// </summary>
		public int set_mdln(string id, string mdln)
        {
			TFPP_INFO FPP_spec = get_TFPP_INFO(id);

            if(FPP_spec == null)
				return -1;

            get_mutex();

            FPP_spec.mdln = mdln;
			v_change = 1;

            rls_mutex();
			return 0;
        }
		
		public int set_softrev(string id, string softrev)
        {
			TFPP_INFO FPP_spec = get_TFPP_INFO(id);

            if(FPP_spec == null)
				return -1;

            get_mutex();

            FPP_spec.softrev = softrev;
			v_change = 1;

            rls_mutex();
			return 0;
        }

		public int get_mdln(string id, ref string mdln)
		{
			TFPP_INFO FPP_spec = get_TFPP_INFO(id);

            if(FPP_spec == null)
				return -1;

            get_mutex();

            mdln = FPP_spec.mdln;

			rls_mutex();
			return 0;
		}

		public int get_softrev(string id, ref string softrev)
		{
			TFPP_INFO FPP_spec = get_TFPP_INFO(id);

            if(FPP_spec == null)
				return -1;

            get_mutex();

            softrev = FPP_spec.softrev;

			rls_mutex();
			return 0;
		}



		public int	get_id_count()
		{
			return(id_count);
		}


		/// <summary>
		/// Returns 0 for an empty table and -1 when there are more ids than max_id. Otherwise it
		/// fills id_list in slot order and returns the number written, so id_list needs room for at
		/// least id_count entries.
		/// </summary>
		public int get_id_list(string[] id_list, int max_id)
		{
			int list_cnt=0;

			if(id_count == 0)  return(0);
			if(id_count > max_id) return(-1);

			get_mutex();

			for(int i=0; i<max_count; i++)
			{
				if (fppid_list[i] != null)
				{
					id_list[list_cnt++] = fppid_list[i];

					if(list_cnt == max_id) break;
				}
			}

			rls_mutex();
			return(list_cnt);
		}


		/// <summary>
		/// Each delete returns its slot to the free chain. The table array is then replaced, and
		/// id_count is set to 0.
		/// </summary>
		public	void delete_all_id()
		{
			get_mutex();

			for(int i=0; i<max_count; i++)
			{
                if(fpp_info_tab[i] != null)
                    delete(fpp_info_tab[i].fppid);
			}

			this.fpp_info_tab = new TFPP_INFO[max_count];	

			this.id_count	= 0;
			v_change = 1;
			rls_mutex();
		}


		/// <summary>
		/// Frees the record's buffers, removes the id from the hash, and appends the slot to the
		/// tail of the free chain.
		/// </summary>
		public	void delete(string id)
		{
			get_mutex();

			int    x  = get_x(id);

            if(x == -1) { rls_mutex(); return; }

            TFPP_INFO fpp_info = get_TFPP_INFO(id);

            if(fpp_info == null) { rls_mutex(); return; }

			fpp_info.clear();

			fpp_info_tab[x]	= null;

			hash_tab.hash_tab_delete(x, id);
			// A full table has an empty chain, so the freed slot must also become its head. With 2
			// slots in use, deleting slot 0 sets top_ptr to 0, links index_id_list[1] to 0, and
			// then makes 0 the tail.
			if(free_count == 0) top_ptr = x;
			index_id_list[bottom_ptr] = x;
			index_id_list[x] = -1;
			fppid_list[x] = null;
			bottom_ptr = x;

			free_count++;
			id_count--;

			rls_mutex();
        }
	}

	/// <summary>
	/// One stored record. flag, name and index are kept apart from the id, model and revision
	/// strings; the code entries own unmanaged memory through TFPP_CCODE.
	/// </summary>
	public class TFPP_INFO : IDisposable
		{
		public int		flag;
		public int		index;
		public int		state;

		public	string	name;
		public	string	fppid;
		public	string	mdln;
		public	string	softrev;

		public	int		ccode_count;
		public	TFPP_CCODE[]	ccode_list;

		private	bool disposed = false;

        public TFPP_INFO()
        {
        }
		/// <summary>
		/// Fills the record from the global EngAPI.M_FPP table; if the id is unknown, the object
		/// stays empty.
		/// </summary>
		public TFPP_INFO(string id)
        {
            TFPP_INFO tmp_info = EngAPI.M_FPP.get_TFPP_INFO(id);

            if(tmp_info == null)
                return;

            this.copy(tmp_info);
        }

		~TFPP_INFO() {Dispose();}

		public void Dispose()
		{
			if(disposed == false)
			{
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}

		/// <summary>
		/// Resets the strings and frees every code entry's buffers; flag and name are left as they
		/// are.
		/// </summary>
		public	void clear()
		{
			index		= 0;
			state		= 0;
			fppid		= null;
			mdln		= null;
			softrev		= null;
            clear_list(ref ccode_list);
		}

		public void set_fppid_info(string id, string mdln, string softrev)
		{
            fppid = id;
			this.mdln = mdln;
			this.softrev = softrev;
		}

		/// <summary>
		/// Grows the array by one and stores a deep copy of info, so the caller keeps ownership of
		/// its own object. Returns the new count.
		/// </summary>
		public	int add_ccode(TFPP_CCODE info)
		{
			if(ccode_count == 0)
				ccode_list = new TFPP_CCODE[1];
			else
				Array.Resize <TFPP_CCODE> (ref ccode_list, ccode_count+1);

			ccode_list[ccode_count] = new TFPP_CCODE();

TFPP_CCODE.copy(ref ccode_list[ccode_count], info);


			ccode_count++;

			return(ccode_count);
		}

		/// <summary>
		/// Copies the first count entries of list, so count must not exceed list.Length. The
		/// existing entries are not cleared first.
		/// </summary>
		public int set_ccode_list(TFPP_CCODE[] list, int count)
        {
			if(list == null)
				return(-1);

			this.ccode_count = count;

			if(count > 0)
			{
				this.ccode_list = new TFPP_CCODE[count];

				for(int i=0; i<count; i++)
				{
					this.ccode_list[i] = new TFPP_CCODE();
					TFPP_CCODE.copy(ref this.ccode_list[i], list[i]);
				}
			}

			return(0);

        }
		

		/// <summary>
		/// Each code's clear frees its unmanaged buffers before the array reference is dropped.
		/// </summary>
		private	void clear_list(ref TFPP_CCODE[] list)
		{
			if(ccode_count > 0)
			{
				for(int i=0; i<ccode_count; i++)
				{
					ccode_list[i]?.clear();
				}
			}

			ccode_count	= 0;
			ccode_list	= null;
		}

		
		/// <summary>
		/// Unlike the static copy, this does not clear the target first, and it leaves flag, name
		/// and index unchanged.
		/// </summary>
		public int copy(TFPP_INFO src)
		{
			if(src == null)
				return(-1);
			
			this.state		= src.state;
			this.fppid		= src.fppid;
			this.mdln		= src.mdln;
			this.softrev	= src.softrev;
			this.ccode_count = src.ccode_count;

			if(src.ccode_count > 0)
			{
				this.ccode_list	= new TFPP_CCODE[src.ccode_count];

				for(int i=0; i<src.ccode_count; i++)
				{
					this.ccode_list[i] = new TFPP_CCODE();
					TFPP_CCODE.copy(ref this.ccode_list[i], src.ccode_list[i]);
				}
			}

			return(0);
		}
		
		/// <summary>
		/// dst is cleared first, which frees its unmanaged buffers, and is then refilled with fresh
		/// copies. name and index are not copied.
		/// </summary>
		public static int copy(ref TFPP_INFO dst, TFPP_INFO src)
		{
			if(src == null)
				return(-1);

			if(dst == null)
				dst = new TFPP_INFO();
			else
				dst.clear();
			
			dst.state		= src.state;
			dst.flag		= src.flag;
			dst.fppid		= src.fppid;
			dst.mdln		= src.mdln;
			dst.softrev		= src.softrev;
			dst.ccode_count = src.ccode_count;

			if(src.ccode_count > 0)
			{
				dst.ccode_list	= new TFPP_CCODE[src.ccode_count];

				for(int i=0; i<src.ccode_count; i++)
				{
					dst.ccode_list[i] = new TFPP_CCODE();
					TFPP_CCODE.copy(ref dst.ccode_list[i], src.ccode_list[i]);
				}
			}

			return(0);
			}

	}

	
	/// <summary>
	/// One code entry: ccode is an unmanaged buffer owned by this object and freed in clear, and
	/// para_list holds its parameters.
	/// </summary>
	public class TFPP_CCODE : IDisposable
		{
		public int ccode_fmt;
		public int ccode_size;
		public IntPtr ccode;

		public int para_count;
		public TFPP_PARA[] para_list;

		private	bool disposed = false;

		~TFPP_CCODE() 
		{
			Dispose();
		}

		public void Dispose()
		{
			if(disposed == false)
			{
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}

		public	void clear()
		{
			this.ccode_fmt		= 0;
			this.ccode_size		= 0;

			if(ccode != IntPtr.Zero)
				DSH_Malloc.FreeMemory(ccode);
			ccode = IntPtr.Zero;

			if(para_count > 0)
			{
				for(int i=0; i<para_count; i++)
					para_list[i]?.clear();
			}
			para_count	= 0;
			para_list	= null;
		}

		/// <summary>
		/// Allocates the element size for fmt times size, then copies size elements from c_code
		/// into that buffer.
		/// </summary>
		public int set_ccode(int fmt, int size, IntPtr c_code)
		{
			ccode_fmt = fmt;
			ccode_size = size;

			this.ccode = DSH_Malloc.AllocMem(HSMS_LIB.get_data_fmt_size(fmt)*ccode_size, 9010);
			return class_data_lib.CopyPtrToFormatData(ref ccode, c_code, ccode_fmt, size);
		}
       
        /// <summary>
        /// For ASCII, ccode_size is the byte length from get_str_byte_length, not the character
        /// count.
        /// </summary>
        public int set_ccode(string c_code)
        {
			ccode_fmt = MDLN.LIB.ITEM_TYPE.ASCII;
			ccode_size = class_str.get_str_byte_length(c_code);
			ccode = DSH_Malloc.StrToTasmMem(c_code, 1075);
			return 0;
		}

		/// <summary>
		/// The temporary parameter is deep-copied into the list, then cleared so that only the
		/// list's copy of the buffer remains.
		/// </summary>
		public	int add_para(string para)
		{
			TFPP_PARA para_tmp = new TFPP_PARA();

			para_tmp.set(para);
			add_para(para_tmp);

			para_tmp.clear();
			return(0);
		}

		/// <summary>
		/// The copy built from paraval is freed once add_para has made its own copy in the list.
		/// </summary>
		public int add_para(int fmt, int size, IntPtr paraval)
		{
			TFPP_PARA para_tmp = new TFPP_PARA();

			para_tmp.para_fmt = fmt;
			para_tmp.para_size = size;
            para_tmp.para = class_data_lib.PtrToFormatData(paraval, fmt, size, 5502);

			int ret_val = this.add_para(para_tmp);

			DSH_Malloc.FreeMemory(para_tmp.para);
			para_tmp.para = IntPtr.Zero;
			return ret_val;
		}

		/// <summary>
		/// The array grows by exactly one slot per call, and the entry is a deep copy of para_info.
		/// </summary>
		public	int add_para(TFPP_PARA para_info)
		{
			if(para_count == 0)
				para_list = new TFPP_PARA[1];
			else
				Array.Resize <TFPP_PARA> (ref para_list, para_count+1);

			para_list[para_count] = new TFPP_PARA();

			TFPP_PARA.copy(ref para_list[para_count], para_info);

			para_count++;
			return(0);
		}

		public	int set_para(TFPP_PARA[] p_list, int p_count)
		{
			para_count	= p_count;

			if(p_count > 0)
			{
				para_list	= new TFPP_PARA[p_count];
		
				for(int i=0; i<p_count; i++)
				{
					para_list[i] = new TFPP_PARA();
					TFPP_PARA.copy(ref para_list[i], p_list[i]);
				}
			}
			else
				para_list	= null;

			return(0);
		}

		/// <summary>
		/// Unlike TFPP_INFO.copy, dst_info is not cleared first. The code buffer is copied only
		/// when its size is positive.
		/// </summary>
		public	static int copy(ref TFPP_CCODE dst_info, TFPP_CCODE src_info)
		{
			int rtn_val=0;
			
			if(src_info == null)		return(-1);
			if(dst_info == null)
				dst_info = new TFPP_CCODE();


			if(src_info.ccode_size > 0)
			{
                dst_info.set_ccode(src_info.ccode_fmt, src_info.ccode_size, src_info.ccode);

			}

			dst_info.para_count = src_info.para_count;

			if(src_info.para_count > 0)
			{
				dst_info.para_list = new TFPP_PARA[src_info.para_count];

				for(int i=0; i<src_info.para_count; i++)		
				{
					dst_info.para_list[i] = new TFPP_PARA();
					TFPP_PARA.copy(ref dst_info.para_list[i], src_info.para_list[i]);
				}
			}

			return(rtn_val);
		}

	}


	/// <summary>
	/// One parameter value; para is an unmanaged buffer owned by this object and released in clear.
	/// </summary>
	public	class TFPP_PARA : IDisposable
	{
        //	format		: data type of parameter.(ACSII, Decimal, etc..)
		//	para_size	: size of the parameter.

        public int para_fmt;
		public int para_size;
		public IntPtr para;

		private	bool disposed = false;

		~TFPP_PARA() 
		{
			Dispose();
		}

		public void Dispose()
		{
			if(disposed == false)
			{
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}

		public void clear()
		{
			para_fmt = 0;
			para_size = 0;

			if(para != IntPtr.Zero)
				DSH_Malloc.FreeMemory(para);
			para = IntPtr.Zero;
		}


		/// <summary>
		/// clear runs first, so any previous buffer is freed before the new one is allocated.
		/// </summary>
		public int	set(int fmt, int size, IntPtr para)
		{
			this.clear();

			this.para_fmt = fmt;
			this.para_size = size;
			this.para = DSH_Malloc.AllocMem(HSMS_LIB.get_data_fmt_size(fmt)*this.para_size, 9011);
			return class_data_lib.CopyPtrToFormatData(ref this.para, para, this.para_fmt, size);
		}

		public int set(string para)
		{
			this.clear();

			para_fmt = MDLN.LIB.ITEM_TYPE.ASCII;
			para_size = class_str.get_str_byte_length(para);
			this.para = DSH_Malloc.StrToTasmMem(para, 1076);

			return 0;
		}

		/// <summary>
		/// Gives dst_info its own buffer made from src_info.para, so the two objects can be cleared
		/// independently.
		/// </summary>
		public static int copy(ref TFPP_PARA dst_info, TFPP_PARA src_info)
		{
			if(src_info == null)	return(-1);
			if(dst_info == null)
				dst_info = new TFPP_PARA();
			
			dst_info.para_fmt	= src_info.para_fmt;
			dst_info.para_size	= src_info.para_size;

            dst_info.para = class_data_lib.PtrToFormatData(src_info.para, src_info.para_fmt, src_info.para_size, 5503);

			return(0);
			}
	}


	public class	class_FPP_lib
		{
		static int BUFF_SIZE=4096;

		/// <summary>
		/// Writes L,4 {fppid, mdln, softrev, L,n {L,2 {code, L,m {params}}}}. If any put fails, the
		/// message is freed and -1 is returned.
		/// </summary>
		public static int EncodeTFPP_INFO(ref DSHMSG smsg, TFPP_INFO info)
			{
			int rtn_val=0;

			rtn_val	=	HSMS.D_PutITEM_L(ref smsg, 4);
		
			if(rtn_val >= 0)		rtn_val	=	HSMS.D_PutITEM_A(ref smsg ,info.fppid);
			if(rtn_val >= 0)		rtn_val	=	HSMS.D_PutITEM_A(ref smsg ,info.mdln);
			if(rtn_val >= 0)		rtn_val	=	HSMS.D_PutITEM_A(ref smsg ,info.softrev);
			if(rtn_val >= 0)		rtn_val	=	info.ccode_count =HSMS.D_PutITEM_L(ref smsg ,info.ccode_count);
            

			if(rtn_val >= 0 && rtn_val > 0)
				{
				for(int idx=0; idx<info.ccode_count; idx++)
					{
						rtn_val = HSMS.D_PutITEM_L(ref smsg,2);
						if(rtn_val < 0) 
							break;

						rtn_val = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ccode_format(), info.ccode_list[idx].ccode, info.ccode_list[idx].ccode_size);
						if(rtn_val <= 0)
							break;
		
						rtn_val = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[idx].para_count);
						if(rtn_val < 0) 
							break;
					
						for(int jdx=0; jdx<info.ccode_list[idx].para_count; jdx++)
						{
							rtn_val = HSMS.D_PutItem(ref smsg,
								info.ccode_list[idx].para_list[jdx].para_fmt,
								info.ccode_list[idx].para_list[jdx].para,
								info.ccode_list[idx].para_list[jdx].para_size);
							if(rtn_val < 0) 
								break;
						}

						if(rtn_val < 0)
							break;
					
					}
				}
				

			if(rtn_val < 0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return(-1);
			}

			return(0);
			}


		/// <summary>
		/// Mirrors the encode layout. Each item is read into one 4096-byte scratch buffer and then
		/// copied into fresh unmanaged memory. smsg.next supplies the format of the next item
		/// before it is read.
		/// </summary>
		public static int DecodeTFPP_INFO(ref DSHMSG smsg, ref TFPP_INFO info)
			{
			int rtn_val=0;

			IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 9214);

			rtn_val = HSMS.D_GetITEM_LX(ref smsg, 4);
			if(rtn_val >= 0) rtn_val=HSMS.D_GetITEM_A(ref smsg, ref info.fppid);
			if(rtn_val >= 0) rtn_val=HSMS.D_GetITEM_A(ref smsg, ref info.mdln);
			if(rtn_val >= 0) rtn_val=HSMS.D_GetITEM_A(ref smsg, ref info.softrev);
			if(rtn_val >= 0) 
			{
				rtn_val=info.ccode_count = HSMS.D_GetITEM_L(ref smsg);
			}
			
			int idx, jdx;
			if(rtn_val >= 0 && rtn_val>0)
			{
				int ccode_total = info.ccode_count;
				info.ccode_list = new TFPP_CCODE[0];
				info.ccode_count = 0;
				for(idx=0;idx<ccode_total;idx++)
				{
					Array.Resize <TFPP_CCODE> (ref info.ccode_list, idx+1);
					info.ccode_list[idx] = new TFPP_CCODE();
					// Counts are raised before each read, so on a failure info.clear() reaches
					// every entry created so far and frees its buffers.
					info.ccode_count = idx+1;

					rtn_val= HSMS.D_GetITEM_LX(ref smsg,2);
					if(rtn_val <0 ) 
						break;

					info.ccode_list[idx].ccode_fmt = smsg.next;
					rtn_val =HSMS.D_GetItem(ref smsg,smsg.next,buff,BUFF_SIZE);
					if(rtn_val <=0 ) 
						break;
					
					info.ccode_list[idx].ccode_size =  rtn_val;
                    info.ccode_list[idx].ccode = class_data_lib.PtrToFormatData(buff, info.ccode_list[idx].ccode_fmt, info.ccode_list[idx].ccode_size,5500);
					

					rtn_val = HSMS.D_GetITEM_L(ref smsg);
					if(rtn_val < 0) 
						break;

					int para_total = rtn_val;
					info.ccode_list[idx].para_count = 0;
					if (para_total != 0)
					{
						info.ccode_list[idx].para_list = new TFPP_PARA[0];
						for(jdx=0;jdx<para_total;jdx++)
						{
							Array.Resize <TFPP_PARA> (ref info.ccode_list[idx].para_list, jdx+1);
							info.ccode_list[idx].para_list[jdx] = new TFPP_PARA();
							info.ccode_list[idx].para_count = jdx+1;
							info.ccode_list[idx].para_list[jdx].para_fmt = smsg.next;
							rtn_val = HSMS.D_GetItem(ref smsg, smsg.next, buff, BUFF_SIZE);
							if(rtn_val < 0)	
								break;

							info.ccode_list[idx].para_list[jdx].para_size = rtn_val;
							info.ccode_list[idx].para_list[jdx].para = class_data_lib.PtrToFormatData(buff, info.ccode_list[idx].para_list[jdx].para_fmt, info.ccode_list[idx].para_list[jdx].para_size, 5501);
						}
						if(rtn_val < 0)	
							break;
					}
				}
			}

			// The scratch buffer is released on both the success path and the failure path.
			DSH_Malloc.FreeMemory(buff);

			if(rtn_val < 0)
				{
				info.clear();
				return(-1);
				}

			return(0);
		}

		/// <summary>
		/// An existing record is cleared before set, which clears and refills it again; both
		/// branches store info through EngAPI.M_FPP.set and return -1 on failure.
		/// </summary>
		public static int restore_backup_data(TFPP_INFO info)
		{
			int status = 0;

			TFPP_INFO current_info = EngAPI.M_FPP.get_TFPP_INFO(info.fppid);

			if(current_info != null)
			{
				current_info.clear();
				status = EngAPI.M_FPP.set(info.fppid, info);
			}
			else
				status = EngAPI.M_FPP.set(info.fppid, info);
			

			if(status < 0)			return -1;

			return 0;
		}
	}

	}
