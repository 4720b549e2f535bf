/*
 * Keeps every job record in a fixed table of max_id slots and maps job ids to slot indices through
 * class_hash_string. Free slots form a singly linked list in index_id_list that runs from top_ptr
 * to bottom_ptr. allocate_id takes the head of that list, delete appends the freed slot at the
 * tail, and cjid_list records which slots hold an id. Each attribute setter finds or appends one
 * TOBJ_ATTR_INFO inside the record, keyed by an enum_CJ value, and sets the static v_change flag.
 * One static Monitor lock is shared by all instances; because it is reentrant, set and
 * delete_all_id can call allocate_id and delete while they already hold it.
 */
using System;

/// <summary>
/// These values are the attribute keys stored in TOBJ_ATTR_INFO.attr_index. search_attr_pos matches
/// on them, and OBJECT_CONST.get_attr_name turns them into attribute names.
/// </summary>
public enum enum_CJ
{
    CJ_ATTR_DATA_COLLECT_PLAN = 3,
    CJ_ATTR_MATERIAL_OUT_STATE = 4,
    CJ_ATTR_MATERIAL_OUT_SPEC = 5,
    CJ_ATTR_PROCESSING_PAUSE_EVENT = 6,
    CJ_ATTR_CONTROL_POINT = 7,
    CJ_ATTR_PROCESSING_ORDER_MGMT = 8,
    CJ_ATTR_PRJ_STATE = 9,
    CJ_ATTR_START_METHOD = 10,
    CJ_ATTR_STATE = 11,
}

namespace CYVADOR
{
    /**
    * @class CYVADOR::class_CJ
    * @ingroup CIM
    * @brief 加工ジョブ管理を行うクラス
    * @attention 
    *  - 加工ジョブインスタンス管理用のクラスです。インスタンスオブジェクトの取得
    *    取得・削除・属性の取得/更新を行います。
    *  - インスタンスの実体を持たずMMFやHDDのEXT属性のみ持つ情報の取得/更新に関しては
    *    このクラスを介さず、直接EXT属性を操作して下さい。
    *  .
    */
    public class class_CJ : IDisposable
    {
        bool disposed;
        /// <summary>
        /// Static, so it is shared by every instance. Each method here that changes a record or the
        /// slot table sets it to 1, and none of them sets it back to 0.
        /// </summary>
        public static int v_change = 0;    //!< TCJ_INFO変更フラグ

        /*=======================================================================*
        * lock / unlock
        *=======================================================================*/
        static object syncObject = new object();
        /// <summary>
        /// syncObject is static, so all instances contend for the same lock. Monitor.Enter is
        /// reentrant for the thread that already holds it, which lets nested calls inside this
        /// class take it again. Every get_mutex needs a matching rls_mutex, or other threads block
        /// forever.
        /// </summary>
        public static void get_mutex() { System.Threading.Monitor.Enter(syncObject); }
        public static void rls_mutex() { System.Threading.Monitor.Exit(syncObject); }

        /*=======================================================================*
        *  module
        *=======================================================================*/
        //
        // contructor
        //
        public int max_count;
        /// <summary>
        /// Slot table, indexed by the number hash_tab returns for an id; a free slot holds null.
        /// </summary>
        public TCJ_INFO[] cj_info_tab;
        //==================
        // for index tab
        //==================
        int top_ptr;                    //!<top pointer
        /// <summary>
        /// bottom_ptr is the tail of the free list, where delete links a freed slot. top_ptr is the
        /// head that allocate_id takes, and a top_ptr of -1 means there is no free slot.
        /// </summary>
        int bottom_ptr;                 //!<bottom pointer 
        /// <summary>
        /// allocate_id refuses to allocate while this is 0. allocate_id and delete change it
        /// together with id_count, so the two always add up to max_count.
        /// </summary>
        int free_count;                 //!<free count
        //==================
        // for idx->str
        //==================
        public int id_count;            //!<id count
        /// <summary>
        /// For a free slot i, index_id_list[i] holds the next free slot, or -1 at the tail of the
        /// list.
        /// </summary>
        public int[] index_id_list;     //!<instance index list       
        /// <summary>
        /// Holds the id of each used slot and null for each free one; get_id_list scans it in slot
        /// order.
        /// </summary>
        public string[] cjid_list;      //!<resource idlist            
        /// <summary>
        /// Maps an id to its slot index through get_id_x. put_x_id adds an entry and
        /// hash_tab_delete removes one.
        /// </summary>
        public class_hash_string hash_tab;
        /**
         * @brief 加工ジョブインスタンスのクラスコンストラクタ
         * @attention 
         *  - CYVADOR5.NET起動時に必ず初期化して下さい。
         *  - 加工ジョブインスタンスを全て削除する際には、delete_all_id()メソッドを
         *    使って下さい。
         *  .
         *
         * @param max_id MMFに登録する加工ジョブインスタンスの最大数
         * @sa delete_all_id()
         * @note
         */
        public class_CJ(int max_id)
        {
            // max_id must be at least 1. With 0, the write to index max_count - 1 uses index -1
            // and throws.
            max_count = max_id;

            cj_info_tab = new TCJ_INFO[max_count];

            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            int i;

            cjid_list = new string[max_count];

            // Chains every slot into one free list. For max_id 4 the links become [1, 2, 3, -1],
            // with top_ptr 0 and bottom_ptr 3, so the first four allocations take slots 0, 1, 2
            // and 3 in order.
            for (i = 0; i < (max_count - 1); i++)
            {
                index_id_list[i] = i + 1;
            }

            index_id_list[max_count - 1] = -1;

            top_ptr = 0;          //!<top pointer
            bottom_ptr = max_count - 1;       //!<bottom pointer 
            id_count = 0;
            free_count = max_count;
        }

        /**
         * @brief 加工ジョブインスタンスのクラスディストラクタ
         */
        ~class_CJ()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                // Removes every record through delete_all_id, which also returns each slot to the
                // free list, before terminate_hash_tab tears down the id map. The disposed flag
                // makes any later call do nothing.
                delete_all_id();
                hash_tab.terminate_hash_tab();

                // for GC
                index_id_list = new int[0];

                // Stops the finalizer from running Dispose again after an explicit call.
                System.GC.SuppressFinalize(this);

                disposed = true;
            }
        }


        /**
         * @brief 加工ジョブインスタンスのインデックスを取得するメソッド
         * @param id 加工ジョブインスタンスの識別ID
         * @attention 
         *  - 指定した識別IDの加工ジョブインスタンスのインデックスを取得します。
         *  - 取得したインデックスはMMF及び設計環境作成ファイルで使用している識別子です。
         *    Excelなどで簡易テストを行う場合にはインデックスではなく識別IDを使用して
         *    下さい。
         *  .
         * @return 加工ジョブインスタンスのインデックスを返します。
         *  - -1    : 指定した加工ジョブインスタンスが見つからない場合
         *  - 上記以外: 加工ジョブインスタンスのインデックス
         *  .
         * @note
         */
        public int get_x(string id)
        {
            // Performs the hash lookup only and takes no lock; it returns -1 for an unknown id.
            int idx = 0;

            if (hash_tab.get_id_x(id, ref idx) == true)
            {
                return idx;
            }
            else
            {
                return (-1);
            }
        }

        /**
         * @brief 加工ジョブインスタンスのTCJ_INFOクラスを取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスのTCJ_INFO情報を取得します。
         *  - 取得した戻り値は登録済みのインスタンスそのものです。
         *  .
         *
         *
         * @return 指定した識別IDを持つ加工ジョブインスタンスのTCJ_INFOクラスを返します。
         * @note
         */
        public TCJ_INFO get_TCJ_INFO(string id)
        {
            int idx = 0;

            // Returns the stored object itself rather than a copy, so any change made through it
            // changes the table entry. It takes no lock; the setters and getters in this class
            // call it while already holding the mutex.
            if (hash_tab.get_id_x(id, ref idx) == false)
            {
                // id existed ?
                return null;
            }
            return cj_info_tab[idx];
        }

        /**
         * @brief 加工ジョブインスタンスのインスタンス実体作成メソッド
         * @attention 
         *  - 指定した識別IDと同一の識別IDを持つ加工ジョブインスタンスが存在しなければ
         *    新規に加工ジョブインスタンスの実体を作成します。
         *  - 既に存在する場合はそのインデックスを返します。
         * .
         *
         *
         * @param id 加工ジョブインスタンスの識別ID
         * @retval -1 加工ジョブインスタンスの作成に失敗した場合
         * @retval 0以上 加工ジョブインスタンスのインデックス
         * @note
         */
        public int allocate_id(string id)
        {
            int ret = (-1);
            int idx = 0;

            get_mutex();

            // The full-table check runs before the id lookup. While free_count is 0, the call
            // returns -1 even for an id that is already registered.
            if (free_count == 0) { rls_mutex(); return (-1); }

            if (hash_tab.get_id_x(id, ref idx) == false)
            {
                // Takes the head of the free list. In a fresh table of 4, idx is 0, top_ptr
                // becomes index_id_list[0] = 1, free_count drops to 3 and id_count rises to 1.
                idx = top_ptr;

                // If put_x_id reports failure, the free-list pointers and counts stay untouched
                // and -1 is returned.
                if (hash_tab.put_x_id(idx, id) == true)
                {
                    top_ptr = index_id_list[idx];
                    free_count--;
                    id_count++;

                    // The new record starts empty except for cjid. Setting cjid_list at the same
                    // slot makes get_id_list report the id.
                    cj_info_tab[idx] = new TCJ_INFO();

                    cj_info_tab[idx].cjid = id;
                    cjid_list[idx] = id;
                }
                else
                {
                    idx = (-1);
                }
            }
            else
            {
                // already exist
                idx = idx;
            }

            // For an id that already exists, this is its current slot, and the record is left
            // unchanged.
            ret = idx;

            rls_mutex();

            return ret;
        }


        /**
         * @brief 加工ジョブインスタンスのTCJ_INFOクラスを設定するメソッド
         * @attention 
         *  - 指定した識別IDをもつ加工ジョブインスタンスに指定したTCJ_INFO属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には新規に加工ジョブ
         *    インスタンスを作成し、TCJ_INFOの引数で指定した値を設定します。
         *  .
         *
         *
         * @param id    識別ID
         * @param src_info  TCJ_INFO属性値
         * @retval -1 TCJ_INFO属性値の登録に失敗した場合
         * @retval 0  TCJ_INFO属性値の登録に成功した場合
         * @note
         */
        public int set(string id, TCJ_INFO src_info)
        {
            int ret = 0;
            get_mutex();
            try
            {

            // TCJ_INFO情報の取得
            src_info.cjid = id;
            // src_info.cjid has just been overwritten with id, so the caller's object is changed
            // as well. This lookup tells whether a record must be created first.
            TCJ_INFO dst_info = get_TCJ_INFO(id);
            if (dst_info == null)
            {
                // allocate_id takes the same lock again, which Monitor allows. If the table is
                // full, the second lookup returns null and the method returns -1, and the finally
                // block still releases the lock.
                allocate_id(id);
                dst_info = get_TCJ_INFO(id);
                if (dst_info == null) return (-1);
            }
            else
            {
                // The existing record is emptied with clear before the copy overwrites its fields
                // and builds a new attribute array.
                dst_info.clear();
            }

            // Returns the result of TCJ_INFO.copy, which is the last attribute copy's result, or 0
            // when src_info has no attributes.
            ret = TCJ_INFO.copy(ref dst_info, src_info);

            v_change = 1;

            }
            finally
            {
                // The lock is released here on every path, including the early return of -1 and
                // any exception.
                rls_mutex();
            }

            return ret;
        }

        /**
         * @brief 加工ジョブインスタンスのTCJ_INFOクラスを取得するメソッド
         * @attention 
         *  - 指定した識別IDをもつ加工ジョブインスタンスのTCJ_INFO属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param dst_info  TCJ_INFO属性値
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         * @retval 0 : TCJ_INFO情報の取得に成功した場合
         * @note
         */
        public int get(string id, ref TCJ_INFO dst_info)
        {
            // Copies into the caller's dst_info, which must already be an object because the
            // static copy writes its fields. When the id is unknown, -1 is returned and dst_info
            // is left untouched.
            int ret = 0;
            get_mutex();

            // TCJ_INFO情報の取得
            TCJ_INFO src_info = get_TCJ_INFO(id);
            if (src_info == null)
            {
                ret  = -1;
            }
            else
            {
                ret = TCJ_INFO.copy(ref dst_info, src_info);
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブインスタンスの実体を削除するメソッド
         * @attention 
         *  - 指定した識別IDをもつ加工ジョブインスタンスを削除します。
         *  .
         *
         *
         * @param id 識別ID
         * @note     
         */
        public void delete(string id)
        {
            get_mutex();

            // The slot index and the record come from two separate hash lookups, both made while
            // holding the lock. An unknown id releases the lock and returns without changing
            // anything.
            int idx = get_x(id);
            TCJ_INFO info;

            if (idx == (-1)) { rls_mutex(); return; }

            info = get_TCJ_INFO(id);
            if (info == null) { rls_mutex(); return; }

            // The record is emptied before the table drops its reference, so any caller that still
            // holds the object sees it cleared.
            info.clear();

            cj_info_tab[idx] = null;

            // After this, get_x and get_TCJ_INFO no longer find the id.
            hash_tab.hash_tab_delete(idx, id);

            //
            //   加工ジョブインスタンスの管理ブロックの更新
            //
            //------------------------
            // not first instance  
            //------------------------
            if (top_ptr == -1) top_ptr = idx;       // free list was empty
            else index_id_list[bottom_ptr] = idx;        // last to pointer
            // Together with the two lines above, this appends the freed slot as the new tail. For
            // example, with free list 2 → 3 and bottom_ptr 3, deleting slot 0 sets
            // index_id_list[3] = 0 and index_id_list[0] = -1, and bottom_ptr becomes 0, so slot 0
            // is reused only after slots 2 and 3. If the list was empty (top_ptr -1), the slot
            // becomes both head and tail.
            index_id_list[idx] = -1;

            cjid_list[idx] = null;

            bottom_ptr = idx;
            free_count++;
            // The counts change together so that free_count + id_count stays equal to max_count.
            id_count--;

            v_change = 1;

            rls_mutex();
        }

        /**
         * @brief 加工ジョブ実績属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ実績属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TMTRL_OUT_STAT_LIST情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         * @retval 0 : 加工ジョブ実績属性情報の設定に成功した場合
         * @note
         */
        public int set_TMTRL_OUT_STAT(string id, TMTRL_OUT_STAT_LIST list)
        {
            // A null list returns -1 before the lock is taken.
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_STATE;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Looks for an existing entry keyed by the material-out-state value; -1 means the
                // record does not have one yet.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    // attr_info is used only to check that OBJECT_CONST.get_attr_name gives a
                    // non-empty name for this key. The entry that is appended is a separate new
                    // TOBJ_ATTR_INFO.
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        // If the name comes back empty, nothing is added, v_change is not set, and
                        // the call returns -1.
                        ret = -1;
                    }
                    else
                    {
                        // Array.Resize on a null attr_list creates a new array of the requested
                        // length, so the first attribute of a fresh record also works: attr_count
                        // 0 gives length 1, the entry goes into slot 0, and the count becomes 1.
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].mtrl_out_state_list = new TMTRL_OUT_STAT_LIST();

                        // The entry gets its own TMTRL_OUT_STAT_LIST object, filled from list by
                        // TMTRL_OUT_STAT_LIST.copy, and only then is attr_count raised.
                        TMTRL_OUT_STAT_LIST.copy(ref info.attr_list[info.attr_count].mtrl_out_state_list, list);
                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    // The existing entry keeps its position in attr_list. It is cleared, its key
                    // and name are set again, and then the new value is copied in.
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_STATE;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_MATERIAL_OUT_STATE);
                    TMTRL_OUT_STAT_LIST.copy(ref info.attr_list[pos].mtrl_out_state_list, list);

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ実績属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ実績属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TMTRL_OUT_STAT_LIST情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         * @retval 0 : 加工ジョブ実績属性情報の取得に成功した場合
         * @note
         */
        public int get_TMTRL_OUT_STAT(string id, ref TMTRL_OUT_STAT_LIST list)
        {
            // list must already be an object; a null list returns -1 before any lookup.
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_STATE;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                pos = search_attr_pos(info, index);

                if (list == null)
                {
                    list = new TMTRL_OUT_STAT_LIST();
                }
                else
                {
                    // The list is cleared before the method checks whether the attribute exists.
                    // When the record has no such attribute, the caller gets an emptied list and
                    // -1; an unknown id leaves the list untouched.
                    list.clear();
                }

                if (pos < 0)
                {
                    ret = -1;
                }
                else
                {
                    // Copies the stored list into the caller's list object under the lock.
                    TMTRL_OUT_STAT_LIST.copy(ref list, info.attr_list[pos].mtrl_out_state_list);
                }
            }

            rls_mutex();

            return ret;
        }


        /**
         * @brief 加工ジョブ状態属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ状態属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param state 加工ジョブ状態情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         *          もしくは加工ジョブ状態属性定義が見つからない場合
         * @retval 0 : 加工ジョブ状態属性情報の設定に成功した場合
         * @note
         */
        public int set_state(string id, int state)
        {
            int ret = 0;
            int index = (int)enum_CJ.CJ_ATTR_STATE;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // This follows the same find-or-append steps as the list setters, but the value is
                // the plain int state, keyed by CJ_ATTR_STATE.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        // The new entry holds only its key, its name and state; its other fields
                        // stay at their defaults.
                        info.attr_list[info.attr_count].state = state;

                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    // Clearing first means that fields from any earlier value are reset before
                    // state is written again.
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_STATE;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_STATE);
                    info.attr_list[pos].state = state;

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ状態属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ状態属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合及び加工ジョブ状態
         *    属性値が見つからない場合は戻り値-1が返されます。
         *  .
         *
         *
         * @param id    識別ID
         * @param state 加工ジョブ状態情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない合及び
         *  加工ジョブ状態属性値が見つからない場合
         * @retval 0 : 加工ジョブ状態属性情報の取得に成功した場合
         * @note
         */
        public int get_state(string id, ref int state)
        {
            // Reads the stored int without taking the lock. It returns -1 and leaves state
            // unchanged if the id is unknown or if set_state was never applied to this record.
            int index = (int)enum_CJ.CJ_ATTR_STATE;

            int pos = 0;

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                return (-1);
            }

            pos = search_attr_pos(info, index);
            if (pos < 0)
            {
                return (-1);
            }

            // Reads the state entry of the record's attribute list, not the record's own state
            // field, which set_state does not change.
            state = info.attr_list[pos].state;

            return (0);
        }

        /**
         * @brief 加工ジョブ起動方式属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ起動方式属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param start_method 加工ジョブ起動方式情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         *          もしくは加工ジョブ起動方式属性定義が見つからない場合
         * @retval 0 : 加工ジョブ起動方式属性情報の設定に成功した場合
         * @note
         */
        public int set_start_method(string id, int start_method)
        {
            int ret = 0;
            int index = (int)enum_CJ.CJ_ATTR_START_METHOD;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Keyed by CJ_ATTR_START_METHOD; otherwise this is the same create-or-overwrite
                // path as set_state, storing start_method.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].start_method = start_method;

                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_START_METHOD;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_START_METHOD);
                    info.attr_list[pos].start_method = start_method;

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ起動方式属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ起動方式属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合及び加工ジョブ起動方式
         *    属性値が見つからない場合は戻り値-1が返されます。
         *  .
         *
         *
         * @param id    識別ID
         * @param start_method 加工ジョブ起動方式情報
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない合及び
         *  加工ジョブ起動方式属性値が見つからない場合
         * @retval 0 : 加工ジョブ起動方式属性情報の取得に成功した場合
         * @note
         */
        public int get_start_method(string id, ref int start_method)
        {
            int index = (int)enum_CJ.CJ_ATTR_START_METHOD;

            int pos = 0;

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                return (-1);
            }

            pos = search_attr_pos(info, index);
            if (pos < 0)
            {
                return (-1);
            }

            // Returns 0 only after start_method has been written. On both -1 paths the caller's
            // value is left as it was.
            start_method = info.attr_list[pos].start_method;

            return (0);
        }

        /**
         * @brief 加工ジョブ順序管理属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ順序管理属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param processing_order_mgmt 加工ジョブ順序管理情報(0:管理しない 1:管理する)
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         *          もしくは加工ジョブ順序管理属性定義が見つからない場合
         * @retval 0 : 加工ジョブ順序管理属性情報の設定に成功した場合
         * @note
         */
        public int set_processing_order_mgmt(string id, int processing_order_mgmt)
        {
            int ret = 0;
            int index = (int)enum_CJ.CJ_ATTR_PROCESSING_ORDER_MGMT;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // The value is stored exactly as given; the documented 0 and 1 are not
                // range-checked here.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].processing_order_mgmt = processing_order_mgmt;

                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_PROCESSING_ORDER_MGMT;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_PROCESSING_ORDER_MGMT);
                    info.attr_list[pos].processing_order_mgmt = processing_order_mgmt;

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ順序管理属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ順序管理属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合及び加工ジョブ順序管理
         *    属性値が見つからない場合は戻り値-1が返されます。
         *  .
         *
         *
         * @param id    識別ID
         * @param processing_order_mgmt 加工ジョブ順序管理情報(0:管理しない 1:管理する)
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない合及び
         *  加工ジョブ順序管理属性値が見つからない場合
         * @retval 0 : 加工ジョブ順序管理属性情報の取得に成功した場合
         * @note
         */
        public int get_processing_order_mgmt(string id, ref int processing_order_mgmt)
        {
            int index = (int)enum_CJ.CJ_ATTR_PROCESSING_ORDER_MGMT;

            int pos = 0;

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                return (-1);
            }

            pos = search_attr_pos(info, index);
            if (pos < 0)
            {
                return (-1);
            }

            // Reads the entry keyed by CJ_ATTR_PROCESSING_ORDER_MGMT, without the lock.
            processing_order_mgmt = info.attr_list[pos].processing_order_mgmt;

            return (0);
        }

        /**
         * @brief 加工ジョブデータ収集計画属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブデータ収集計画属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param data_collect_plan 加工ジョブデータ収集計画属性値
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合
         *          もしくは加工ジョブデータ収集計画属性定義が見つからない場合
         * @retval 0 : 加工ジョブデータ収集計画属性情報の設定に成功した場合
         * @note
         */
        public int set_data_collect_plan(string id, string data_collect_plan)
        {
            int ret = 0;
            int index = (int)enum_CJ.CJ_ATTR_DATA_COLLECT_PLAN;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Keyed by CJ_ATTR_DATA_COLLECT_PLAN. The string reference is stored as passed,
                // and null is accepted.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].data_collect_plan = data_collect_plan;

                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_DATA_COLLECT_PLAN;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_DATA_COLLECT_PLAN);
                    info.attr_list[pos].data_collect_plan = data_collect_plan;

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブデータ収集計画属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブデータ収集計画属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブインスタンスが見つからない場合及び加工ジョブデータ収集計画
         *    属性値が見つからない場合は戻り値-1が返されます。
         *  .
         *
         *
         * @param id    識別ID
         * @param data_collect_plan 加工ジョブデータ収集計画属性値
         * @retval -1: 指定した識別IDをもつ加工ジョブインスタンスが見つからない場合及び
         *  加工ジョブデータ収集計画属性値が見つからない場合
         * @retval 0 : 加工ジョブデータ収集計画属性情報の取得に成功した場合
         * @note
         */
        public int get_data_collect_plant(string id, ref string data_collect_plan)
        {
            int index = (int)enum_CJ.CJ_ATTR_DATA_COLLECT_PLAN;

            int pos = 0;

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                return (-1);
            }

            pos = search_attr_pos(info, index);
            if (pos < 0)
            {
                return (-1);
            }

            // Hands back the stored string reference for the data collection plan.
            data_collect_plan = info.attr_list[pos].data_collect_plan;

            return (0);
        }

        /**
         * @brief 加工ジョブ材料出力計画属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ材料出力計画属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブンスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TMTRL_OUT_SPEC_LIST情報
         * @retval -1 : 指定した識別IDをもつ加工ジョブンスタンスが見つからない場合
         * @retval 0  : 加工ジョブ材料出力計画属性情報の設定に成功した場合
         * @note
         */
        public int set_TMTRL_OUT_SPEC(string id, TMTRL_OUT_SPEC_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_SPEC;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Keyed by CJ_ATTR_MATERIAL_OUT_SPEC. Both branches below give the entry a new
                // TMTRL_OUT_SPEC_LIST before copying from list.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();

                        TMTRL_OUT_SPEC_LIST.copy(ref info.attr_list[info.attr_count].mtrl_out_spec_list, list);
                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_SPEC;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_MATERIAL_OUT_SPEC);
                    // A fresh list object is assigned after clear, so the copy never writes into
                    // whatever clear left behind.
                    info.attr_list[pos].mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();

                    TMTRL_OUT_SPEC_LIST.copy(ref info.attr_list[pos].mtrl_out_spec_list, list);

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ材料出力計画属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ材料出力計画属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョブンスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param TMTRL_OUT_SPEC_LIST情報
         * @retval -1: 指定した識別IDをもつ加工ジョブンスタンスが見つからない場合
         * @retval 0 : 加工ジョブ材料出力計画属性情報の取得に成功した場合
         * @note
         */
        public int get_TMTRL_OUT_SPEC(string id, ref TMTRL_OUT_SPEC_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_MATERIAL_OUT_SPEC;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                pos = search_attr_pos(info, index);

                if (list == null)
                {
                    list = new TMTRL_OUT_SPEC_LIST();
                }
                else
                {
                    // As in get_TMTRL_OUT_STAT, the caller's list is emptied first and stays empty
                    // when the attribute is missing.
                    list.clear();
                }

                if (pos < 0)
                {
                    ret = -1;
                }
                else
                {
                    TMTRL_OUT_SPEC_LIST.copy(ref list, info.attr_list[pos].mtrl_out_spec_list);
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ工程イベント属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ工程イベント属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョンブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TPAUSE_EVENT情報
         * @retval -1 : 指定した識別IDをもつ加工ジョンブインスタンスが見つからない場合
         * @retval 0  : 加工ジョブ工程イベント属性情報の設定に成功した場合
         * @note
         */
        public int set_TPAUSE_EVENT(string id, TPAUSE_EVENT list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_PROCESSING_PAUSE_EVENT;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Keyed by CJ_ATTR_PROCESSING_PAUSE_EVENT, and stored as a TPAUSE_EVENT filled by
                // TPAUSE_EVENT.copy.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].pause_event_list = new TPAUSE_EVENT();

                        TPAUSE_EVENT.copy(ref info.attr_list[info.attr_count].pause_event_list, list);
                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_PROCESSING_PAUSE_EVENT;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_PROCESSING_PAUSE_EVENT);
                    // Replaces the cleared entry's pause event object with a new one before
                    // copying.
                    info.attr_list[pos].pause_event_list = new TPAUSE_EVENT();

                    TPAUSE_EVENT.copy(ref info.attr_list[pos].pause_event_list, list);

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ工程イベント属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ工程イベント属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョンブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param TPAUSE_EVENT情報
         * @retval -1: 指定した識別IDをもつ加工ジョンブインスタンスが見つからない場合
         * @retval 0 : 加工ジョブ工程イベント属性情報の取得に成功した場合
         * @note
         */
        public int get_TPAUSE_EVENT(string id, ref TPAUSE_EVENT list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_PROCESSING_PAUSE_EVENT;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                pos = search_attr_pos(info, index);

                if (list == null)
                {
                    list = new TPAUSE_EVENT();
                }
                else
                {
                    // The caller's TPAUSE_EVENT is cleared before the lookup result is known.
                    list.clear();
                }

                if (pos < 0)
                {
                    ret = -1;
                }
                else
                {
                    TPAUSE_EVENT.copy(ref list, info.attr_list[pos].pause_event_list);
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ管理項目情報属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ管理項目情報属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブンスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TCTRL_SPEC_LIST情報
         * @retval -1 : 指定した識別IDをもつ加工ジョブンスタンスが見つからない場合
         * @retval 0  : 加工ジョブ管理項目情報属性情報の設定に成功した場合
         * @note
         */
        public int set_TCTRL_SPEC_LIST(string id, TCTRL_SPEC_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_CONTROL_POINT;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // Keyed by CJ_ATTR_CONTROL_POINT, and stored as a TCTRL_SPEC_LIST filled by
                // TCTRL_SPEC_LIST.copy.
                pos = search_attr_pos(info, index);
                //--------------------
                // this is a first
                //--------------------
                if (pos == -1)
                {
                    attr_info = new TOBJ_ATTR_INFO();
                    //
                    attr_info.attr_index = index;
                    attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                    if (attr_info.attrid == "")
                    {
                        ret = -1;
                    }
                    else
                    {
                        Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                        info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                        info.attr_list[info.attr_count].attr_index = index;
                        info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                        info.attr_list[info.attr_count].ctrl_spec_list = new TCTRL_SPEC_LIST();

                        TCTRL_SPEC_LIST.copy(ref info.attr_list[info.attr_count].ctrl_spec_list, list);
                        info.attr_count++;

                        v_change = 1;
                    }
                }
                //----------------------------
                // value already existed
                //----------------------------
                else
                {
                    info.attr_list[pos].clear();

                    info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_CONTROL_POINT;
                    info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_CONTROL_POINT);
                    // A new TCTRL_SPEC_LIST is assigned before copying, as in the append branch.
                    info.attr_list[pos].ctrl_spec_list = new TCTRL_SPEC_LIST();

                    TCTRL_SPEC_LIST.copy(ref info.attr_list[pos].ctrl_spec_list, list);

                    v_change = 1;
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ管理項目情報属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ管理項目情報属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョンブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param TCTRL_SPEC_LIST情報
         * @retval -1: 指定した識別IDをもつ加工ジョンブインスタンスが見つからない場合
         * @retval 0 : 加工ジョブ管理項目情報属性情報の取得に成功した場合
         * @note
         */
        public int get_TCTRL_SPEC_LIST(string id, ref TCTRL_SPEC_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_CONTROL_POINT;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                pos = search_attr_pos(info, index);

                if (list == null)
                {
                    list = new TCTRL_SPEC_LIST();
                }
                else
                {
                    // The caller's TCTRL_SPEC_LIST is cleared even when the attribute turns out to
                    // be missing and -1 is returned.
                    list.clear();
                }

                if (pos < 0)
                {
                    ret = -1;
                }
                else
                {
                    TCTRL_SPEC_LIST.copy(ref list, info.attr_list[pos].ctrl_spec_list);
                }
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ進捗状況属性を設定するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスに加工ジョブ進捗状況属性値を設定します。
         *  - 同じ識別IDを持つ加工ジョブンスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param list TPRJ_STATE_LIST情報
         * @retval -1 : 指定した識別IDをもつ加工ジョブンスタンスが見つからない場合
         * @retval 0  : 加工ジョブ進捗状況属性情報の設定に成功した場合
         * @note
         */
        public int set_TPRJ_STATE_LIST(string id, TPRJ_STATE_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_PRJ_STATE;

            TOBJ_ATTR_INFO attr_info = null;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                // This setter returns early for an unknown id, so it releases the lock here
                // itself; the code after this point runs with the record known to exist.
                rls_mutex();
                return (-1);
            }

            pos = search_attr_pos(info, index);
            //--------------------
            // this is a first
            //--------------------
            if (pos == -1)
            {
                attr_info = new TOBJ_ATTR_INFO();
                //
                attr_info.attr_index = index;
                attr_info.attrid = OBJECT_CONST.get_attr_name(index);
                // With an empty attribute name the call returns -1 and the record is not changed.
                if (attr_info.attrid == "")
                {
                    ret = -1;
                }
                else
                {
                    Array.Resize<TOBJ_ATTR_INFO>(ref info.attr_list, info.attr_count + 1);
                    info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();

                    info.attr_list[info.attr_count].attr_index = index;
                    info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(index);
                    info.attr_list[info.attr_count].prj_state_list = new TPRJ_STATE_LIST();

                    TPRJ_STATE_LIST.copy(ref info.attr_list[info.attr_count].prj_state_list, list);
                    info.attr_count++;

                    v_change = 1;
                }
            }
            //----------------------------
            // value already existed
            //----------------------------
            else
            {
                info.attr_list[pos].clear();

                info.attr_list[pos].attr_index = (int)enum_CJ.CJ_ATTR_PRJ_STATE;
                info.attr_list[pos].attrid = OBJECT_CONST.get_attr_name((int)enum_CJ.CJ_ATTR_PRJ_STATE);
                // Keyed by CJ_ATTR_PRJ_STATE; a new TPRJ_STATE_LIST receives the copy.
                info.attr_list[pos].prj_state_list = new TPRJ_STATE_LIST();

                TPRJ_STATE_LIST.copy(ref info.attr_list[pos].prj_state_list, list);

                v_change = 1;
            }

            rls_mutex();

            return ret;
        }

        /**
         * @brief 加工ジョブ進捗状況属性を取得するメソッド
         * @attention 
         *  - 指定した識別IDを持つ加工ジョブインスタンスから加工ジョブ進捗状況属性値を取得します。
         *  - 同じ識別IDを持つ加工ジョンブインスタンスが見つからない場合には戻り値-1が返されます。
         *  .
         *
         *
         * @param id 識別ID
         * @param TPRJ_STATE_LIST情報
         * @retval -1: 指定した識別IDをもつ加工ジョンブインスタンスが見つからない場合
         * @retval 0 : 加工ジョブ進捗状況属性情報の取得に成功した場合
         * @note
         */
        public int get_TPRJ_STATE_LIST(string id, ref TPRJ_STATE_LIST list)
        {
            if (list == null) return (-1);

            int ret = 0;

            int index = (int)enum_CJ.CJ_ATTR_PRJ_STATE;

            int pos = 0;

            get_mutex();

            TCJ_INFO info = get_TCJ_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                pos = search_attr_pos(info, index);

                if (list == null)
                {
                    list = new TPRJ_STATE_LIST();
                }
                else
                {
                    // The caller's TPRJ_STATE_LIST is cleared before the copy, or left empty when
                    // the attribute is absent.
                    list.clear();
                }

                if (pos < 0)
                {
                    ret = -1;
                }
                else
                {
                    TPRJ_STATE_LIST.copy(ref list, info.attr_list[pos].prj_state_list);
                }
            }

            rls_mutex();

            return ret;
        }

        /*=======================================================================*
        *   サブルーチン
        *=======================================================================*/
        private int search_attr_pos(TCJ_INFO info, int index)
        {
            // Linear scan over the first attr_count entries that returns the position of the first
            // match. For example, with keys [11, 10] a search for 10 returns 1; an empty record or
            // no match returns -1. Every entry below attr_count must be non-null.
            if (info.attr_count == 0) return (-1);

            for (int i = 0; i < info.attr_count; i++)
            {
                if (info.attr_list[i].attr_index == index) return (i);
            }

            return (-1);
        }

        /**
         * @brief 加工ジョブインスタンス識別ID一覧を取得するメソッド
         * @attention 
         *  - 加工ジョブインスタンス識別ID一覧を取得します。
         *  .
         *
         *
         * @return 
         *  - -1   : 加工ジョブインスタンスの個数がmax_idを超える場合
         *  - 0以上: 取得した識別IDの数
         * @note
         */
        public int get_id_list(string[] id_list, int max_id)
        {
            int id_index;

            // id_count is read before the lock is taken, for both early returns.
            if (id_count == 0)
            {
                return (0);
            }

            // id_list must hold at least max_id elements. A table with more ids than max_id
            // returns -1 without writing anything.
            if (id_count > max_id) return (-1);

            id_index = 0;

            get_mutex();

            // Ids are written in slot order, not in the order they were registered. With "A" in
            // slot 0 and "B" in slot 2, id_list gets "A" then "B", and 2 is returned.
            for (int i = 0; i < max_count; i++)
            {
                if (cjid_list[i] != null)
                {
                    id_list[id_index++] = cjid_list[i];
                    if (id_index == max_id) break;
                }
            }

            rls_mutex();

            return (id_index);
        }
        /**
         * @brief 加工ジョブインスタンス個数を取得するメソッド
         * @attention 
         *  - 加工ジョブインスタンス個数を取得します。
         *  .
         *
         *
         * @return 
         *  - 0    : 加工ジョブインスタンスが存在しない場合
         *  - 0以上: 加工ジョブインスタンスの個数
         * @note
         */
        public int get_id_count()
        {
            // Returns the count without taking the lock.
            return (id_count);
        }

        /**
         * @brief 加工ジョブインスタンスを全て削除するメソッド
         * @note
         */
        public void delete_all_id()
        {
            get_mutex();

            for (int i = 0; i < max_count; i++)
            {
                // delete takes the lock again, which Monitor allows. Each call clears one record,
                // removes its hash entry and returns its slot to the free list.
                if (cj_info_tab[i] != null)
                    delete(cj_info_tab[i].cjid);
            }

            // for GC
            cj_info_tab = new TCJ_INFO[max_count];

            // Sets id_count to 0 whatever value the delete calls left behind; free_count is not
            // changed here.
            id_count = 0;

            v_change = 1;

            rls_mutex();
        }
    }
}
