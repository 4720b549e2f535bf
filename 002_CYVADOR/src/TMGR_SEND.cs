/*
 * Keeps a fixed table of 128 message slots, with a free list threaded through index_tab and a hash
 * from transaction id to slot. index_tab[i] holds the next free slot, -1 marks the list's tail,
 * and -2 marks a slot in use. Slots are taken from top_ptr and returned behind bottom_ptr, so they
 * are reused first in, first out. Until init runs, free_count is 0 and every allocation returns
 * -1.
 */
using System;
using CYVADOR;		//COMM_CONST

namespace CYVADOR
{
	public class TMGR_SEND
	{
		public TMSG_MGR_INFO[] smgr_tab   = new TMSG_MGR_INFO[MAX_COUNT];
		private int    top_ptr, bottom_ptr, free_count;
		private int[]  index_tab          = new int[MAX_COUNT];      

		private static int     MAX_COUNT = 128;
		private class_hash_bin hash_tab =  new class_hash_bin();
		private object syncObject           = new Object();  
		
		public TMGR_SEND()
		{
		}

		/// <summary>
		/// After init the chain is 0→1→…→127→-1 with top 0 and bottom 127; the first allocation
		/// returns 0 and moves top to 1.
		/// </summary>
		public void init()
		{
			free_count  = MAX_COUNT;
            top_ptr     = 0;
			bottom_ptr  = MAX_COUNT - 1;

			for (int i = 0; i < (MAX_COUNT - 1)  ; i++)
				index_tab[i] = (i+1);

			index_tab[MAX_COUNT - 1] = -1;
		}

		public int get_free_tab_index()
		{
			 int index = 0;
	
		     System.Threading.Monitor.Enter(syncObject);

			if( free_count == 0) 
                 index = -1;
			else {
                index       = top_ptr;
                top_ptr     = index_tab[index];
                free_count--;
                index_tab[index] = -2;

                if( free_count == 0) bottom_ptr = -1;
            }

		    System.Threading.Monitor.Exit(syncObject);

            return   index;
		}

		/// <summary>
		/// If every slot was in use, the freed slot becomes both head and tail; otherwise it is
		/// linked after the old tail.
		/// </summary>
		public void free_tab(int index)
		{
            System.Threading.Monitor.Enter(syncObject);

            if( free_count == 0) {
                 bottom_ptr  = index;
                 top_ptr     = index;
            }
            else {
                index_tab[bottom_ptr] = index; 
                bottom_ptr  = index;
            }
            index_tab[index] =  -1;
            free_count++;
            smgr_tab[index].Dispose();

            System.Threading.Monitor.Exit(syncObject);
        }

		/// <summary>
		/// Returns -1 for an index outside 0 to 127 or one not marked in use (-2); otherwise copies
		/// info into the slot under the lock.
		/// </summary>
		public int put_mgr_tab(int index, TMSG_MGR_INFO info)
		{
           if( (index < 0) || (index >= MAX_COUNT)) return -1;
           if(  index_tab[index] != -2) return -1;
           int retc = 0;
           System.Threading.Monitor.Enter(syncObject);
           TMSG_MGR_INFO.copy(ref smgr_tab[index], info); 
          System.Threading.Monitor.Exit(syncObject);

          return   retc;
		}

        public TMSG_MGR_INFO get_mgr_tab(int  index)
        {
            if( (index < 0) || (index >= MAX_COUNT)) return null;
            return smgr_tab[index];         
        }

		public void put_mgrx_by_trid(int trid, int mgrx)
		{
			hash_tab.put_x_id(trid, (uint)mgrx);
		}

		/// <summary>
		/// A successful lookup also deletes the entry, so each trid resolves to its slot only once.
		/// </summary>
		public int get_mgrx_by_trid(int trid)
		{
			uint mgr_index = 0;

			if (hash_tab.get_x_id(trid, ref mgr_index))
			{
				hash_tab.del_hash_x_id_tab(trid);
				return (int)mgr_index;
			}

			return -1;
		}
		public void del_hash_trid(int trid)
		{
			hash_tab.del_hash_x_id_tab(trid);
		}

		public int get_free_count()
		{
			return free_count;
		}
    };
}
