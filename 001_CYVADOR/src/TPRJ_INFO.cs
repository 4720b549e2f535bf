/*
 * Stores process-job records in a fixed-capacity table keyed by job id. class_PRJ maps each id to
 * a slot through class_hash_string. It hands out slots from a free list threaded through
 * index_id_list between top_ptr and bottom_ptr, and delete returns freed slots to the tail of that
 * list. Most of its accessors lock one static monitor shared by every instance, and most of those
 * that change records raise the static v_change flag. TPRJ_INFO carries a job's carriers, material
 * ids, recipe, pause event ids and state, and its copy methods deep-copy those arrays. TPRJ_LIST,
 * TPRJ_DEQ_INFO and the state types package jobs, ids or id-and-state pairs as growable lists.
 */
using System;

namespace CYVADOR
{
    #region TPRJ_INFO
    /// <summary>
    /// Slot allocator and store for TPRJ_INFO records. The constructor argument fixes the capacity,
    /// and slots are reused after delete.
    /// </summary>
    public class class_PRJ :IDisposable
    {
        /// <summary>
        /// get_mutex and rls_mutex wrap Monitor.Enter and Monitor.Exit on one static object, so all
        /// instances share a single lock. The monitor is re-entrant, which lets set call
        /// allocate_id and delete_all_id call delete while already holding it. Each Enter must be
        /// matched by one Exit on the same thread.
        /// </summary>
        public static void get_mutex() { System.Threading.Monitor.Enter(syncObject); }
        public static void rls_mutex() { System.Threading.Monitor.Exit(syncObject); }
        /// <summary>
        /// Set to 1 by methods that change stored records; nothing in this class sets it back to 0.
        /// </summary>
        public static Int32 v_change = 0;
        private static object syncObject = new object();

        #region PRJ

        private bool disposed = false;   // 避免重复释放，冗余操作
        public int max_count;   // 本管理器支持的项目ID最大数量
        public TPRJ_INFO[] prj_info_tab;   // 项目ID 指向数组表

        /// <summary>
        /// Head of the free-slot chain, meaning the slot that allocate_id hands out next. It
        /// becomes -1 when the last free slot is taken; free_count is then 0, so allocate_id
        /// returns -1 before reading it.
        /// </summary>
        private int top_ptr;      // 顶部项目ID
        /// <summary>
        /// Tail of the free-slot chain. delete links each freed slot after it, so freed slots are
        /// reused only after the slots that were already free.
        /// </summary>
        private int bottom_ptr;   // 结尾项目ID
        private int free_count;   // 空闲项目ID
        /// <summary>
        /// Number of slots holding a record. allocate_id and delete move it and free_count in
        /// opposite directions, so the two always add up to max_count.
        /// </summary>
        public int id_count;     // 使用中 项目ID数量
        /// <summary>
        /// Free-list links: for a free slot i, index_id_list[i] is the next free slot, or -1 at the
        /// end of the chain.
        /// </summary>
        public int[] index_id_list;
        /// <summary>
        /// Id stored per slot, null for free slots; get_id_list scans this array to list ids in
        /// slot order.
        /// </summary>
        public string[] prjid_list;

        public class_hash_string hash_tab = null;  // 哈希表项目ID对应的 项目ID序号index

        // 构造
        public class_PRJ(int max_id)
        {
            max_count = max_id;
            prj_info_tab = new TPRJ_INFO[max_count];
            hash_tab = new class_hash_string();
            index_id_list = new int[max_count];
            prjid_list = new string[max_count];

            // Chains every slot into the free list in order; for example, max_id 3 gives links [1,
            // 2, -1] with top_ptr 0 and bottom_ptr 2.
            for (int i = 0; i < max_count - 1; i++)
                index_id_list[i] = i + 1;
            // max_id must be at least 1, otherwise this index is out of range.
            index_id_list[max_count - 1] = -1;

            top_ptr = 0; bottom_ptr = max_count - 1; id_count = 0; free_count = max_count;
        }
        // 析构
        ~class_PRJ()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        // 获取项目ID
        public int get_x(string id)
        {
            int x = 0;
            // Returns the slot index for id, or -1 when the hash table has no entry for it. This
            // lookup does not take the lock.
            if (hash_tab.get_id_x(id, ref x) == true) return x;
            return -1;
        }

        // 查找id
        public TPRJ_INFO get_TPRJ_INFO(string id)
        {
            // Returns the stored record itself, not a copy, so changes a caller makes through it
            // skip the lock and v_change.
            int x = 0;
            if (hash_tab.get_id_x(id, ref x) == false) return null;
            return this.prj_info_tab[x];
        }

        //追加项目信息
        public int allocate_id(string id)
        {
            // Returns the slot for id. That is the existing slot when the id is already
            // registered, a new slot from the head of the free list otherwise, or -1 when the
            // table is full or the hash insert fails. Registering the same id twice yields the
            // same slot.
            int x = 0, index;
            if (free_count == 0) return -1;   // 如果已经满了，操作失败
            get_mutex();
            if (this.hash_tab.get_id_x(id, ref x) == false)   //  判断 此次ID 当前是否 未注册
            {
                index = this.top_ptr;   // 码表 指针赋予数值


                if (this.hash_tab.put_x_id(index, id) == true)
                {
                    // The head advances only after the hash insert has succeeded, so a failed
                    // insert leaves the free list unchanged. For example, with links [1, 2, -1]
                    // and top_ptr 0, the first id gets slot 0 and top_ptr becomes 1.
                    top_ptr = this.index_id_list[index];
                    free_count--;
                    id_count++;
                    // The new record is empty apart from prjid; set fills in the rest by copying.
                    this.prj_info_tab[index] = new TPRJ_INFO();
                    this.prj_info_tab[index].prjid = id;
                    this.prjid_list[index] = id;
                }
                else index = -1;
            }
            else
            {
                index = x;
            }
            rls_mutex();
            return index;
        }

        // 写入项目ID信息
        public int set(string id, TPRJ_INFO src_info)    // 相当于写入数据
        {
            int rc = 0;
            get_mutex();
            // The finally block releases the lock on the early return of -1 and on exceptions as
            // well. allocate_id takes the same monitor again inside this block.
            try
            {
            // Writes the id into the caller's object, so the record is stored under id even if
            // src_info carried a different prjid.
            src_info.prjid = id;

            TPRJ_INFO info = this.get_TPRJ_INFO(id);  //  -> TPRJ_INFO info = this.hash_tab[x];  // 通过项目ID 获取 项目数据集合内容
            if (info == null)   // 当通过get_TPRJ_INFO 项目ID 在集合找不到内容是，执行注册内容步骤
            {
                this.allocate_id(id);   //  注册内容     
                info = this.get_TPRJ_INFO(id);  // 在执行get_TPRJ_INFO方法
                // When the table is full or the hash insert failed there is no record to fill, so
                // set returns -1.
                if (info == null) return -1;
            }
            else
                info.clear(); // info 已经存在时先清空再复制进去


            // Copy keeps the destination's car_list when the source car_count is 0, so clearing an
            // existing record first is what drops its old carriers.
            rc = TPRJ_INFO.copy(ref info, src_info);

            v_change = 1;
            }
            finally
            {
                rls_mutex();
            }

            return rc;
        }
        // 读取项目ID信息
        public int get(string id, ref TPRJ_INFO dst_info)
        {
            int rc = 0;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info == null) rc = -1;    // 获取为NULL 返回
            else rc = TPRJ_INFO.copy(ref dst_info, info);
            rls_mutex();
            return rc;
        }

        public int set_mf(string id, int mf)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                info.mf = mf;
                rc = 0;
            }

            v_change = 1;

            rls_mutex();
            return rc;
        }
        public int get_mf(string id, ref int mf)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                mf = info.mf;
                rc = 0;
            }
            rls_mutex();
            return rc;
        }

        public int get_car_count(string id)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                // Returns the carrier count, or -1 for an unknown id, so a result of 0 means the
                // job exists but has no carriers.
                rc = info.car_count;
            }
            rls_mutex();
            return rc;
        }

        public int add_car_list(string id, TCAR_INFO car_info)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                // The record keeps its own copy of car_info, so the caller may reuse that object
                // afterwards.
                info.add_car_list(car_info);
                v_change = 1;
                rc = 0;

            }
            rls_mutex();
            return rc;
        }

        public int get_car_list(string id, ref TCAR_INFO[] car_list)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                // Returns car_count, or -1 for an unknown id. car_list is replaced with fresh
                // copies only when the count is above 0; otherwise the caller's array is left as
                // it was passed.
                rc = info.car_count;
                if (rc > 0)
                {
                    car_list = new TCAR_INFO[rc];
                    for (int i = 0; i < rc; i++)
                    {
                        car_list[i] = new TCAR_INFO();
                        TCAR_INFO.copy(ref car_list[i], info.car_list[i]);
                    }
                }
            }
            rls_mutex();
            return rc;
        }

        public int add_mid_list(string id, string mid)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                info.add_mid_list(mid);
                v_change = 1;
                rc = 0;

            }
            rls_mutex();
            return rc;
        }
        public int get_mid_count(string id)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
                rc = info.mid_count;
            rls_mutex();
            return rc;
        }
        public int get_mid_list(string id, ref string[] mid_list)
        {
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info == null) return -1;

            // Copies mid_count ids through class_data_lib.copy_string_list and returns that count,
            // or -1 for an unknown id.
            class_data_lib.copy_string_list(ref mid_list, info.mid_list, info.mid_count);
            return info.mid_count;
        }

        public int set_prrecipemethod(string id, int method)
        {
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info == null) return -1;

            // Sets the method and raises v_change only when the record was found.
            info.prrecipemethod = method;
            v_change = 1;
            return 0;
        }
        public int get_prrecipemethod(string id, ref int method)
        {
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info == null) return -1;
            method = info.prrecipemethod;
            return 0;
        }

        public int set_rcp_info(string id, TRCP_INFO rcp_info)
        {
            int rc = 0;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info == null) { rc = -1; }
            else
            {
                // Passes the stored field by ref, so TRCP_INFO.copy writes straight into the
                // record.
                rc = TRCP_INFO.copy(ref info.rcp_info, rcp_info);
                v_change = 1;
            }                        
            rls_mutex();
            return rc;
        }
        public int get_rcp_info(string id, ref TRCP_INFO rcp_info)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            // Returns -1 both for an unknown id and for a job without recipe info, and leaves the
            // caller's object untouched in those cases.
            if (info != null) { if (info.rcp_info != null) { TRCP_INFO.copy(ref rcp_info, info.rcp_info); rc = 0; } }
            rls_mutex();
            return rc;
        }

        public int set_prprocessstart(string id, int prprocessstart)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null) { info.prprocessstart = prprocessstart; v_change = 1; rc = 0; }
            rls_mutex();
            return rc;
        }
        public int get_prprocessstart(string id,ref int prprocessstart)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null) { prprocessstart = info.prprocessstart; rc = 0; }
            rls_mutex();
            return rc;
        }

        public int get_ceid_count(string id)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
                rc = info.ceid_count;
            rls_mutex();
            return rc;
        }
        public int add_ceid_list(string id, uint ceid)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                // Grows the pause list by one slot per id, so after each add its length equals
                // ceid_count. Duplicate ids are kept. This does the same work as
                // TPRJ_INFO.add_ceid_list, but inline and under the lock.
                if (info.pause_ceid_list == null) info.pause_ceid_list = new uint[0];
                Array.Resize(ref info.pause_ceid_list, info.ceid_count + 1);
                info.pause_ceid_list[info.ceid_count++] = ceid;
                v_change = 1;
                rc = 0;
            }
            rls_mutex();
            return rc;
        }
        public int get_ceid_list(string id, ref uint[] ceid_list)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                class_data_lib.copy_uint_list(ref ceid_list, info.pause_ceid_list, info.ceid_count);
                // Returns the number of pause event ids copied, or -1 for an unknown id.
                rc = info.ceid_count;
            }
            rls_mutex();
            return rc;
        }


        // id信息清单 数量
        public int get_id_count()
        {
            return this.id_count;
        }

        /// <summary>
        /// Fills the caller's array in slot order, not in registration order. Returns 0 when the
        /// table is empty, -1 without copying when more ids exist than max_id, and otherwise the
        /// number of ids copied; id_list must have at least max_id slots.
        /// </summary>
        public int get_id_list(string[] id_list, int max_id)
        {
            if (this.id_count == 0) return 0;
            if (this.id_count > max_id) return -1;

            int x = 0;

            get_mutex();

            for (int i = 0; i < max_count; i++)
            {
                if (prjid_list[i] != null)
                {
                    id_list[x++] = prjid_list[i];
                    if (x == max_id) break;
                }
            }

            rls_mutex();
            return x;
        }

        public int set_state(string id, int state)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                info.state = state; rc = 0;
            }
            v_change = 1;
            rls_mutex();
            return rc;

        }
        public int get_state(string id)
        {
            int rc = -1;
            get_mutex();
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过项目ID 获取 项目数据集合内容 -> info = hash_tab[x]
            if (info != null)
            {
                // Returns the stored state, or -1 for an unknown id.
                rc = info.state;
            }
            rls_mutex();
            return rc;

        }

        // 删除所有内容
        public void delete_all_id()
        {
            get_mutex();

            // Removes each occupied slot through delete, which re-enters the lock and returns the
            // slot to the free list. The table is then replaced with a fresh, empty array.
            for (int i = 0; i < this.max_count; i++)
            {
                if (prj_info_tab[i] != null)
                    this.delete(prj_info_tab[i].prjid);
            }

            prj_info_tab = new TPRJ_INFO[max_count];
            v_change = 1;
            rls_mutex();
            this.id_count = 0;
        }

        // 删除制定项目ID
        public void delete(string id)
        {
            // An unknown id, or a slot without a record, returns without any change.
            int x = get_x(id); if (x == -1) return;
            TPRJ_INFO info = this.get_TPRJ_INFO(id);   // 通过查找x 来获取 hash_tab[x]
            if (info == null) return;   //  判定此id号是否为空，如果为null则直接退出该函数
            get_mutex();
            info.clear();
            this.prj_info_tab[x] = null;

            this.hash_tab.hash_tab_delete(x, id);
            // Appends the freed slot at the tail of the free list. When no slot was free the chain
            // is empty, so the freed slot becomes both head and tail. For example, with slots 0
            // and 1 in use and free chain 2, deleting slot 0 sets links[2]=0, links[0]=-1 and
            // bottom_ptr 0, so the next two allocations return 2 and then 0.
            if (this.free_count == 0) this.top_ptr = x;
            else this.index_id_list[this.bottom_ptr] = x;
            this.index_id_list[x] = -1;
            this.prjid_list[x] = null;
            this.bottom_ptr = x;

            this.free_count++;
            this.id_count--;
            v_change = 1;

            rls_mutex();
        }
        #endregion
    }

    /// <summary>
    /// One job record. Carriers, material ids and pause event ids are arrays paired with count
    /// fields that give how many entries are in use, and rcp_info holds the recipe details.
    /// </summary>
    public class TPRJ_INFO :IDisposable
    {
        public int index;
        public int state;
        public string name;

        public string prjid;
        public Int32 mf;             // 加工方式
        public Int32 cj_index;       // capjob ID    
        public Int32 car_count;
        public TCAR_INFO[] car_list;

        public Int32 mid_count;
        public string[] mid_list;

        public Int32 prrecipemethod;
        public TRCP_INFO rcp_info;
        public Int32 prprocessstart;

        public Int32 ceid_count;
        public uint[] pause_ceid_list;

        private string rcpid; // 参数传递辅助变量
        public TPRJ_INFO() { }
        public TPRJ_INFO(string id) 
        {
            prjid = id; 
            // Loads the record from the shared EngAPI.M_PRJ manager; when the id is unknown, only
            // prjid is set.
            TPRJ_INFO prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(id);
            if (prj_info == null) return;
            copy(prj_info);
        }

        private bool disposed = false;
        // 析构
        ~TPRJ_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Resets every field except index and name; rcp_info is cleared before it is dropped.
        /// </summary>
        public void clear()
        {
            this.state = 0;
            this.prjid = null;
            this.mf = 0; this.cj_index = 0;
            this.car_count = 0; 
            this.car_list = null;

            this.mid_count = 0;
            this.mid_list = null;

            this.prrecipemethod = 0;
            if (this.rcp_info != null)
            {
                this.rcp_info.clear();
                this.rcp_info = null;
            }
            this.prprocessstart = 0;

            this.ceid_count = 0;
            this.pause_ceid_list = null;
        }
        public void init_set(string prjid, Int32 mf, Int32 prrecipemethod, string rcpid, Int32 prprocessstart)
        {
            // Starts from clear, so existing carriers, material ids and pause ids are dropped
            // before the new values are set.
            this.clear();
            this.prjid = prjid;
            this.mf = mf;
            this.prrecipemethod = prrecipemethod;
            this.rcpid = rcpid;
            this.prprocessstart = prprocessstart;
        }
        public void add_car_list(TCAR_INFO car_info)
        {
            // Stores a fresh copy of car_info in a slot added at the end, then advances car_count,
            // so the array length matches the count.
            if (this.car_list == null) this.car_list = new TCAR_INFO[0];
            Array.Resize(ref this.car_list, this.car_count + 1);
            this.car_list[this.car_count] = new TCAR_INFO();
            TCAR_INFO.copy(ref this.car_list[this.car_count], car_info);
            this.car_count++;        
        }

        public void add_mid_list(string mid)
        {
            if (this.mid_list == null) this.mid_list = new string[0];
            Array.Resize(ref this.mid_list, this.mid_count + 1);
            this.mid_list[this.mid_count] = mid;
            this.mid_count++;
        }

        public int set_rcp_info(TRCP_INFO src_info)
        {
            int rc = 0;
            // Returns -1 without changes for a null source; otherwise the record gets its own
            // recipe object, created when missing.
            if (src_info == null) return -1;
            if (this.rcp_info == null) this.rcp_info = new TRCP_INFO();
            rc = TRCP_INFO.copy(ref this.rcp_info, src_info);
            return rc;
        }

        public void add_ceid_list(uint ceid)
        {
            if (this.pause_ceid_list == null) this.pause_ceid_list = new uint[0];
            Array.Resize(ref this.pause_ceid_list, this.ceid_count + 1);
            this.pause_ceid_list[this.ceid_count++] = ceid;
        }
        // 把info的内容 复制到自己类成员
        public int copy(TPRJ_INFO src_info)
        {
            int rc = 0;
            // Copies field by field into this record. Carriers become new TCAR_INFO copies,
            // material and pause ids go through the class_data_lib helpers limited to their
            // counts, and the recipe goes through TRCP_INFO.copy. index and name are not part of
            // the copy.
            if (src_info == null) return -1;

            this.state = src_info.state;
            this.prjid = src_info.prjid;
            this.mf = src_info.mf;
            this.cj_index = src_info.cj_index;
            this.car_count = src_info.car_count;
            if (this.car_count > 0)
            {
                this.car_list = new TCAR_INFO[this.car_count];
                for (int i = 0; i < this.car_count; i++)
                {
                    this.car_list[i] = new TCAR_INFO();
                    TCAR_INFO.copy(ref this.car_list[i], src_info.car_list[i]);
                }
            }

            this.mid_count = src_info.mid_count;
            class_data_lib.copy_string_list(ref this.mid_list, src_info.mid_list, this.mid_count);

            this.prrecipemethod = src_info.prrecipemethod;
            TRCP_INFO.copy(ref this.rcp_info, src_info.rcp_info);

            this.prprocessstart = src_info.prprocessstart;

            this.ceid_count = src_info.ceid_count;
            class_data_lib.copy_uint_list(ref this.pause_ceid_list, src_info.pause_ceid_list, src_info.ceid_count);
            return rc;
        }

        /// <summary>
        /// Static form of copy that creates the destination when it is null and copies the same
        /// fields in the same way.
        /// </summary>
        public static int copy(ref TPRJ_INFO dst_info, TPRJ_INFO src_info)
        {
            int rc = 0;
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPRJ_INFO();

            dst_info.state = src_info.state;
            dst_info.prjid = src_info.prjid;
            dst_info.mf = src_info.mf;
            dst_info.cj_index = src_info.cj_index;
            dst_info.car_count = src_info.car_count;
            if (dst_info.car_count > 0)
            {
                dst_info.car_list = new TCAR_INFO[dst_info.car_count];
                for (int i = 0; i < dst_info.car_count; i++)
                {
                    dst_info.car_list[i] = new TCAR_INFO();
                    TCAR_INFO.copy(ref dst_info.car_list[i], src_info.car_list[i]);
                }
            }

            dst_info.mid_count = src_info.mid_count;
            class_data_lib.copy_string_list(ref dst_info.mid_list, src_info.mid_list, dst_info.mid_count);

            dst_info.prrecipemethod = src_info.prrecipemethod;
            TRCP_INFO.copy(ref dst_info.rcp_info, src_info.rcp_info);

            dst_info.prprocessstart = src_info.prprocessstart;

            dst_info.ceid_count = src_info.ceid_count;
            class_data_lib.copy_uint_list(ref dst_info.pause_ceid_list, src_info.pause_ceid_list, src_info.ceid_count);
            return rc;
        }
    }
    #endregion

    // 项目ID信息清单

    #region TPRJ_LIST
    public class TPRJ_LIST :IDisposable
    {
        public int prj_count;    // 数量
        public TPRJ_INFO[] prj_list;   // 链表数组

        // 构造
        public TPRJ_LIST() 
        {
        }
        // 析构
        ~TPRJ_LIST()
        {
            Dispose();
        }

        private bool disposed = false;   // 避免重复释放，冗余操作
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
            // Clears the fields of each held record before dropping the array; these records are
            // copies made by add_info, set or copy.
            if (this.prj_count > 0 && this.prj_list != null)
            {
                for (int i = 0; i < this.prj_count; i++)
                {
                    this.prj_list[i].clear();
                }
                this.prj_list = null;
            }
            this.prj_count = 0;
            this.prj_list = null;
        }

        public int add_info(TPRJ_INFO info)
        {
            // Appends a deep copy of info, so the list never holds the caller's object.
            if (info == null) return -1;
            if (this.prj_count == 0) this.prj_list = new TPRJ_INFO[0];
            Array.Resize(ref this.prj_list, this.prj_count + 1);
            this.prj_list[this.prj_count] = new TPRJ_INFO();
            TPRJ_INFO.copy(ref this.prj_list[this.prj_count], info);            
            this.prj_count++;
            return 0;
        }

        /// <summary>
        /// Resizing once per entry ends with an array of exactly p_count records, each a deep copy
        /// of list[i], so list must hold at least p_count entries. With p_count 0 the count becomes
        /// 0 and the array is left as it was.
        /// </summary>
        public int set(TPRJ_INFO[] list, int p_count)
        {
            if (list == null) return -1;
            if (this.prj_list == null) this.prj_list = new TPRJ_INFO[p_count];
            this.prj_count = p_count;
            for (int i = 0; i < this.prj_count; i++)
            {
                Array.Resize(ref this.prj_list, i + 1);
                this.prj_list[i] = new TPRJ_INFO();
                TPRJ_INFO.copy(ref this.prj_list[i], list[i]);
            }
            return 0;
        }

        public static int copy(ref TPRJ_LIST dst_info, TPRJ_LIST src_info)
        {
            if (src_info == null) return -1;
            int rc = 0;
            if (dst_info == null) dst_info = new TPRJ_LIST();
            dst_info.prj_count = src_info.prj_count;
            if (src_info.prj_count > 0)
            {
                dst_info.prj_list = new TPRJ_INFO[src_info.prj_count];

                for (int i = 0; i < src_info.prj_count; i++)
                {
                    dst_info.prj_list[i] = new TPRJ_INFO();
                    rc = TPRJ_INFO.copy(ref dst_info.prj_list[i], src_info.prj_list[i]);
                    // Stops at the first source record whose copy fails and returns -1.
                    if (rc < 0) break;
                }
            }
            return rc;
        }
    }

    // 项目ID信息清单
    public class TPRJ_DEQ_INFO :IDisposable
    {
        public int prj_count;    // 数量
        public string[] prj_list;   // 链表数组

        private bool disposed = false;   // 避免重复释放，冗余操作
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
            this.prj_count = 0;
            this.prj_list = null;
        }

        public void add(string prjid)
        {
            // Starts a new empty array whenever the count is 0, so an add after clear begins a
            // fresh list.
            if (this.prj_count == 0) this.prj_list = new string[0];
            Array.Resize(ref this.prj_list, this.prj_count + 1);
            this.prj_list[this.prj_count++] = prjid;
        }
        public void set(string[] list, int count)
        {
            this.prj_count = count;
            // A null list leaves the count at 0 and the array unchanged; otherwise
            // class_str.copy_string_array copies count ids.
            if (list == null) { this.prj_count = 0; return; }
            class_str.copy_string_array(ref this.prj_list, list, count);
        }
        public static int copy(ref TPRJ_DEQ_INFO dst_info, TPRJ_DEQ_INFO src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPRJ_DEQ_INFO();
            dst_info.prj_count = src_info.prj_count;
            if (src_info.prj_count > 0)
            {
                dst_info.prj_list = new string[src_info.prj_count];
                for (int i = 0; i < src_info.prj_count; i++)
                    dst_info.prj_list[i] = src_info.prj_list[i];
            }
            return 0;
        }
    }
    #endregion


    #region TPRJ_STATE
    public class TPRJ_STATE_LIST :IDisposable
    {
        public int count;
        public TPRJ_STATE[] prj_state_list;

        // 构造
        public TPRJ_STATE_LIST()
        {
        }
        // 析构
        ~TPRJ_STATE_LIST()
        {
            Dispose();
        }


        private bool disposed = false;   // 避免重复释放，冗余操作
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        public void clear()
        {
            if (this.count > 0 && this.prj_state_list != null)
            {
                for (int i = 0; i < this.count; i++)
                {
                    if (this.prj_state_list[i] != null)
                        this.prj_state_list[i].clear();
                }
            }
            this.count = 0;
            this.prj_state_list = null;
        }

        public int add(TPRJ_STATE info)
        {
            if (info == null) return -1;
            if (this.count == 0) this.prj_state_list = new TPRJ_STATE[0];
            Array.Resize(ref this.prj_state_list, this.count + 1);
            // Stores a new TPRJ_STATE holding info's prjid and state, so later changes to info do
            // not show up in the list.
            this.prj_state_list[this.count] = new TPRJ_STATE();
            this.prj_state_list[this.count].prjid = info.prjid;
            this.prj_state_list[this.count].state = info.state;
            this.count++;
            return 0;
        }
        public static int copy(ref TPRJ_STATE_LIST dst_info, TPRJ_STATE_LIST src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPRJ_STATE_LIST();
            dst_info.count = src_info.count;
            // Allocates the array for every source, so a source count of 0 gives an empty array
            // rather than null.
            dst_info.prj_state_list = new TPRJ_STATE[src_info.count];
            for (int i = 0; i < src_info.count; i++)
            {
                dst_info.prj_state_list[i] = new TPRJ_STATE();
                TPRJ_STATE.copy(ref dst_info.prj_state_list[i], src_info.prj_state_list[i]);
            }
            return 0;
        }
    }

    public class TPRJ_STATE :IDisposable
    {
        public string prjid;
        public int state;

        // 构造
        public TPRJ_STATE() { }
        // 析构
        ~TPRJ_STATE()
        {
            Dispose();
        }



        private bool disposed = false;   // 避免重复释放，冗余操作
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        public void clear()
        {
            this.prjid = null;
            this.state = 0;
        }

        public void set(string id, int st)
        {
            this.prjid = id;
            this.state = st;
        }

        public static int copy(ref TPRJ_STATE dst_info, TPRJ_STATE src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPRJ_STATE();
            dst_info.prjid = src_info.prjid;
            dst_info.state = src_info.state;
            return 0;
        }
    }
    #endregion

}
