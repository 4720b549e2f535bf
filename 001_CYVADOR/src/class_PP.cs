/*
 * Keeps a fixed-capacity table of process-program entries, each a TPP_INFO with an id and a body,
 * found by id through class_hash_string, which maps an id string to a slot index. Free slots form
 * a singly linked chain inside index_id_list, headed by top_ptr, ended by bottom_ptr and
 * terminated by -1: allocate_id takes the head and delete appends at the tail. Public operations
 * lock one static monitor shared by every instance; Monitor is reentrant, so nested locking (set
 * calling allocate_id, delete locking twice) does not block.
 */
namespace CYVADOR
{
    using System;
    using System.Threading;

    public class class_PP : IDisposable
    {
        private bool disposed = false;
        private static object syncObject = new object();
        public class_hash_string hash_tab;
        public int id_count;
        public int[] index_id_list;
        public int max_count;
        public string[] ppid_list;
        private int bottom_ptr;
        private int free_count;
        public TPP_INFO[] pp_info_tab;
        private int top_ptr;
        /// <summary>
        /// Static flag set to 1 whenever set or set_ppbody stores a body; no code here clears it.
        /// </summary>
        public static int v_change = 0;

        /// <summary>
        /// Example with max_id 3: index_id_list becomes [1, 2, -1], top_ptr 0, bottom_ptr 2 and
        /// free_count 3, so slots are handed out as 0, 1, 2. max_id must be at least 1.
        /// </summary>
        public class_PP(int max_id)
        {
            this.max_count = max_id;
            this.pp_info_tab = new TPP_INFO[this.max_count];
            this.hash_tab = new class_hash_string();
            this.index_id_list = new int[this.max_count];
            this.ppid_list = new string[this.max_count];
            for (int i = 0; i < (this.max_count - 1); i++)
            {
                this.index_id_list[i] = i + 1;
            }
            this.index_id_list[this.max_count - 1] = -1;
            this.top_ptr = 0;
            this.bottom_ptr = this.max_count - 1;
            this.id_count = 0;
            this.free_count = this.max_count;
        }

        /// <summary>
        /// Returns the slot already mapped to id, or takes the head of the free chain and registers
        /// it there; -1 when the table is full or the hash table refuses the entry. In the example
        /// above the first new id gets slot 0 and top_ptr moves to 1.
        /// </summary>
        public int allocate_id(string id)
        {
            get_mutex();
            if (this.free_count == 0)
            {
                rls_mutex();
                return -1;
            }
            int src_x = 0;
            int num = 0;
            if (!this.hash_tab.get_id_x(id, ref src_x))
            {
                num = this.top_ptr;
                if (this.hash_tab.put_x_id(num, id))
                {
                    this.top_ptr = this.index_id_list[num];
                    this.free_count--;
                    this.id_count++;
                    this.pp_info_tab[num] = new TPP_INFO();
                    this.pp_info_tab[num].ppid = id;
                    this.ppid_list[num] = id;
                }
                else
                {
                    num = -1;
                }
            }
            else
            {
                num = src_x;
            }
            rls_mutex();
            return num;
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.delete_all_id();
                this.hash_tab.terminate_hash_tab();
                this.index_id_list = new int[0];
                GC.SuppressFinalize(this);
                this.disposed = true;
            }
        }

        /// <summary>
        /// Clears the entry, unmaps it and appends its slot to the tail of the free chain. Example:
        /// deleting slot 0 when the chain is 1 -&gt; 2 sets index_id_list[2] to 0, index_id_list[0]
        /// to -1 and bottom_ptr to 0, giving 1 -&gt; 2 -&gt; 0. If the table was full, top_ptr was
        /// -1 and the freed slot becomes the head.
        /// </summary>
        public void delete(string id)
        {
            get_mutex();
            int index = this.get_x(id);
            if (index != -1)
            {
                TPP_INFO tpp_info = this.get_TPP_INFO(id);
                if (tpp_info != null)
                {
                    get_mutex();
                    tpp_info.ppid = "";
                    tpp_info.ppbody = "";
                    this.pp_info_tab[index] = null;
                    this.hash_tab.hash_tab_delete(index, id);
                    if (this.top_ptr == -1)
                    {
                        this.top_ptr = index;
                    }
                    this.index_id_list[this.bottom_ptr] = index;
                    this.index_id_list[index] = -1;
                    this.ppid_list[index] = null;
                    this.bottom_ptr = index;
                    this.free_count++;
                    this.id_count--;
                    rls_mutex();
                }
            }
            rls_mutex();
        }

        /// <summary>
        /// Leaves pp_info_tab as an empty array, so no entries can be stored afterwards.
        /// </summary>
        public void delete_all_id()
        {
            for (int i = 0; i < this.max_count; i++)
            {
                if (this.pp_info_tab[i] != null)
                {
                    this.delete(this.pp_info_tab[i].ppid);
                }
            }
            this.pp_info_tab = new TPP_INFO[0];
            this.id_count = 0;
        }

        ~class_PP()
        {
            this.Dispose();
        }

        public int get(string id, ref TPP_INFO dst_info)
        {
            int num = 0;
            get_mutex();
            TPP_INFO tpp_info = this.get_TPP_INFO(id);
            if (tpp_info == null)
            {
                num = -1;
            }
            else
            {
                dst_info.ppid = tpp_info.ppid;
                dst_info.ppbody = tpp_info.ppbody;
            }
            rls_mutex();
            return num;
        }

        public static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }

        public int get_id_count()
        {
            return this.id_count;
        }

        /// <summary>
        /// Copies ids in slot order, not insertion order. Returns 0 when empty, -1 when more than
        /// max_id places would be needed, else the number copied.
        /// </summary>
        public int get_id_list(string[] id_list, int max_id)
        {
            if (this.id_count == 0)
            {
                return 0;
            }
            if (this.id_count > max_id)
            {
                return -1;
            }
            int num = 0;
            get_mutex();
            for (int i = 0; i < this.max_count; i++)
            {
                if (this.ppid_list[i] != null)
                {
                    id_list[num++] = this.ppid_list[i];
                    if (num == max_id)
                    {
                        break;
                    }
                }
            }
            rls_mutex();
            return num;
        }

        public string get_ppbody(string id)
        {
            string ppbody = "";
            get_mutex();
            TPP_INFO tpp_info = this.get_TPP_INFO(id);
            if (tpp_info != null)
            {
                ppbody = tpp_info.ppbody;
            }
            rls_mutex();
            return ppbody;
        }

        /// <summary>
        /// Neither this nor get_x locks; callers take the mutex first.
        /// </summary>
        public TPP_INFO get_TPP_INFO(string id)
        {
            int src_x = 0;
            if (!this.hash_tab.get_id_x(id, ref src_x))
            {
                return null;
            }
            return this.pp_info_tab[src_x];
        }

        public int get_x(string id)
        {
            int src_x = 0;
            if (this.hash_tab.get_id_x(id, ref src_x))
            {
                return src_x;
            }
            return -1;
        }

        /// <summary>
        /// Stores a copy of the id and body under id, creating the entry if needed, and sets
        /// v_change. src_info.ppid is overwritten with id. An existing entry is cleared before the
        /// copy; -1 means no slot could be allocated.
        /// </summary>
        public int set(string id, TPP_INFO src_info)
        {
            get_mutex();
            src_info.ppid = id;
            TPP_INFO tpp_info = this.get_TPP_INFO(id);
            if (tpp_info == null)
            {
                this.allocate_id(id);
                tpp_info = this.get_TPP_INFO(id);
                if (tpp_info == null)
                {
                    rls_mutex();
                    return -1;
                }
            }
            else
            {
                tpp_info.clear();
            }
            tpp_info.ppid = src_info.ppid;
            tpp_info.ppbody = src_info.ppbody;
            v_change = 1;
            rls_mutex();
            return 0;
        }

        public int set_ppbody(string id, string ppbody)
        {
            int num = 0;
            get_mutex();
            TPP_INFO tpp_info = this.get_TPP_INFO(id);
            if (tpp_info == null)
            {
                num = -1;
            }
            else
            {
                tpp_info.ppbody = ppbody;
                v_change = 1;
            }
            rls_mutex();
            return num;
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
    }
}
