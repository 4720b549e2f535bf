using System;

//VDC別定義用 class

namespace CYVADOR
{
    /// <summary>
    /// VDC別定義用class
    /// MAX VID数は、初期値で設定する
    /// </summary>
    public class class_DV : IDisposable
    {
        private bool disposed = false;
        /// <summary>
        /// VID登録最大数
        /// </summary>
        public int max_count;
        /// <summary>
        /// VIDテーブル情報
        /// </summary>
        public TV_INFO[] v_info_tab;
        /// <summary>
        /// top_ptr is the head of the free chain in index_id_list. Each free slot holds the index
        /// of the next free slot, and the last one holds -1.
        /// </summary>
        private int top_ptr;       //index_id_listトップポインタ
        private int bottom_ptr;    //index_id_listボトムポインタ
        /// <summary>
        /// Drops by one for each allocation. At 0, allocate_id and alloc_and_set return -1 without
        /// touching the lock or the tables.
        /// </summary>
        private int free_count;    //空きポインタカウント数
        /// <summary>
        /// VID登録総数
        /// </summary>
        public int id_count;
        /// <summary>
        /// VID登録インデックスリスト
        /// index_id_listには、登録時などに次のポインタを保持していく
        /// </summary>
        public int[] index_id_list;
        /// <summary>
        /// VID登録リスト
        /// </summary>
        public uint[] vid_list;    //VIDリスト
        /// <summary>
        /// class_DVコンストラクタ
        /// </summary>
        /// <param name="max_id">VID登録最大数</param>
        public class_DV(int max_id)
        {
            // max_count and the lengths of vid_list, v_info_tab and index_id_list are fixed here,
            // so the table never grows past max_id entries.
            max_count = max_id;
            vid_list = new uint[max_id];
            v_info_tab = new TV_INFO[max_id];
            index_id_list = new int[max_count];
            // Chains every slot to the next, so the free list starts as 0, 1, ..., max_count - 1.
            // For max_id = 4 the list becomes {1, 2, 3, -1}, with top_ptr 0, bottom_ptr 3 and
            // free_count 4. max_id must be at least 1; with 0 the write below indexes -1 and
            // throws IndexOutOfRangeException.
            for (int i = 0; i < max_count - 1; i++)
                index_id_list[i] = i + 1;
            // -1 ends the chain. Once every slot is taken, top_ptr becomes -1, and the free_count
            // == 0 checks stop it from being used as an index.
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }
        /// <summary>
        /// class_DVデストラクタ
        /// </summary>
        ~class_DV()
        {
            // Runs Dispose when the object is collected without an explicit Dispose call.
            Dispose();
        }
        /// <summary>
        /// class_DV Dispose処理
        /// </summary>
        public void Dispose()
        {
            // The disposed flag makes a second Dispose, or the finalizer after an explicit
            // Dispose, do nothing.
            if (disposed == false)
            {
                delete_all_id();
                // hash_tab is static, so this ends the hash table shared by every class_DV
                // instance, not only this one.
                hash_tab.terminate_hash_tab();
                // Keeps the finalizer from running Dispose again after an explicit call.
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }


        /// <summary>
        /// VID登録数取得
        /// </summary>
        /// <returns>VID登録数</returns>
        public int get_id_count()
        {
            return (id_count);
        }
        /// <summary>
        /// VIDが定義されている場所を返す。
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>VIDポインタ</returns>
        public int get_x(uint id)
        {
            int x = 0;
            // Returns the slot index that hash_tab holds for id, or -1 when id is not registered.
            // x is set to 0 only because a ref argument must be assigned first.
            if (hash_tab.get_id_x(id, ref x))
                return (x);
            return (-1);
        }
        /// <summary>
        /// VIDが登録されている場所の情報を返す。
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>VID情報</returns>
        public TV_INFO get_TV_INFO(uint id)
        {
            int x = 0;
            if (hash_tab.get_id_x(id, ref x) == false)        //未定義VID
                return (null);
            // The returned object is the table's own entry, so a caller that changes it changes
            // the stored VID.
            return (v_info_tab[x]);
        }
        /// <summary>
        /// フォーマット違いを接続させないため、フォーマットが違った場合は、未定義としてnullを返す
        /// CSVロード時などに、間違ったVIDを読み込んでしまった場合の、誤動作防止に使用する。(10/17)
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="fmt">フォーマット</param>
        /// <returns>VID情報</returns>
        public TV_INFO get_TV_INFO(uint id, int fmt) //add2
        {
            int x = 0;
            if (hash_tab.get_id_x(id, ref x) == false)        //未定義VID
                return (null);
            // An entry whose format differs from fmt is reported as null, exactly like an id that
            // is not registered.
            if (v_info_tab[x].format != fmt)
                return (null);
            return (v_info_tab[x]);
        }
        //add start V3.0.0.11 TV_INFO を独自に管理するときにクリア可能にするため
        /// <summary>
        /// v_info情報クリア
        /// </summary>
        /// <param name="id">VID</param>
        public void clear(uint id)
        {
            // An unregistered id is ignored. Clearing empties the entry but keeps its
            // registration.
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info != null)
                v_info.clear();
        }
        public void clear(TV_INFO v_info)
        {
            // A null entry is ignored.
            if (v_info == null)
                return;
            v_info.clear();
        }

        //add end V3.0.0.11

        /// <summary>
        /// VIDの登録を行う
        /// このAPIでは、VIDの定義のみを行う
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>登録した場所.失敗時は-1</returns>
        public int allocate_id(uint id)
        {
            if (free_count == 0)      //空きが0なら登録不可能
                return (-1);

            // The mutex comes from class_V, so registration here is serialized with every other
            // holder of class_V.get_mutex.
            class_V.get_mutex();
            int ptr = top_ptr;
            // The id goes into hash_tab before any counter moves. When put_x_id refuses it, the
            // slot stays at the head of the chain and free_count, id_count and both tables are
            // unchanged.
            if (hash_tab.put_x_id(ptr, id) == true)
            {
                // Advances the head to the next free slot. Example: on a new table the first call
                // takes slot 0 and leaves top_ptr at 1, free_count at max_count - 1 and id_count
                // at 1.
                top_ptr = index_id_list[ptr];
                free_count--;
                id_count++;
                // v_info_tab and vid_list share the same slot index, so vid_list[ptr] holds the id
                // this TV_INFO was built with.
                v_info_tab[ptr] = new TV_INFO(id);
                v_info_tab[ptr].categ = TV_INFO.CATEG_DV;              //VDC内部メモリVIDとして登録
                vid_list[ptr] = id;
                // Records category 2 for the id in class_V as well as in the entry's categ field.
                class_V.put_v_categ(id, TV_INFO.CATEG_DV);
            }
            else
                ptr = -1;

            class_V.rls_mutex();
            // Returns the slot index, or -1 when there is no free slot or hash_tab refused the id.
            return (ptr);
        }
        /// <summary>
        /// 指定VIDに情報をセットする
        /// 指定VIDに未定義の場合は、定義追加を行って登録する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="src_info">セット情報</param>
        /// <returns>登録した場所。0以下で失敗</returns>
        public int alloc_and_set(uint id, TV_INFO src_info)
        {
            int ret;

            int x = get_x(id);
            if (x >= 0)               //定義済みVIDは情報のみセット
            {
                set(id, src_info);
                return (x);
            }

            if (free_count == 0)      //空きがなければ登録不可能
                return (-1);

            class_V.get_mutex();
            int ptr = top_ptr;
            if (hash_tab.put_x_id(ptr, id) == true)
            {
                top_ptr = index_id_list[ptr];
                free_count--;
                id_count++;
                v_info_tab[ptr] = new TV_INFO(id);
                vid_list[ptr] = id;
                class_V.put_v_categ(id, TV_INFO.CATEG_DV);

                // The name is entered in hash_tab here, which lets get_id_by_name find this entry
                // by src_info.name. src_info must not be null, since its name is read before any
                // check.
                hash_tab.put_x_name(ptr, src_info.name);

                // Reads back the entry just stored in slot ptr by going through hash_tab.
                TV_INFO v_info = get_TV_INFO(id);
                if (v_info == null)
                    ret = -1;
                else
                {
                    // The entry is marked valid only when copy returns 0.
                    ret = TV_INFO.copy(ref v_info, src_info);
                    if (ret == 0)
                        v_info.valid = true;
                }
            }
            else
                ptr = -1;

            class_V.rls_mutex();
            // Returns the slot index, not the copy result. The first registration in a new table
            // returns 0, and -1 means there was no free slot or hash_tab refused the id.
            return (ptr);
        }
        /// <summary>
        /// 指定VIDに値をセットする
        /// 未定義ならセットなし
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="src_info">セット情報</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set(uint id, TV_INFO src_info)
        {
            int ret;
            // The lock covers both the lookup and the copy, so another holder of the same mutex
            // cannot change the entry between them.
            class_V.get_mutex();
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義はセットできない
                ret = -1;
            else
            {
                // The entry becomes valid only when the copy returns 0. On a failed copy, that
                // nonzero result is passed back to the caller.
                ret = TV_INFO.copy(ref v_info, src_info);     //セット元を指定VIDにコピー
                if (ret == 0)
                    v_info.valid = true;
            }
            class_V.rls_mutex();
            return (ret);
        }
        /// <summary>
        /// 情報を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="dst_info">取得情報</param>
        /// <returns></returns>
        public int get(uint id, ref TV_INFO dst_info)
        {
            // dst_info must not be null. It is cleared before the lookup, so for an undefined id
            // the caller gets a cleared object together with -1.
            dst_info.clear();
            class_V.get_mutex();
            int ret;
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義は取得不可
                ret = -1;
            else
                ret = TV_INFO.copy(ref dst_info, v_info);
            class_V.rls_mutex();
            return (ret);
        }
        /// <summary>
        /// 指定VIDの名称でVIDを取りに行く
        /// </summary>
        /// <param name="vname">目的名称</param>
        /// <param name="id">発見したVID</param>
        /// <returns>0:成功 0以外:失敗(未登録)</returns>
        public int get_id_by_name(string vname, ref uint id)
        {
            int v_x = 0;

            //ハッシュ検索
            if (hash_tab.get_name_x(vname, ref v_x) == true)
            {
                // v_x is the slot that hash_tab stored for the name, so the VID is taken from that
                // slot's entry. The lookup runs without the mutex.
                id = v_info_tab[v_x].vid;
                return (0);
            }
            // id is left unchanged when the name is not found.
            return (-1);
        }
        /// <summary>
        /// 指定VIDの名称を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="name">変数名称</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_name(uint id, string name)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義指定:不可
                return (-1);
            // Only TV_INFO.name is written here and hash_tab.put_x_name is not called.
            // get_id_by_name therefore keeps matching the name that was given in alloc_and_set.
            v_info.name = name;
            return (0);
        }
        /// <summary>
        /// 指定VIDの名称を返す
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>変数名称</returns>
        public string get_name(uint id)
        {
            // The getters go through class_V, while the setters in this class write the TV_INFO in
            // this table directly.
            return (class_V.get_name(id));
        }
        /// <summary>
        /// 指定VIDの名称を返す
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="name">変数名称</param>
        /// <returns>変数名称</returns>
        public string get_name(uint id, ref string name)
        {
            // name is set to the same string that is returned.
            name = get_name(id);
            return (name);
        }
        /// <summary>
        /// 指定VIDのデータフォーマットを設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="fmt">データフォーマット</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_format(uint id, int fmt)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義指定:不可
                return (-1);
            // Nominal, min and max are converted with the format that is in effect when they are
            // set. Changing the format here does not convert values that are already stored.
            v_info.format = fmt;
            return (0);
        }
        /// <summary>
        /// 指定VIDのフォーマットを取得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>VIDのフォーマット</returns>
        public int get_format(uint id)
        {
            return (class_V.get_format(id));
        }
        /// <summary>
        /// 指定VIDのサイズを設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="sz">値の数</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_size(uint id, int sz)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義指定:不可
                return (-1);
            // Only asize is written and no value storage is reallocated; resize_V_array is the
            // call that changes the array itself.
            v_info.asize = sz;
            return (0);
        }
        /// <summary>
        /// 指定VIDのサイズを取得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>値の数</returns>
        public int get_size(uint id)
        {
            return (class_V.get_size(id));
        }
        /// <summary>
        /// 指定VIDの単位を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="units">VDCデータが使用している単位</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_units(uint id, string units)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)       //未定義指定:不可
                return (-1);
            v_info.units = units;
            return (0);
        }
        /// <summary>
        /// 指定VIDの単位情報を取得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns>使用単位</returns>
        public string get_units(uint id)
        {
            return (class_V.get_units(id));
        }
        /// <summary>
        /// 指定VIDの単位情報を取得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="units">使用単位</param>
        /// <returns>使用単位</returns>
        public string get_units(uint id, ref string units)
        {
            units = class_V.get_units(id);
            return (units);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, IntPtr value)
        {
            // The value overloads forward straight to class_V. No lock is taken in this class for
            // them.
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, string value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, Boolean value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, sbyte value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, byte value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, short value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ushort value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, int value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, uint value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, long value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ulong value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, float value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, double value)
        {
            int ret = class_V.set_value(id, value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">値のデータポインタ</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, IntPtr value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, string value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, Boolean[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, sbyte[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, byte[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, short[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ushort[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, int[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, uint[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, long[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ulong[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, float[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, double[] value, int size)
        {
            return class_V.set_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="pos">値の場所</param>
        /// <param name="value">値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, int pos, IntPtr value)
        {
            // Here pos comes before value in the parameter list, while the typed positional
            // overloads below take value first. class_V receives this one as (id, pos, value), as
            // (id, value, pos) would pick its pointer-and-size overload.
            return class_V.set_value(id, pos, value);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="pos">値の場所</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, int pos, string value)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, Boolean value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, sbyte value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, byte value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, short value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ushort value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, int value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, uint value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, long value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, ulong value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, float value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDに値を設定する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <param name="pos">値の場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_value(uint id, double value, int pos)
        {
            return class_V.set_value(id, value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref IntPtr value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref string value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref Boolean value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref sbyte value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref byte value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref short value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref ushort value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref int value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref uint value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref long value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref ulong value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref float value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref double value)
        {
            int ret = class_V.get_value(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">値のデータポインタ</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, IntPtr value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, string value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">Boolean値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, Boolean[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }

        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, sbyte[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, byte[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, short[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ushort[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, int[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, uint[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, long[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ulong[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, float[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <param name="size">指定サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, double[] value, int size)
        {
            return class_V.get_value(id, value, size);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">値のデータポインタ</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, int pos, IntPtr value)
        {
            return class_V.get_value(id, pos, value);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">Boolen値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref Boolean value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref sbyte value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref byte value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref short value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref ushort value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref int value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref uint value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref long value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref ulong value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref float value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }
        /// <summary>
        /// 指定VIDから値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <param name="pos">値を取得する場所</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_value(uint id, ref double value, int pos)
        {
            return class_V.get_value(id, ref value, pos);
        }

        /// <summary>
        /// 指定VIDの初期値をセットする
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">初期値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_nominal(uint id, IntPtr value)
        {
            int ret = 0;

            class_V.get_mutex();
            TV_INFO v_info = get_TV_INFO(id);
            // An undefined id and a zero pointer both give -1, and the stored nominal is then left
            // as it was.
            if ((v_info == null) || (value == IntPtr.Zero))
                ret = -1;
            else
            {
                // The data at value is read in the entry's current format, so set_format has to be
                // called first for the nominal to be read with the intended type.
                v_info.nominal = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5512);
            }
            class_V.rls_mutex();
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">初期値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref IntPtr value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref string value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref Boolean value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref sbyte value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref byte value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref short value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref ushort value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref int value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref uint value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref long value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref ulong value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref float value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから初期値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_nominal(uint id, ref double value)
        {
            int ret = class_V.get_nominal(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDの最小値をセットする
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">最小値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_min_value(uint id, IntPtr value)
        {
            int ret = 0;

            class_V.get_mutex();
            TV_INFO v_info = get_TV_INFO(id);
            // An undefined id and a zero pointer both give -1, and the stored minimum is then left
            // as it was.
            if ((v_info == null) || (value == IntPtr.Zero))
                ret = -1;
            else
            {
                // Read in the entry's current format, so set the format before the minimum.
                v_info.min = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5513);
            }
            class_V.rls_mutex();
            return (ret);
        }

        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">最小値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref IntPtr value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref string value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref Boolean value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref sbyte value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref byte value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref short value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref ushort value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref int value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref uint value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref long value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref ulong value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref float value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最小値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_min(uint id, ref double value)
        {
            int ret = class_V.get_min(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDの最大値をセットする
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">最大値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int set_max_value(uint id, IntPtr value)
        {
            int ret = 0;
            class_V.get_mutex();
            TV_INFO v_info = get_TV_INFO(id);
            // An undefined id and a zero pointer both give -1, and the stored maximum is then left
            // as it was.
            if ((v_info == null) || (value == IntPtr.Zero))
                ret = -1;
            else
            {
                // Read in the entry's current format, so set the format before the maximum.
                v_info.max = class_data_lib.PtrToFormatData(value, v_info.format, 1, 5514);
            }
            class_V.rls_mutex();
            return (ret);
        }

        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// データはポインタで受け取る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">最大値のデータポインタ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref IntPtr value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }

        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">文字列値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref string value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">bool値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref Boolean value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">sbyte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref sbyte value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">byte値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref byte value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">short値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref short value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ushort値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref ushort value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">int値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref int value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">uint値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref uint value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">long値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref long value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">ulong値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref ulong value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">float値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref float value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// 指定VIDから最大値を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="value">double値</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_max(uint id, ref double value)
        {
            int ret = class_V.get_max(id, ref value);
            return (ret);
        }
        /// <summary>
        /// VIDの最大最小サイズを得る
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="min_size">最小サイズ</param>
        /// <param name="max_size">最大サイズ</param>
        /// <returns>0成功。マイナスで失敗</returns>
        public int get_size_min_max(uint id, ref int min_size, ref int max_size)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)
                return (-1);
            // Read without the mutex. Both outputs are left unchanged when id is undefined.
            min_size = v_info.min_asize;
            max_size = v_info.max_asize;
            return (0);
        }
        /// <summary>
        /// VIDに取得・設定する値についてのVIDに設定されている最大小値・最大小サイズ内の値かチェックを行う。
        /// 最大小値・最大小サイズがともに無効値(0)の場合は、チェック失敗として-1を返す
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="val">セットするデータ</param>
        /// <returns>0フォーマットOK 0以外フォーマットエラー</returns>
        public int check_val(uint id, IntPtr val)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)
                return (-1);
            // An undefined id is rejected here with -1 before class_V_ope is consulted. A -1
            // result therefore does not by itself tell an unknown id from a failed range check.
            return (class_V_ope.check_val_min_max(v_info, val));
        }
        /// <summary>
        /// VIDリストを獲得
        /// </summary>
        /// <param name="list_buff">IDリストポインタ</param>
        /// <param name="max_buff">IDリスト数</param>
        /// <returns>VID登録数</returns>
        public int get_id_list(uint[] list_buff, int max_buff)
        {
            int i;

            for (i = 0; i < id_count; i++)
            {
                // Copies at most max_buff ids and returns the count copied. Example: id_count 5
                // with max_buff 3 copies slots 0 to 2 and returns 3. list_buff must hold at least
                // that many elements.
                if (i >= max_buff)
                    break;
                // Slots 0 to id_count - 1 are the filled ones, since slots are handed out from the
                // start of the chain in order.
                list_buff[i] = v_info_tab[i].vid;
            }
            return (i);
        }
        /// <summary>
        /// VIDリストとnameリストを獲得
        /// </summary>
        /// <param name="list_buff">IDリスト</param>
        /// <param name="name_buff">nameリスト</param>
        /// <param name="max_buff">IDリスト数</param>
        /// <returns>VID登録数</returns>
        public int get_id_name_list(uint[] list_buff, string[] name_buff, int max_buff)
        {
            int i;

            for (i = 0; i < id_count; i++)
            {
                // Copies at most max_buff pairs. Both list_buff and name_buff must hold at least
                // the returned count of elements.
                if (i >= max_buff)
                    break;
                list_buff[i] = v_info_tab[i].vid;
                name_buff[i] = v_info_tab[i].name;
            }
            return (i);
        }
        /// <summary>
        /// class_V_ope.resize_V_arrayのラッパ
        /// VIDの配列サイズ（資源）を新しいサイズにして取得しなおす
        /// サイズを大きくする場合は値は初期化される。小さくするばあは値が切り詰められる
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="new_asize">新しい配列サイズ</param>
        /// <returns>0成功で元の情報を保護、-1で要求されたIDが存在しない、-2でサイズ変更がゼロサイズ以下、-3で新サイズのメモリが確保できない</returns>
        public int resize_V_array(uint id, int new_asize)
        {
            TV_INFO v_info = get_TV_INFO(id); //20190710 Null参照修正
            // -1 is returned here before class_V_ope is called. The -2 and -3 codes in the summary
            // come only from class_V_ope.
            if (v_info == null)
                return (-1);
            return (class_V_ope.resize_V_array(v_info, new_asize));
        }
        /// <summary>
        /// 指定VIDのV_Linklistのサイズを新しいサイズにして取得しなおす
        /// 24/01/12
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="new_size">VID数</param>
        /// <returns>0正常終了 0以外異常終了</returns>
        public int resize_V_Linklist(uint id, int new_size)
        {
            TV_INFO v_info = get_TV_INFO(id);
            if (v_info == null)     //VIDの定義がない
                return (-1);
            // An undefined id and a non-zero format both return -1, so the result does not tell
            // the two cases apart.
            if (v_info.format != HSMS.ICODE_L)   //データ型が0(VID型)でない
                return (-1);
            return class_V_ope.resize_V_Linklist(v_info, new_size);
        }
        /// <summary>
        /// 追加登録
        /// V_Linklict決定後のVIDに指定したVIDを配列の末尾に追加する
        /// 25/11/19
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="link_id">登録VID</param>
        /// <returns></returns>
        public int add_V_Linklist(uint id, uint link_id)
        {
            TV_INFO v_info = get_TV_INFO(id);
            return class_V_ope.add_V_Linklist(v_info, link_id);
        }
        /// <summary>
        /// 登録する
        /// V_Linklict決定後のVIDに指定したVIDを配列の指定した位置に記録する
        /// 25/11/19?
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="link_id">登録VID</param>
        /// <param name="pos">登録位置</param>
        /// <returns></returns>
        public int set_V_Linklist(uint id, uint link_id,int pos)
        {
            TV_INFO v_info = get_TV_INFO(id);
            return class_V_ope.set_V_Linklist(v_info, link_id, pos);
        }
        /// <summary>
        /// VID_listを順に設定する
        /// 25/11/19
        /// </summary>
        /// <param name="id"></param>
        /// <param name="vid_list"></param>
        /// <param name="size"></param>
        /// <returns></returns>
        public int set_V_Linklist_all(uint id, uint[] vid_list,int size)
        {
            // A null list is rejected before the id is looked up.
            if (vid_list == null)
                return (-1);
            TV_INFO v_info = get_TV_INFO(id);
            return class_V_ope.set_V_Linklist_all(v_info, vid_list, size);
        }
        /// <summary>
        /// 全VID削除
        /// </summary>
        public void delete_all_id()
        {
            // Only slots 0 to id_count - 1 are visited. Allocation hands out slots from the head
            // of the chain in order 0, 1, 2 and so on, so these are the slots that were filled.
            for (int i = 0; i < id_count; i++)
            {
                delete(vid_list[i]);
                // This must run after delete(vid_list[i]), because delete finds the entry through
                // hash_tab. If the hash entry were removed first, get_TV_INFO would return null
                // and the entry's contents would not be cleared.
                hash_tab.hash_tab_delete(i, vid_list[i]);
                v_info_tab[i] = null;
            }
            // id_count is reset only after the loop, because the loop bound reads id_count on
            // every pass.
            id_count = 0;
            for (int i = 0; i < max_count - 1; i++)
                index_id_list[i] = i + 1;
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            free_count = max_count;
        }
        /// <summary>
        /// ID削除
        /// </summary>
        /// <param name="id">VID</param>
        public void delete(uint id)
        {
            TV_INFO v_info = get_TV_INFO(id);
            // Only the entry's contents are cleared. The id keeps its slot and hash entry, so
            // get_TV_INFO still finds it afterwards.
            if (v_info != null)
                v_info.clear();
        }

        /// <summary>
        /// 指定VIDにリミット情報をセットする
        /// リミッターを掛けるためには、lib_users.  check_limiter()を定義する必要がある
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="info">リミット情報</param>
        /// <returns></returns>
        public int set_limit_info(uint id, TLIMIT_INFO info)
        {
            int ret = 0;

            ret = class_V.set_limit_info(id, info);
            return (ret);
        }
        /// <summary>
        /// 指定VIDのリミット情報を獲得する
        /// </summary>
        /// <param name="id">VID</param>
        /// <param name="info">リミット情報</param>
        /// <returns></returns>
        public int get_limit_info(uint id, ref TLIMIT_INFO info)
        {
            int ret = 0;

            ret = class_V.get_limit_info(id, ref info);
            return (ret);
        }
        /// <summary>
        /// 指定VIDのリミット情報を削除する
        /// </summary>
        /// <param name="id">VID</param>
        /// <returns></returns>
        public int del_limit_info(uint id)
        {
            return class_V.del_limit_info(id);
        }
        public static int v_change = 0;
        /// <summary>
        /// vidのハッシュ用インスタンス
        /// </summary>
        public static class_hash_bin hash_tab = new class_hash_bin();
    }
}
