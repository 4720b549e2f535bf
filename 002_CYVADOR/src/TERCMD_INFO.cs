/*
 * Holds one external command request: a target object spec, a command name and a growable array of
 * TOBJ_PARA parameters whose live length is count. Parameters are added in one of three ways. Case
 * 1 stores a name and value at once and keeps the entry only if TOBJ_PARA.set_para returns 0.
 * Cases 2 and 3 first append an empty named slot and record it in last_pos; later
 * add_para_data_case_2 or add_para_data_case_3 calls append values to that slot's val_data, so
 * they must follow the matching set call. copy builds a separate parameter array for the
 * destination.
 */
using System;

namespace CYVADOR
{
    // 外部コマンドパラメータ情報
    public class TERCMD_INFO
    {
        public string objspec;       //対象オブジェクト
        public string rcmd;          //外部コマンド名
        public int count;        //パラメータ数
        public TOBJ_PARA[] list;     //パラメータ情報
        /// <summary>
        /// Set only by set_para_case_2 and set_para_data_case_3; case 1 appends leave it unchanged,
        /// so case 2/3 data always goes to the last slot opened by those two methods.
        /// </summary>
        private int last_pos;   // 一番終わりに *1 で登録したパラメータの位置
        private bool disposed = false;
        #region method
        public TERCMD_INFO() { }
        public TERCMD_INFO(string objspec, string rcmd)
        {
            this.objspec = objspec;
            this.rcmd = rcmd;
        }
        /// <summary>
        /// The finalizer runs clear only when Dispose has not already done so; Dispose suppresses
        /// finalization after its own clear.
        /// </summary>
        ~TERCMD_INFO()
        {
            if (this.disposed == false)
            {
                this.Dispose();
            }
        }
        public void Dispose()
        {
            if (this.disposed == false)
            {
                this.clear();
                GC.SuppressFinalize(this);
                this.disposed = true;
            }
        }
        // [*]初期化
        public void clear()
        {
            // Only the first count entries are cleared and the array itself is kept; because every
            // append resizes list to count + 1, the next append after clear shrinks it to one
            // element.
            for (int i = 0; i < this.count; i++)
            {
                this.list[i].clear();
            }
            this.objspec = null;
            this.rcmd = "";
            this.count = 0;
            this.last_pos = 0;
        }
        // [*] 対象オブジェクトと、外部コマンド名の設定
        public void set_objspec_rcmd(string objspec, string rcmd)
        {
            // Unlike set_objspec and set_rcmd, this drops every registered parameter before
            // storing the new pair.
            clear();
            this.objspec = objspec;
            this.rcmd = rcmd;
        }
        // [*]対象オブジェクト
        public void set_objspec(string spec)
        {
            this.objspec = spec;
        }
        // [*]外部コマンド名の設定
        public void set_rcmd(string rcmd)
        {
            this.rcmd = rcmd;
        }
        // TASM-3 パラメータ
        // [*]パラメータを登録する*1 -  int/double
        public int add_para(string pname, int format, int size, IntPtr pval)
        {
            return this.set_para_case_1(pname, format, size, pval);
        }
        // [*]パラメータを登録する*2 - string
        public int add_para(string pname, string pval)
        {
            return this.set_para_case_1(pname, pval);
        }

        /// <summary>
        /// Case 1 append: the array grows by one, the new entry is marked as case 1, and set_para
        /// copies the value from pval; for example with count 2, list grows to length 3 and list[2]
        /// is filled.
        /// </summary>
        public int set_para_case_1(string pname, int format, int size, IntPtr pval)
        {
            //全採用数 count は構造体に含まれないので本処理で更新する。
            // リストエリアを一個追加する
            Array.Resize(ref this.list, this.count + 1);
            list[count] = new TOBJ_PARA();
            // TOBJ_PARA の v_info_data_type に値を設定
            list[count].set_case_1();
            // TOBJ_PARA のメモリ領域にパラメータを移す
            int ret = list[count].set_para(pname, format, size, pval);
            // On a non-zero result count stays unchanged, so the failed entry stays in list[count]
            // and the next append resizes to the same length and replaces it.
            if (ret == 0)
            {
                this.count++;
            }
            return ret;
        }
        /// <summary>
        /// String values are sent as format HSMS.ICODE_A with size set to the character count, e.g.
        /// "ABC" gives size 3; an empty string gives size 0.
        /// </summary>
        public int set_para_case_1(string pname, string pval)
        {
            // null 値はエラーなので変換する
            if (pval == null) pval = "";
            IntPtr valp = DSH_Malloc.StrToTasmMem(pval, 2910);
            int size = pval.Length;
            int format = HSMS.ICODE_A;

            int ret = this.set_para_case_1(pname, format, size, valp);
            // valp is freed as soon as registration returns, so the stored parameter must not
            // refer to that memory.
            DSH_Malloc.FreeMemory(valp);

            return ret;
        }

        // [*]パラメータ登録*2 -  int/double/string 
        // リスト領域だけ確保し、パラメータの値は add_para_data_case_2 で入れる
        public void set_para_case_2(string pname, int size)
        {
            //全採用数 count は構造体に含まれないので本処理で更新する。
            // リストエリアを一個追加する
            Array.Resize(ref this.list, this.count + 1);
            list[count] = new TOBJ_PARA();
            // name は控えておく
            list[count].name = pname;
            // TOBJ_PARA の v_info_data_type に値を設定
            list[count].set_case_2(size);
            // The slot is counted at once, unlike case 1, so it exists even before any value is
            // added to it.
            this.last_pos = this.count;
            this.count++;
        }
        // [*] set_para_case_2 で登録した領域へ値を登録する
        // set_para_case_1 と本関数でデータ登録方法が異なる
        public int add_para_data_case_2(int format, int size, IntPtr pval)
        {
            // Appends to the val_data of list[last_pos]; it must follow set_para_case_2, otherwise
            // it writes into whatever slot last_pos holds, which is 0 after clear.
            return list[last_pos].val_data.add_link_data(format, size, pval);
        }
        // set_para_case_2 で登録した領域へ１個値を登録する
        // set_para_case_1 と本関数でデータ登録方法が異なる
        public int add_para_data_case_2(string val)
        {
            return list[last_pos].val_data.add_link_data(val);
        }

        // [*]パラメータ登録*3 - リスト
        public void set_para_data_case_3(string name, int size)
        {
            //全採用数 count は構造体に含まれないので本処理で更新する。
            // リストエリアを一個追加する
            Array.Resize(ref this.list, this.count + 1);
            list[count] = new TOBJ_PARA();
            // name は控えておく
            list[count].name = name;
            // TOBJ_PARA の v_info_data_type に値を設定
            list[count].set_case_3(size);
            this.last_pos = this.count;
            this.count++;
        }
        // [*]パラメータ with リスト
        public int add_para_data_case_3(string pname, int format, int size, IntPtr pval)
        {
            TOBJ_PARA data;
            int iret;

            // data is a temporary parameter; it is disposed right after add_link_para returns, so
            // the list entry must not keep a reference to it.
            data = new TOBJ_PARA(pname, format, size, pval);
            iret = this.list[this.last_pos].val_data.add_link_para(data);
            data.Dispose();
            return iret;
        }
        #endregion
        #region TERCMD_INFO:copy
        // [*]コピー
        // 安全のため、新しくメモリ確保
        public static int copy(ref TERCMD_INFO dst, TERCMD_INFO src)
        {
            // Returns -1 for a null source; a null destination is created, an existing one is
            // cleared first, and last_pos in the destination stays 0.
            if (src == null) return -1;
            if (dst == null) dst = new TERCMD_INFO();
            else dst.clear();
            dst.objspec = src.objspec;
            dst.rcmd = src.rcmd;
            dst.count = src.count;
            if (src.count > 0)
            {
                // Each call makes a new array and a new TOBJ_PARA per entry, so later changes to
                // src.list do not reach dst.list.
                dst.list = new TOBJ_PARA[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.list[i] = new TOBJ_PARA();
                    TOBJ_PARA.copy(ref dst.list[i], src.list[i]);
                }
            }
            return 0;
        }
        #endregion
        #region TERCMD_INFO:class TERCMD_INFO END
        #endregion
    }
}
