/*
 * Holds project, process-program and remote-command data in plain classes, and keeps two
 * fixed-size registries that map string IDs to table slots. The small classes (project lists,
 * waiting lists, state lists, command parameters, error lists) grow their arrays by one element
 * per add through Array.Resize. Each has a static copy that takes the destination by ref, creates
 * it when null, and returns -1 only for a null source. class_PP and class_PRJ look IDs up through
 * class_hash_string and reuse freed slots through a chain of free indexes. Each guards its table
 * with its own class-wide static Monitor and raises the static v_change flag after changes.
 * Dispose clears an object once and suppresses its finalizer, and each finalizer routes back into
 * Dispose.
 */
using System;
using System.Threading;

namespace CYVADOR {
    /// <summary>
    /// Owns deep copies of TPRJ_INFO objects: add_info, set and copy each store a new TPRJ_INFO
    /// filled by TPRJ_INFO.copy rather than the caller's instance, so later changes on either side
    /// do not leak across.
    /// </summary>
    public class TPRJ_LIST :IDisposable {
        /// <summary>
        /// prj_count is the number of valid entries at the front of prj_list; after add_info or set
        /// the array length equals prj_count, while copy may leave a longer array.
        /// </summary>
        public int prj_count;           //プロジェクト数
        public TPRJ_INFO[] prj_list;    //プロジェクト情報

        public TPRJ_LIST() {
        }

        /// <summary>
        /// The finalizer reaches clear through Dispose; the disposed flag makes a later explicit
        /// Dispose, or a second one, do nothing.
        /// </summary>
        ~TPRJ_LIST(){

            Dispose();
        }
        private bool disposed = false;
        public void Dispose() {

            if(!disposed) {
                clear();
                // Suppressing finalization here means an object disposed explicitly never runs
                // clear a second time from the finalizer thread.
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            int i;

            // Every one of the first prj_count entries must be non-null, because clear is called
            // on each without a null check; a zero count skips the loop entirely.
            if(prj_count > 0 && prj_list != null) {
                for(i = 0; i < prj_count; i++) {
                    prj_list[i].clear();
                }
                prj_list = null;
            }
            // The reset sits outside the if, so a list whose count is already 0, or whose array is
            // null, still ends with count 0 and no array.
            prj_count = 0;
            prj_list = null;
        }
        //---------------------------------------------------
        //プロジェクト情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   info  :プロジェクト情報
        //
        //  <<< 返送値 >>>
        //　　 0 : OK
        //　　-1 : NG
        //
        //---------------------------------------------------
        public int add_info(TPRJ_INFO info) {
            // A null argument is rejected with -1 before anything is allocated, so the list is
            // left exactly as it was.
            if(info == null) return -1;

            // With an empty list any array left from earlier is replaced by a zero-length one, so
            // the resize below yields exactly one slot; for example, the first add gives length 1
            // and count 1.
            if(prj_count == 0) prj_list = new TPRJ_INFO[0];
            Array.Resize(ref prj_list, prj_count+1);
            prj_list[prj_count] = new TPRJ_INFO();
            // The slot receives a fresh TPRJ_INFO and the data is copied into it, so the caller
            // keeps sole ownership of info.
            TPRJ_INFO.copy(ref prj_list[prj_count], info);
            prj_count++;
            return 0;
        }
        //---------------------------------------------------
        //プロジェクト情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   list     : プロジェクト情報　リスト
        //   p_count  : プロジェクト数
        //  <<< 返送値 >>>
        //　　 0 : OK
        //　　-1 : NG
        //
        //---------------------------------------------------
        public int set(TPRJ_INFO[] list, int p_count) {
            int ts, i;
 
            // Only a null list is rejected; list must hold at least p_count entries, or indexing
            // it in the loop throws.
            if(list == null)
                return -1;
            if(prj_list == null) prj_list = new TPRJ_INFO[p_count];

            prj_count = p_count;

            // The array is resized on every pass, so with p_count 3 it goes through lengths 1, 2
            // and 3 and ends equal to p_count. A longer existing array is cut back at the first
            // pass. With p_count 0 the loop does not run and prj_list keeps its old contents while
            // prj_count becomes 0.
            for(i = 0; i < prj_count; i++) {
                Array.Resize(ref prj_list, i + 1);
                prj_list[i] = new TPRJ_INFO();
                ts = TPRJ_INFO.copy(ref prj_list[i], list[i]);
            }
            
            return 0;
        }
        /// <summary>
        /// Deep-copies src_info into dst_info, creating dst_info when null. It returns 0 for an
        /// empty source, otherwise the result of the last TPRJ_INFO.copy it ran.
        /// </summary>
        public static int copy(ref TPRJ_LIST dst_info, TPRJ_LIST src_info) {
            if(src_info == null) return -1;

            int ts = 0;
            int i;

            if(dst_info==null)
                dst_info=new TPRJ_LIST();
            // The count is copied before any entry, so it already equals the source count even if
            // the entry loop stops early.
            dst_info.prj_count = src_info.prj_count;
            if(src_info.prj_count > 0) {
                // An existing destination array is reused when it is long enough, for example
                // length 5 for a source count of 3; the slots past the count keep whatever they
                // held.
                if(dst_info.prj_list == null || dst_info.prj_list.Length < src_info.prj_count)
                    dst_info.prj_list = new TPRJ_INFO[src_info.prj_count];
                    
                for (i = 0; i < src_info.prj_count; i++) {
                    dst_info.prj_list[i] = new TPRJ_INFO();
                    ts = TPRJ_INFO.copy(ref dst_info.prj_list[i], src_info.prj_list[i]);
                    // Copying stops at the first entry whose TPRJ_INFO.copy returns a negative
                    // value, and that value becomes the result.
                    if (ts < 0) {
                        break;
                    }
                }
            }
            return ts;
        }
    }

    //プロジェクト待機情報クラス
    public class TPRJ_DEQ_INFO:IDisposable {
        /// <summary>
        /// Keeps project IDs as plain strings in the order they were added. This class has no
        /// finalizer, so clear runs only through Dispose or a direct call.
        /// </summary>
        public int prj_count;                   //プロジェクト数
        public string[] prj_list;             //プロジェクトIDリスト
        
        private bool disposed = false;
        /// <summary>
        /// The disposed flag lets Dispose run clear once; later calls return at once.
        /// </summary>
        public void Dispose() {

            if(!disposed) {
                clear();
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            // Only the count and the reference are dropped; the strings themselves need no
            // release.
            prj_count = 0;
            prj_list = null;
        }
        //---------------------------------------------------
        //プロジェクトリストの追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   prjid :プロジェクトID
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void add(string prjid) {

            // A zero count discards any array left behind by a set or copy, so the list restarts
            // at length 1. For example, three adds after clear give length 3 and prj_count 3. A
            // null prjid is stored as is.
            if(prj_count == 0) prj_list = new string[0];
            Array.Resize(ref prj_list, prj_count+1);
            prj_list[prj_count] = prjid;
            prj_count++;
        }
        //---------------------------------------------------
        //プロジェクトリストの登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   list  :プロジェクトリスト
        //   count :プロジェクト数
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void set(string[] list, int count) {
            // prj_count takes count before the null check, and is forced back to 0 for a null
            // list; in that case prj_list keeps its previous array.
            prj_count = count;
            if(list == null) {
                prj_count = 0;
            }else class_str.copy_string_array(ref prj_list, list, count);
        }
        //---------------------------------------------------
        //プロジェクト情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先プロジェクト情報
        // src_prj_info:コピー元プロジェクト情報
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TPRJ_DEQ_INFO dst_info, TPRJ_DEQ_INFO src_info) {
            // Copies the count and the ID strings into dst_info, creating it when null. Strings
            // are shared by reference, which is enough since .NET strings are immutable.
            int i;
            if(src_info == null) return -1;

            if(dst_info == null) dst_info = new TPRJ_DEQ_INFO();

            dst_info.prj_count = src_info.prj_count;
            if(src_info.prj_count > 0) {
                // The destination array is reused when it already has room for the source count,
                // so any entries past that count stay in place.
                if(dst_info.prj_list == null || dst_info.prj_list.Length < src_info.prj_count)
                    dst_info.prj_list = new string[src_info.prj_count];
                for(i = 0; i < src_info.prj_count; i++) dst_info.prj_list[i] = src_info.prj_list[i];
            }
            return 0;
        }
    }
    //プロジェクト処理状態リストクラス
    public class TPRJ_STATE_LIST:IDisposable {
        /// <summary>
        /// Holds a growable array of TPRJ_STATE pairs (project ID and state). count gives how many
        /// leading entries are in use.
        /// </summary>
        public int count;                           //数
        public TPRJ_STATE[] prj_state_list;           //処理状態リスト

        private bool disposed = false;

        /// <summary>
        /// The finalizer delegates to Dispose, which clears the list once and then suppresses
        /// further finalization.
        /// </summary>
        ~TPRJ_STATE_LIST(){
            Dispose();
        }
        public void Dispose() {

            if(!disposed) {
                clear();
                disposed = true;

                GC.SuppressFinalize(this);
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            int i;

            // Null entries are skipped, so a list whose array has gaps can still be cleared; count
            // and the array are reset afterwards in every case.
            if(count > 0 && prj_state_list != null) {
                for(i = 0; i < count; i++) {
                    if(prj_state_list[i] != null) {
                        prj_state_list[i].clear();
                    }
                }
            }
            count = 0;
            prj_state_list = null;
        }
        //---------------------------------------------------
        //プロジェクト情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   info  :状態情報
        //
        //  <<< 返送値 >>>
        //　　 0 : OK
        //　　-1 : NG
        //
        //---------------------------------------------------
        public int add(TPRJ_STATE info) {
            // A null state is rejected with -1 and the list is left unchanged.
            if(info == null) return -1;

            // When the list is empty, any stale array is replaced before growing, so the first add
            // yields exactly one slot.
            if(count == 0) prj_state_list = new TPRJ_STATE[0];
            Array.Resize(ref prj_state_list, count+1);

            // Only prjid and state are copied into a new TPRJ_STATE, so the stored entry does not
            // follow later changes to info.
            prj_state_list[count] = new TPRJ_STATE();
            prj_state_list[count].prjid = info.prjid;
            prj_state_list[count].state = info.state;
            count++;
            return 0;
        }
        //---------------------------------------------------
        //プロジェクト処理状態リスト情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先プロジェクト処理状態リスト
        // src_prj_info:コピー元プロジェクト処理状態リスト
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TPRJ_STATE_LIST dst_info, TPRJ_STATE_LIST src_info) {
            // Returns -1 only for a null source; otherwise it always ends with 0.
            if(src_info == null) return -1;

            int i;
            if(dst_info == null) dst_info = new TPRJ_STATE_LIST();
            dst_info.count = src_info.count;
            // A new array is always allocated, even for a count of 0, so after the copy
            // dst_info.prj_state_list is a zero-length array rather than null.
            dst_info.prj_state_list = new TPRJ_STATE[src_info.count];
            for(i = 0; i < src_info.count; i++) {
                dst_info.prj_state_list[i] = new TPRJ_STATE();
                TPRJ_STATE.copy(ref dst_info.prj_state_list[i], src_info.prj_state_list[i]);
            }
            return 0;
        }
    }
    /// <summary>
    /// One project ID paired with an integer processing state; set, clear and copy work only on
    /// these two fields.
    /// </summary>
    public class TPRJ_STATE:IDisposable {
        public string prjid;            //プロジェクトID
        public int state;               //プロジェクト処理状態

        private bool disposed = false;

        /// <summary>
        /// The finalizer only resets the two fields through Dispose, since there is nothing
        /// unmanaged to release.
        /// </summary>
        ~TPRJ_STATE() {
            Dispose();
        }
        public void Dispose() {

            if(!disposed) {
                clear();
                disposed = true;

                GC.SuppressFinalize(this);
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            // After clear, prjid is null and state is 0, the same values a newly constructed
            // object has.
            prjid = null;
            state = 0;
        }
        //---------------------------------------------------
        //プロジェクト情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //id    :プロジェクトID
        //st    :プロジェクト処理状態
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void set(string id, int st) {
            // Overwrites both fields with no checks; a null id is stored as given.
            prjid = id;
            state = st;
        }
        //---------------------------------------------------
        //プロジェクト処理状態情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先プロジェクト処理状態情報
        // src_prj_info:コピー元プロジェクト処理状態情報
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TPRJ_STATE dst_info, TPRJ_STATE src_info) {
            // Copies both fields into dst_info, creating it when it is null, and returns -1 only
            // when src_info is null.
            if(src_info == null) return -1;
            if(dst_info == null) dst_info = new TPRJ_STATE();

            dst_info.prjid = src_info.prjid;
            dst_info.state = src_info.state;
            return 0;
        } 
    }
    
    /// <summary>
    /// Carries a command string for a project together with parameters whose values live in
    /// unmanaged memory. add_para allocates that memory, clear releases it through
    /// DSH_Malloc.FreeMemory, and copy clears the destination before refilling it.
    /// </summary>
    public class TPRJ_CMD_INFO:IDisposable {
        public string prjid;                // プロジェクトID
        public string cmd;                  // RCMD
        /// <summary>
        /// cmd_index is carried over by copy but is not set or read anywhere else here.
        /// </summary>
        public int cmd_index;
        public int count;                   // パラメータ数
        public TCMD_PARA[] list;         // パラメータリスト

        public TPRJ_CMD_INFO() {
        }

        /// <summary>
        /// Equivalent to the default constructor followed by set(id, cmd); no parameters are added.
        /// </summary>
        public TPRJ_CMD_INFO(string id, string cmd) {
            set(id, cmd);
        }

        ~TPRJ_CMD_INFO() {
            Dispose();
        }

        private bool disposed = false;
        public void Dispose() {

            if(!disposed) {
                clear();
                disposed = true;

                GC.SuppressFinalize(this);
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            // Releases each parameter's unmanaged value through DSH_Malloc.FreeMemory. cpval
            // is reset to IntPtr.Zero after each release, so calling clear twice frees nothing
            // twice. list is kept and count drops to 0.
            int i;

            prjid = null;
            cmd = null;
            for(i = 0; i < count; i++) {
                list[i].cpname = null;
                if(list[i].cpval!=IntPtr.Zero) {
                    DSH_Malloc.FreeMemory(list[i].cpval);
                    list[i].cpval = IntPtr.Zero;
                    list[i].cpval_fmt = 0;
                    list[i].cpval_size = 0;
                }
            }
            count = 0;
        }
        //---------------------------------------------------
        //RCMD情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   id    :プロジェクトID
        //   cmd   :RCMD
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void set(string id, string cmd) {
            prjid = id;
            this.cmd = cmd;
        }
        //---------------------------------------------------
        //パラメータ情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   pname :パラメータ名
        //   fmt   :パラメータフォーマット
        //   size  :パラメータサイズ
        //   val   :パラメータ値
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void add_para(string pname, int fmt, int size, IntPtr val) {
            // A zero count starts a new one-element array, so an array kept by clear is dropped
            // rather than reused. Later calls grow it by one each time.
            if(count == 0) {
                list = new TCMD_PARA[1];
            } else {
                Array.Resize<TCMD_PARA>(ref list, count + 1);
            }
            list[count] = new TCMD_PARA();

            list[count].cpname = pname;
            list[count].cpval_fmt = fmt;
            list[count].cpval_size = size;
            // The value is converted through class_data_lib.PtrToFormatData with tag
            // MEM_CP_VAL_TAG; clear later releases the resulting pointer.
            list[count].cpval = class_data_lib.PtrToFormatData(val, fmt, size, MEMTYPE.MEM_CP_VAL_TAG);

            count++;
        }
        public void add_para(string pname, string val) {
            IntPtr ptr;
            // The string is placed in unmanaged memory tagged MEM_CP_PARA_TAG and passed on as an
            // ICODE_A parameter. Its size is the byte length from class_str.get_str_byte_length,
            // not the character count.
            ptr = DSH_Malloc.StrToTasmMem(val, MEMTYPE.MEM_CP_PARA_TAG);
            add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(val), ptr);
        }
        //---------------------------------------------------
        //RCMD情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先RCMD情報
        // src_prj_info:コピー元RCMD情報
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TPRJ_CMD_INFO dst_info, TPRJ_CMD_INFO src_info) {
            int i, ts=0;

            if(src_info == null) return -1;

            // An existing destination is cleared first, which releases the unmanaged values of its
            // current parameters before they are overwritten.
            if(dst_info!=null) dst_info.clear(); else dst_info = new TPRJ_CMD_INFO();

            dst_info.prjid = src_info.prjid;
            dst_info.cmd_index = src_info.cmd_index;
            dst_info.cmd = src_info.cmd;
            // Parameters are deep-copied through TCMD_PARA.copy into a new array; a null source
            // entry leaves the matching destination slot null. The method returns 0 once src_info
            // is non-null.
            if(src_info.count > 0 && src_info.list != null) {
                dst_info.list = new TCMD_PARA[src_info.count];
                dst_info.count = src_info.count;
                for(i = 0; i < src_info.count; i++) {
                    if(src_info.list[i] != null) {
                        dst_info.list[i] = new TCMD_PARA();
                        TCMD_PARA.copy(ref dst_info.list[i], src_info.list[i]);
                    }
                }
            }
            return ts;
        }
    }

    /// <summary>
    /// Groups a list of project IDs, an alarm-acknowledge flag and a TERR_INFO_LIST of errors.
    /// err_count mirrors err_list.err_count after each add_err.
    /// </summary>
    public class TMPRJ_ERR_INFO : IDisposable {
        public int prj_count;   //プロジェクト数
        public string[] prj_list; //プロジェクトリスト
        public bool acka;        //アラーム解除フラグ
        public int err_count;     //エラー数
        public TERR_INFO_LIST err_list;  //エラー情報リスト

        /// <summary>
        /// The default constructor creates err_list up front. The bool constructor does not, but
        /// add_err creates it on first use.
        /// </summary>
        public TMPRJ_ERR_INFO() {
            err_list = new TERR_INFO_LIST();
        }

        public TMPRJ_ERR_INFO(bool ack) {
            acka = ack;
        }
        ~TMPRJ_ERR_INFO() {
            Dispose();
        }
        private bool disposed = false;
        public void Dispose() {

            if(!disposed) {
                clear();
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            // clear sets err_list to null rather than emptying it, so the next add_err starts a
            // new TERR_INFO_LIST.
            prj_count = 0;
            prj_list = null;

            acka = false;
            err_count = 0;
            err_list = null;
        }
        //---------------------------------------------------
        //プロジェクトエラー情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //prjid     :プロジェクトリスト
        //count     :プロジェクト数
        //acka      :アラーム解除フラグ
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void set(string[] prj_list, int prj_count, bool acka) {
            // Reuses this.prj_list when it is long enough, for example length 4 for prj_count 2,
            // and allocates a new array otherwise. The prj_list argument must hold at least
            // prj_count entries.
            this.prj_count = prj_count;
            if (prj_count > 0 && (this.prj_list == null || this.prj_list.Length < prj_count))
                this.prj_list = new string[prj_count];
            for (int i = 0; i < prj_count; i++) {
                this.prj_list[i] = prj_list[i];
            }
            this.acka = acka;
        }
        //---------------------------------------------------
        //エラー情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //errcode   :エラー情報
        //errtext   :エラーメッセージ
        //
        //　<<< 返送値 >>>
        //     0 :OK
        //    -1 :NG
        //---------------------------------------------------
        public int add_err(int errcode, string errtext) {
            // Array.Resize on a null array creates a new one, so the first error on a new
            // TERR_INFO_LIST gives a one-element array; err_count then goes from 0 to 1.
            if(err_list == null) err_list=new TERR_INFO_LIST();
            Array.Resize<TERR_INFO>(ref err_list.err_list, err_list.err_count + 1);
            err_list.err_list[err_list.err_count] = new TERR_INFO();
            err_list.err_list[err_list.err_count].errcode = errcode;
            err_list.err_list[err_list.err_count].errtext = errtext;
            err_list.err_count++;
            // The outer err_count is refreshed after every add so that copy, which checks
            // err_count, sees the errors.
            err_count = err_list.err_count;

            return 0;
        }
        //---------------------------------------------------
        //プロジェクトエラー情報情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先プロジェクトエラー情報
        // src_prj_info:コピー元プロジェクトエラー情報
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TMPRJ_ERR_INFO dst_info, TMPRJ_ERR_INFO src_info) {
            // Deep-copies src_info into dst_info, creating dst_info when null; returns -1 only for
            // a null source.
            if(src_info == null) return -1;

            if(dst_info == null) dst_info = new TMPRJ_ERR_INFO();

            dst_info.prj_count = src_info.prj_count;
            // A new ID array is allocated on every copy with entries; with a source count of 0,
            // dst_info keeps its previous prj_list while its count becomes 0.
            if (src_info.prj_count > 0) {
                dst_info.prj_list = new string[src_info.prj_count];
                for (int i = 0; i < src_info.prj_count; i++) {
                    dst_info.prj_list[i] = src_info.prj_list[i];
                }
            }
            dst_info.acka = src_info.acka;
            dst_info.err_count = src_info.err_count;
            // err_list is replaced only when the source has errors; otherwise dst_info keeps its
            // previous err_list while err_count becomes 0.
            if(src_info.err_count > 0) {
                dst_info.err_list=new TERR_INFO_LIST();
                TERR_INFO_LIST.copy(ref dst_info.err_list, src_info.err_list);
            }
            return 0;
        }
    }

    /// <summary>
    /// Error information for a single project: its ID, the alarm-acknowledge flag and a TERR_INFO
    /// array that add_err grows by one per error.
    /// </summary>
    public class TPRJ_ERR_INFO : IDisposable {
        public string prjid;      //プロジェクトID
        public bool acka;           //アラーム解除フラグ
        public int err_count;       //エラー数
        public TERR_INFO[] err_list;      //エラー情報リスト

        public TPRJ_ERR_INFO() {
        }

        public TPRJ_ERR_INFO(bool ack) {
            acka = ack;
        }
        ~TPRJ_ERR_INFO() {
            Dispose();
        }
        private bool disposed = false;
        public void Dispose() {

            if(!disposed) {
                clear();
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            prjid = null;
            acka = false;
            err_count = 0;
            err_list = null;
        }
        //---------------------------------------------------
        //プロジェクトエラー情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //prjid     :プロジェクトID
        //acka      :アラーム解除フラグ
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void set(string prjid, bool acka) {
            this.prjid = prjid;
            this.acka = acka;
        }
        //---------------------------------------------------
        //エラー情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //err_code  :エラー情報
        //err_text  :エラーメッセージ
        //
        //　<<< 返送値 >>>
        //    なし
        //---------------------------------------------------
        public void add_err(int err_code, string err_text) {
            // The first error starts a new one-element array and later ones resize it; for
            // example, three calls leave err_count 3 and an array of length 3.
            if(err_count == 0) err_list = new TERR_INFO[1];
            else Array.Resize<TERR_INFO>(ref err_list, err_count + 1);
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = err_code;
            err_list[err_count].errtext = err_text;
            err_count++;
        }
        //---------------------------------------------------
        //プロジェクトエラー情報情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst_prj_info:コピー先プロジェクトエラー情報
        // src_prj_info:コピー元プロジェクトエラー情報
        //[OUT]
        // なし
        //[RTN]
        // 0 :OK
        //-1 :NG
        //---------------------------------------------------
        public static int copy(ref TPRJ_ERR_INFO dst_info, TPRJ_ERR_INFO src_info) {
            // Copies the ID, the flag and the count, then builds a new error array of err_count
            // slots and fills each slot from the source through TERR_INFO.copy.
            if(src_info == null) return -1;

            if(dst_info == null) dst_info = new TPRJ_ERR_INFO();

            dst_info.prjid = src_info.prjid;
            dst_info.acka = src_info.acka;
            dst_info.err_count = src_info.err_count;
            if(src_info.err_count > 0) {
                dst_info.err_list = new TERR_INFO[src_info.err_count];
                for(int i = 0; i < src_info.err_count; i++) {
                    TERR_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
                }
            }
            return 0;
        }
    }

    //------------------------------------------------------
    //プロセスプログラム情報管理クラス
    //------------------------------------------------------
    public class class_PP : IDisposable {
        //プロセスプログラム情報管理
        public int max_count;
        /// <summary>
        /// Slot table indexed by the position that hash_tab returns for an ID; a null slot marks a
        /// free position.
        /// </summary>
        public TPP_INFO[] pp_info_tab;  //プロセスプログラム情報テーブル
        /// <summary>
        /// Head of the chain of free slots; allocate_id takes this slot, and -1 means the chain is
        /// empty.
        /// </summary>
        private int top_ptr;
        /// <summary>
        /// Tail of the free chain; delete links a released slot after it.
        /// </summary>
        private int bottom_ptr;
        private int free_count;
        public int id_count;
        /// <summary>
        /// Next-free links for the chain: index_id_list[p] holds the free slot that follows p, or
        /// -1 for the last one.
        /// </summary>
        public int[] index_id_list;

        /// <summary>
        /// Mirrors the ID held in each occupied slot, null when the slot is free; get_id_list walks
        /// this array.
        /// </summary>
        public string[] ppid_list;          // プロセスプログラム情報IDリスト
        public class_hash_string hash_tab;  // ハッシュテーブル

        /// <summary>
        /// syncObject is static, so the lock is shared by all instances of class_PP. Monitor is
        /// reentrant, so a thread that already holds it, as set does when it calls allocate_id, can
        /// take it again.
        /// </summary>
        public static void get_mutex() {
            Monitor.Enter(syncObject);
        }
        public static void rls_mutex() {
            Monitor.Exit(syncObject);
        }
        private bool disposed = false;
        /// <summary>
        /// Builds the table and a free chain linking every slot in order. For max_id 3,
        /// index_id_list is {1, 2, -1}, top_ptr is 0, bottom_ptr is 2 and free_count is 3. max_id
        /// must be at least 1, since the last link is written at max_count - 1.
        /// </summary>
        public class_PP(int max_id) {
            max_count = max_id;
            pp_info_tab = new TPP_INFO[max_count];
            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            ppid_list = new string[max_count];
            for (int i = 0; i < max_count - 1; i++) {
                index_id_list[i] = i + 1;
            }
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }
        ~class_PP() {
            Dispose();
        }
        /// <summary>
        /// Deletes every ID, shuts down the hash table and drops the links, once only; the disposed
        /// flag stops a finalizer or a second Dispose from repeating it.
        /// </summary>
        public void Dispose() {
            if (!disposed) {
                delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        //---------------------------------------------------
        //ポインタ取得
        //---------------------------------------------------
        // [IN]
        //   id  :プロセスプログラム情報ID
        // [OUT]
        // 
        // [RTN]
        // >=0  :ポインタ
        // <0   :NG
        //---------------------------------------------------
        public int get_x(string id) {
            // Returns the slot that hash_tab holds for id, or -1 when the ID is not registered.
            int x = 0;

            if (hash_tab.get_id_x(id, ref x)) {
                return x;
            } else return -1;
        }
        //------------------------------------------------------
        //プロセスプログラム　情報
        //------------------------------------------------------
        public TPP_INFO get_TPP_INFO(string id) {
            // Looks the ID up through hash_tab without taking the lock itself; the public
            // accessors call it while holding the lock.
            int i = 0;
            if (hash_tab.get_id_x(id, ref i) == false) return null;
            return pp_info_tab[i];
        }
        //---------------------------------------------------
        //新規のポインタを割り当てる
        //---------------------------------------------------
        // [IN]
        //   id  :プロセスプログラム情報ID
        // [OUT]
        // 
        // [RTN]
        // >=0  :ポインタ
        // <0   :NG
        //---------------------------------------------------
        public int allocate_id(string id) {
            // Hands out the head of the free chain for a new ID. An ID that is already registered
            // gets its existing slot back, with no new TPP_INFO and no change to the counts.
            int p, x = 0;

            get_mutex();
            // The lock is released before the early return, so a full table leaves no thread
            // blocked.
            if (free_count == 0) { rls_mutex(); return -1; }

            if (hash_tab.get_id_x(id, ref x) == false) {
                p = top_ptr;
                // Only a successful hash insert consumes the slot. For a fresh table, "A" gets
                // slot 0 and top_ptr moves to 1, then "B" gets slot 1 and top_ptr moves to 2. A
                // failed insert returns -1 and leaves the chain unchanged.
                if (hash_tab.put_x_id(p, id) == true) {
                    top_ptr = index_id_list[p];
                    free_count--;
                    id_count++;
                    pp_info_tab[p] = new TPP_INFO();
                    pp_info_tab[p].ppid = id;
                    ppid_list[p] = id;
                } else {
                    p = -1;
                }
            } else {
                p = x;
            }
            rls_mutex();
            return p;
        }

        //---------------------------------------------------
        //プロセスプログラム情報の登録
        //---------------------------------------------------
        //[IN]
        //  id  :プロセスプログラム情報ID
        // src_info  : プロセスプログラム情報
        //[OUT]
        // なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set(string id, TPP_INFO src_info) {
            // Registers or replaces the process program for id. The lock is held for the whole
            // update, and the nested lock taken inside allocate_id is allowed because Monitor is
            // reentrant.
            get_mutex();

            // The caller's src_info has its ppid overwritten with id, so it matches the registered
            // key.
            src_info.ppid = id;
            TPP_INFO info = get_TPP_INFO(id);
            if (info == null) {
                // A full table or a failed hash insert makes allocate_id negative; the lock is
                // released before -1 is returned.
                if (allocate_id(id) < 0) {
                    rls_mutex();
                    return -1;
                }
                info = get_TPP_INFO(id);
            } else {
                // An existing entry is cleared before it is refilled, so fields not copied below
                // are reset rather than kept.
                info.clear();
            }

            // Only the ID, which is also written to name, and the body are taken from src_info; no
            // other TPP_INFO fields are copied.
            info.ppid = info.name = src_info.ppid;
            
            info.ppbody = src_info.ppbody;
            v_change = 1;

            rls_mutex();
            return 0;
        }
        //---------------------------------------------------
        //プロセスプログラム情報の取得
        //---------------------------------------------------
        // [IN]
        //   id  :プロセスプログラム情報ID
        //[OUT]
        //dst_info   : プロセスプログラム情報
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get(string id, ref TPP_INFO dst_info) {
            // dst_info must already refer to an object, since only its ppid and ppbody fields are
            // assigned; it is untouched when -1 is returned.
            int ts = 0;
            get_mutex();
            TPP_INFO info = get_TPP_INFO(id);
            if (info == null) ts = -1;
            else {
                dst_info.ppid = info.ppid;
                dst_info.ppbody = info.ppbody;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロセスプログラム本体の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロセスプログラム情報ID
        //ppbody       :プロセスプログラム本体
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_ppbody(string id, string ppbody) {
            // Replaces only the body of an existing entry and raises v_change; an unknown id
            // returns -1 and changes nothing.
            int ts = 0;
            get_mutex();
            TPP_INFO info = get_TPP_INFO(id);
            if (info == null) {
                ts = -1;
            } else {
                info.ppbody = ppbody;
                v_change = 1;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロセスプログラム本体の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロセスプログラム情報ID
        // [OUT]
        //ppbody       :プロセスプログラム本体
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public string get_ppbody(string id) {
            // An unknown id yields an empty string, so the return value alone cannot tell a
            // missing ID from an empty body.
            string s = "";
            get_mutex();
            TPP_INFO info = get_TPP_INFO(id);
            if (info != null) s = info.ppbody;
            rls_mutex();
            return s;
        }
        public int get_id_count() {
            return id_count;
        }
        //---------------------------------------------------
        //プロセスプログラム情報IDリストの取得
        //---------------------------------------------------
        // [IN]
        //   id_list  :プロセスプログラム情報IDリスト
        // [OUT]
        //　　なし
        // [RTN]
        // >=0      :ID数
        // -1       :NG
        //---------------------------------------------------
        public int get_id_list(string[] id_list, int max_id) {
            // Copies the registered IDs into id_list, which must have room for max_id entries. It
            // returns 0 when none are registered, and -1 when more are registered than max_id.
            int i, j;

            if (id_count == 0) return 0;
            if (id_count > max_id) return -1;

            j = 0;
            get_mutex();
            // IDs come out in slot order, not in the order they were registered; for example, with
            // slots 0 and 2 in use it returns 2 and writes slot 0's ID first.
            for (i = 0; i < max_count; i++) {
                if (ppid_list[i] == null) continue;
                id_list[j++] = ppid_list[i];
                if (j == max_id) {
                    break;
                }
            }
            rls_mutex();
            return j;
        }
        //---------------------------------------------------
        //プロセスプログラム情報全IDの削除
        //---------------------------------------------------
        // [IN]
        //  なし
        // [OUT]
        //　　なし
        // [RTN]
        // 
        //---------------------------------------------------
        public void delete_all_id() {
            // Each delete call takes and releases the lock on its own, and this loop runs without
            // holding it.
            int i;

            for (i = 0; i < max_count; i++) {
                if (pp_info_tab[i] == null) continue;
                delete(pp_info_tab[i].ppid);
            }
            // Once every ID is deleted, id_count is forced to 0; the table keeps its slots for new IDs.
            id_count = 0;
        }
        //---------------------------------------------------
        //プロセスプログラム情報の削除
        //---------------------------------------------------
        // [IN]
        //   id  :プロセスプログラム情報ID
        // [OUT]
        //　　なし
        // [RTN]
        // 
        //---------------------------------------------------
        public void delete(string id) {
            // Releases the slot of id and appends it to the free chain; an unknown ID returns with
            // no change.
            int x;
            TPP_INFO info;

            get_mutex();
            x = get_x(id);
            if (x == -1) { rls_mutex(); return; }
            info = get_TPP_INFO(id);
            if (info == null) { rls_mutex(); return; }
            // The entry's ID and body are blanked before the slot drops its reference, so any
            // holder of the same TPP_INFO sees it emptied.
            info.ppid = "";
            info.ppbody = "";
            pp_info_tab[x] = null;
            hash_tab.hash_tab_delete(x, id);
            // A top_ptr of -1 means every slot was in use, so the freed slot also becomes the head
            // of the chain.
            if (top_ptr == -1) top_ptr = x;
            // The freed slot is linked after the current tail and becomes the new tail. For
            // example, with 3 slots, "A" in slot 0 and the chain 1→2, deleting "A" gives 1→2→0 and
            // bottom_ptr 0.
            index_id_list[bottom_ptr] = x;
            index_id_list[x] = -1;
            ppid_list[x] = null;
            bottom_ptr = x;
            free_count++;
            id_count--;
            rls_mutex();
        }
        /// <summary>
        /// Set to 1 by every change that goes through set, set_ppbody or delete; it is static, so
        /// it is shared across instances, and nothing here resets it.
        /// </summary>
        public static int v_change = 0;
        private static object syncObject = new object();
    }
    //------------------------------------------------------
    //プロジェクト情報管理クラス
    //------------------------------------------------------
    public class class_PRJ : IDisposable {
        //プロジェクト情報管理
        public int max_count;
        /// <summary>
        /// Slot table for projects, indexed by the slot that hash_tab maps each project ID to; null
        /// marks a free slot.
        /// </summary>
        public TPRJ_INFO[] prj_info_tab;  //プロジェクト情報テーブル
        private int top_ptr;
        private int bottom_ptr;
        private int free_count;
        public int id_count;
        /// <summary>
        /// Next-free links for the slot chain between top_ptr and bottom_ptr, ended by -1.
        /// </summary>
        public int[] index_id_list;

        public string[] prjid_list;         // プロジェクト情報IDリスト
        public class_hash_string hash_tab;  // ハッシュテーブル
        /// <summary>
        /// class_PRJ has its own static syncObject, separate from class_PP's, so the two registries
        /// never block each other; the lock is reentrant.
        /// </summary>
        public static void get_mutex() {
            Monitor.Enter(syncObject);
        }
        public static void rls_mutex() {
            Monitor.Exit(syncObject);
        }

        private bool disposed = false;
        /// <summary>
        /// Same layout as class_PP: for max_id 4 the chain starts as 0→1→2→3, with top_ptr 0,
        /// bottom_ptr 3 and free_count 4.
        /// </summary>
        public class_PRJ(int max_id) {
            max_count = max_id;
            prj_info_tab = new TPRJ_INFO[max_count];
            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            prjid_list = new string[max_count];
            for(int i = 0; i < max_count - 1; i++) {
                index_id_list[i] = i + 1;
            }
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }
        ~class_PRJ() {
            Dispose();
        }
        /// <summary>
        /// Runs delete_all_id and shuts down the hash table a single time; a later Dispose or the
        /// finalizer finds disposed set and does nothing.
        /// </summary>
        public void Dispose() {
            if (!disposed) {
                delete_all_id();
                hash_tab.terminate_hash_tab();
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        //---------------------------------------------------
        //ポインタ取得
        //---------------------------------------------------
        // [IN]
        //   id  :プロジェクト情報ID
        // [OUT]
        // 
        // [RTN]
        // >=0  :ポインタ
        // <0   :NG
        //---------------------------------------------------
        public int get_x(string id) {
            int x = 0;

            if (hash_tab.get_id_x(id, ref x)) {
                return x;
            } else return -1;
        }
        //------------------------------------------------------
        //プロジェクト　情報
        //------------------------------------------------------
        public TPRJ_INFO get_TPRJ_INFO(string id) {
            // Does no locking of its own; callers that need a consistent view hold syncObject
            // around it.
            int i = 0;
            if (hash_tab.get_id_x(id, ref i) == false) return null;
            return prj_info_tab[i];
        }
        //---------------------------------------------------
        //新規のポインタを割り当てる
        //---------------------------------------------------
        // [IN]
        //   id  :プロジェクト情報ID
        // [OUT]
        // 
        // [RTN]
        // >=0  :ポインタ
        // <0   :NG
        //---------------------------------------------------
        public int allocate_id(string id) {
            // Gives out the slot at the head of the free chain, or the existing slot when id is
            // already registered; returns -1 when no slot is free or the hash insert fails.
            int p, x = 0;

            if (free_count == 0) return -1;

            get_mutex();
            // As in class_PP, top_ptr advances along index_id_list only after the hash insert
            // succeeds, so a failed insert consumes no slot.
            if (hash_tab.get_id_x(id, ref x) == false) {
                p = top_ptr;
                if (hash_tab.put_x_id(p, id) == true) {
                    top_ptr = index_id_list[p];
                    free_count--;
                    id_count++;
                    prj_info_tab[p] = new TPRJ_INFO();
                    prj_info_tab[p].prjid = id;
                    prjid_list[p] = id;
                } else {
                    p = -1;
                }
            } else {
                p = x;
            }
            rls_mutex();
            return p;
        }

        //---------------------------------------------------
        //プロジェクト情報の登録
        //---------------------------------------------------
        //[IN]
        //  id  :プロジェクト情報ID
        // src_info  : プロジェクト情報
        //[OUT]
        // なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set(string id, TPRJ_INFO src_info) {
            // The try/finally releases the lock on every exit, including the early return of -1
            // inside the try.
            int ts = 0;
            get_mutex();
            try {

            // The caller's src_info is changed so that its prjid equals id before it is copied.
            src_info.prjid = id;
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) {
                // The result of allocate_id is not used directly; a failed allocation shows up as
                // a null from the second lookup, which then returns -1.
                allocate_id(id);
                info = get_TPRJ_INFO(id);
                if (info == null) return -1;
            } else {
                info.clear();
            }
            // An existing entry was cleared above, so the registry holds only the copied state of
            // src_info; the result of TPRJ_INFO.copy becomes the return value.
            ts = TPRJ_INFO.copy(ref info, src_info);

            v_change = 1;
            } finally {
                rls_mutex();
            }
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト情報の取得
        //---------------------------------------------------
        // [IN]
        //   id  :プロジェクト情報ID
        //[OUT]
        //dst_info   : プロジェクト情報
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get(string id, ref TPRJ_INFO dst_info) {
            // dst_info is passed by ref to TPRJ_INFO.copy, so a null destination may be replaced
            // with a new object; -1 means the id is not registered.
            int ts = 0;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) ts = -1;
            else {
                ts = TPRJ_INFO.copy(ref dst_info, info);
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト動作モードの登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //mf           :プロジェクト動作モード
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_mf(string id, int mf) {
            // v_change is raised whether or not the id was found; mf is stored only for a
            // registered project.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                info.mf = mf;
                ts = 0;
            }
            v_change = 1;
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト動作モードの取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //mf           :プロジェクト動作モード
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get_mf(string id, ref int mf) {
            // On -1 the mf argument keeps the value the caller passed in.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                mf = info.mf;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト搬送ウエハ数の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //なし
        // [RTN]
        // >=0    :プロジェクト搬送ウエハ数
        // -1     :NG
        //---------------------------------------------------
        public int get_car_count(string id) {
            // -1 means the project is unknown, which cannot be confused with a real count, since a
            // count is never negative.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                ts = info.car_count;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト搬送ウエハの追加
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //car_info     :搬送ウエハ情報
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int add_car_list(string id, TCAR_INFO car_info) {
            // Adding the wafer is left to TPRJ_INFO.add_car_list on the stored entry, under the
            // registry lock.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                info.add_car_list(car_info);
                v_change = 1;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト搬送ウエハ情報の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //car_list     :プロジェクト搬送ウエハ
        // [RTN]
        // >=0    :プロジェクト搬送ウエハ数
        // -1     :NG
        //---------------------------------------------------
        public int get_car_list(string id, ref TCAR_INFO[] car_list) {
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                ts = info.car_count;
                // Each wafer record is deep-copied into a new array through TCAR_INFO.copy. When
                // the count is 0 the caller's car_list is left untouched and 0 is returned.
                if (ts > 0) {
                    car_list = new TCAR_INFO[ts];
                    for (int i = 0; i < ts; i++) {
                        car_list[i] = new TCAR_INFO();
                        TCAR_INFO.copy(ref car_list[i], info.car_list[i]);
                    }
                }
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクトMIDの登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //mid           :プロジェクトMID
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int add_mid_list(string id, string mid) {
            // Delegates to TPRJ_INFO.add_mid_list and raises v_change; an unknown id returns -1
            // and changes nothing.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                info.add_mid_list(mid);
                v_change = 1;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクトMID数の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //なし
        // [RTN]
        // >=0      :MID数
        // -1       :NG
        //---------------------------------------------------
        public int get_mid_count(string id) {
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                ts = info.mid_count;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクトMIDリストの取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //mid_list      :プロジェクトMIDリスト
        // [RTN]
        // >=0      :MID数
        // -1       :NG
        //---------------------------------------------------
        public int get_mid_list(string id, ref string[] mid_list) {
            // Copies mid_count strings from the stored entry into mid_list through
            // class_data_lib.copy_string_list and returns that count, or -1 for an unknown id.
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) return -1;
            class_data_lib.copy_string_list(ref mid_list, info.mid_list, info.mid_count);
            return info.mid_count;
        }
        //---------------------------------------------------
        //予約プロセスレシピ制御方法の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_prrecipemethod(string id, int method) {
            // Stores the recipe control method on the stored entry and raises v_change; returns -1
            // when id is not registered.
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) return -1;

            info.prrecipemethod = method;
            v_change = 1;
            return 0;
        }
        //---------------------------------------------------
        //予約プロセスレシピ制御方法の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get_prrecipemethod(string id, ref int method) {
            // On -1 the method argument keeps the value the caller passed in.
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) return -1;
            method = info.prrecipemethod;
            return 0;
        }
        //---------------------------------------------------
        //プロセスレシピ情報の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //rcp_info     :プロセスレシピ情報
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_rcp_info(string id, TRCP_INFO rcp_info) {
            int ts = 0;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info == null) ts = -1;
            else {
                // The stored rcp_info is passed by ref, so TRCP_INFO.copy can fill or replace it;
                // its result is returned.
                ts = TRCP_INFO.copy(ref info.rcp_info, rcp_info);
                v_change = 1;
            }
            rls_mutex();
            return ts;

        }
        //---------------------------------------------------
        //プロセスレシピ情報の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //rcp_info     :プロセスレシピ情報
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get_rcp_info(string id, ref TRCP_INFO rcp_info) {
            // -1 is returned both for an unknown id and for a project that has no rcp_info, so the
            // caller's rcp_info is then left unchanged.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                if (info.rcp_info != null) {
                    TRCP_INFO.copy(ref rcp_info, info.rcp_info);
                    ts = 0;
                }
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロセスプロセス実行開始位置の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //prprocessstart           :プロセスプロセス実行開始位置  00=Fromトップ 01=FROM EXEC STEP11/22
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_prprocessstart(string id, int prprocessstart) {
            // Stores the start position on a registered project and raises v_change only then.
            int ts =-1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                info.prprocessstart = prprocessstart;
                v_change = 1;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロセスプロセス実行開始位置の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //prprocessstart           :プロセスプロセス実行開始位置 00=Fromトップ 01=FROM EXEC STEP11/22
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int get_prprocessstart(string id, ref int prprocessstart) {
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                prprocessstart = info.prprocessstart;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //PAUSE信中断号一覧数の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [RTN]
        // >=0      :中断信号数
        // -1       :NG
        //---------------------------------------------------
        public int get_ceid_count(string id) {
            // Returns the number of pause CEIDs stored for the project, or -1 when id is not
            // registered.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                ts = info.ceid_count;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //PAUSE信中断号一覧の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //ceid         :中断信号一覧
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int add_ceid_list(string id, uint ceid) {
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                // The CEID array is created empty when missing and grown by one, and the new value
                // goes at the old count. For example, with ceid_count 2 the array becomes length
                // 3, slot 2 is written and ceid_count becomes 3.
                if (info.pause_ceid_list == null) info.pause_ceid_list = new uint[0];
                Array.Resize<uint>(ref info.pause_ceid_list, info.ceid_count + 1);
                info.pause_ceid_list[info.ceid_count++] = ceid;
                v_change = 1;
                ts = 0;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //PAUSE信中断号一覧の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //ceid_list         :中断信号一覧
        // [RTN]
        // >=0      :中断信号数
        // -1     :NG
        //---------------------------------------------------
        public int get_ceid_list(string id, ref uint[] ceid_list) {
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                // Copies the first ceid_count values through class_data_lib.copy_uint_list and
                // returns that count.
                class_data_lib.copy_uint_list(ref ceid_list, info.pause_ceid_list, info.ceid_count);
                ts = info.ceid_count;
            }
            rls_mutex();
            return ts;
        }

        public int get_id_count() {
            return id_count;
        }
        //---------------------------------------------------
        //プロジェクト処理状態の登録
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        //state        :プロジェクト処理状態
        // [OUT]
        //なし
        // [RTN]
        // 0      :OK
        // -1     :NG
        //---------------------------------------------------
        public int set_state(string id, int state) {
            // Like set_mf, this raises v_change even when id is not registered.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                info.state = state;
                ts = 0;
            }
            v_change = 1;
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト処理状態の取得
        //---------------------------------------------------
        // [IN]
        //id           :プロジェクト情報ID
        // [OUT]
        //なし
        // [RTN]
        // >=0    :プロジェクト処理状態
        // -1     :NG
        //---------------------------------------------------
        public int get_state(string id) {
            // Returns the stored state, or -1 for an unknown ID, so a state stored as -1 would
            // look the same as a missing project.
            int ts = -1;
            get_mutex();
            TPRJ_INFO info = get_TPRJ_INFO(id);
            if (info != null) {
                ts = info.state;
            }
            rls_mutex();
            return ts;
        }
        //---------------------------------------------------
        //プロジェクト情報IDリストの取得
        //---------------------------------------------------
        // [IN]
        //   id_list  :プロジェクト情報IDリスト
        // [OUT]
        //　　なし
        // [RTN]
        // >=0      :ID数
        // -1       :NG
        //---------------------------------------------------
        public int get_id_list(string[] id_list, int max_id) {
            // Fills id_list in slot order from prjid_list. id_list must hold max_id entries;
            // returns -1 when more IDs are registered than that.
            int i, j;

            if(id_count == 0) return 0;
            if(id_count > max_id) return -1;

            j = 0;
            get_mutex();
            for (i = 0; i < max_count; i++) {
                if (prjid_list[i] == null) continue;
                id_list[j++] = prjid_list[i];
                if (j == max_id) {
                    break;
                }
            }
            rls_mutex();
            return j;
        }
        //---------------------------------------------------
        //プロジェクト情報全IDの削除
        //---------------------------------------------------
        // [IN]
        //  なし
        // [OUT]
        //　　なし
        // [RTN]
        // 
        //---------------------------------------------------
        public void delete_all_id() {
            // The lock is held across the whole loop, and each nested delete takes it again
            // through the reentrant Monitor.
            int i;
            get_mutex();
            for (i = 0; i < max_count; i++) {
                if (prj_info_tab[i] == null) continue;
                delete(prj_info_tab[i].prjid);
            }
            // The table is replaced with an empty one of the same size. id_count is reset after
            // the lock is released.
            prj_info_tab = new TPRJ_INFO[max_count];
            v_change = 1;
            rls_mutex();
            id_count = 0;
        }
        //---------------------------------------------------
        //プロジェクト情報の削除
        //---------------------------------------------------
        // [IN]
        //   id  :プロジェクト情報ID
        // [OUT]
        //　　なし
        // [RTN]
        // 
        //---------------------------------------------------
        public void delete(string id) {
            int x;
            TPRJ_INFO info;

            // The slot and the entry are looked up before the lock is taken; the release itself
            // runs under the lock.
            x = get_x(id);
            if (x == -1) return;
            info = get_TPRJ_INFO(id);
            if (info == null) return;
            get_mutex();
            // The TPRJ_INFO is cleared in place, so any other holder of the same instance sees it
            // emptied.
            info.clear();
            prj_info_tab[x] = null;
            hash_tab.hash_tab_delete(x, id);
            // With no free slots the chain is empty and x becomes its head; otherwise x is linked
            // after the tail. For example, with all 3 slots in use, deleting slot 1 gives top_ptr
            // 1, index_id_list[1] = -1, bottom_ptr 1 and free_count 1.
            if (free_count == 0) top_ptr = x;
            else index_id_list[bottom_ptr] = x;
            index_id_list[x] = -1;
            prjid_list[x] = null;
            bottom_ptr = x;
            free_count++;
            id_count--;
            v_change = 1;
            rls_mutex();
        }
        /// <summary>
        /// Raised by each change in class_PRJ; static, so it is shared by all instances, and
        /// nothing here resets it.
        /// </summary>
        public static int v_change = 0;
        private static object syncObject = new object();
    }

    //------------------------------------------------------
    //リモートコマンド情報管理クラス
    //------------------------------------------------------
    public class TRCMD_INFO {
        /// <summary>
        /// Builds a remote command from a command string and TOBJ_PARA parameters; a list-format
        /// parameter can then receive items through add_link_data.
        /// </summary>
        public string cmd;                  // RCMD
        public int count;                   // パラメータ数
        public TOBJ_PARA[] list;         // パラメータリスト
        /// <summary>
        /// Index of the most recently added parameter; add_link_data appends items only to that
        /// one.
        /// </summary>
        private int last_pos;               // 最終
        public TRCMD_INFO() {
        }
        public TRCMD_INFO(string cmd) {
            set_cmd(cmd);
        }
        /// <summary>
        /// The finalizer clears the parameters through Dispose; the disposed flag keeps this to a
        /// single run.
        /// </summary>
        ~TRCMD_INFO() {
            Dispose();
        }
        private bool disposed = false;
        public void Dispose() {

            if(!disposed) {
                clear();
                disposed = true;

                GC.SuppressFinalize(this);
            }
        }
        //---------------------------------------------------
        //クリア
        //---------------------------------------------------
        //  <<< 引数 >>>
        //　　なし
        //  <<< 返送値 >>>
        //　　なし
        //
        //---------------------------------------------------
        public void clear() {
            int i;
            // Each parameter up to count is cleared, while the list array itself is kept and
            // reused by the next resize.
            for(i = 0; i < count; i++) {
                list[i].clear();
            }
            cmd = "";
            last_pos = 0;
            count = 0;
        }
        //---------------------------------------------------
        //RCMD情報の登録
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   cmd :RCMD
        //   
        //  <<< 返送値 >>>
        //　　なし
        //---------------------------------------------------
        public void set_cmd(string cmd) {
            this.cmd = cmd;
        }
        //---------------------------------------------------
        //文字列型パラメータ情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   pname  :パラメータ名
        //   value :文字列値
        //   
        //  <<< 返送値 >>>
        //　　なし
        //---------------------------------------------------
        public void add_para(string pname, string value) {
            IntPtr strptr;

            // A null value is treated as an empty string, so the byte length and the unmanaged
            // copy are always computed from a real string.
            if(value == null) value = "";
            // 文字列の実体へのポインタ
            strptr = DSH_Malloc.StrToTasmMem(value, MEMTYPE.MEM_SET_PARA_TAG);
            // 文字列情報登録
            add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(value), strptr);
            // The temporary unmanaged string from StrToTasmMem is released once the four-argument
            // add_para has returned.
            DSH_Malloc.FreeMemory(strptr);
        }
        //---------------------------------------------------
        //パラメータ情報の追加
        //---------------------------------------------------
        //  <<< 引数 >>>
        //   pname  :パラメータ名
        //   format :パラメータフォーマット
        //   size   :パラメータサイズ
        //   pval   :パラメータ情報ポインタ
        //
        //  <<< 返送値 >>>
        //　　なし
        //---------------------------------------------------
        public void add_para(string pname, int format, int size, IntPtr pval) {
            // Array.Resize creates the array when list is null, so the first parameter yields
            // length 1.
            Array.Resize(ref list, count + 1);
            list[count] = new TOBJ_PARA(pname, format, size, pval);
            // For a list-format parameter, size becomes the item capacity (link_size), and
            // link_count starts at 0 for add_link_data to fill.
            if(format == HSMS.ICODE_L) {
                list[count].val_data.link_case = 1;
                list[count].val_data.link_count = 0;
                list[count].val_data.link_size = size;
            }
            // last_pos is updated on every add, so list items always go to the newest parameter.
            last_pos = count;
            count++;
        }
        /// <summary>
        /// Appends a string item to the newest list parameter; returns -1 when there is no
        /// parameter.
        /// </summary>
        public int add_link_data(string val) {
            int ts = 0;
            if(!(count > 0)) return -1;

            int l;
            IntPtr pval;

            l = class_str.get_str_byte_length(val);
            // The string is turned into unmanaged memory by set_value_to_ptr and freed again once
            // the item has been added.
            pval = class_data_lib.set_value_to_ptr(val);
            ts = add_link_data(HSMS.ICODE_A, l, pval);
            DSH_Malloc.FreeMemory(pval);
            return ts;
        }
        /// <summary>
        /// Adds one item to the newest parameter only if that parameter has list format and still
        /// has room below link_size; otherwise it returns -1 without changing anything.
        /// </summary>
        public int add_link_data(int format, int size, IntPtr pval) {
            if(!(count > 0)) return -1;
            if(list[last_pos].val_data.format != HSMS.ICODE_L) return -1;

            int i = list[last_pos].val_data.link_pos;
            // The capacity check uses link_pos. For example, with link_size 2 the first two calls
            // succeed and the third returns -1.
            if(!(i < list[last_pos].val_data.link_size)) return -1;
            // The item array grows by one to link_count + 1; link_count and link_pos are both
            // incremented below, so they advance together.
            Array.Resize(ref list[last_pos].val_data.link_list, list[last_pos].val_data.link_count + 1);
            list[last_pos].val_data.link_list[i] = new TDATA_ITEM();
            list[last_pos].val_data.link_list[i].link_case = 0;
            list[last_pos].val_data.link_list[i].format = format;
            list[last_pos].val_data.link_list[i].size = size;
            // The item value is converted by PtrToFormatData with tag MEM_SET_VAL_TAG, so the
            // caller's pval is not stored.
            list[last_pos].val_data.link_list[i].value = class_data_lib.PtrToFormatData(pval, format, size, MEMTYPE.MEM_SET_VAL_TAG);
            list[last_pos].val_data.link_count++;
            list[last_pos].val_data.link_pos++;
            return 0;
        }
        //---------------------------------------------------
        //RCMD情報のコピー
        //---------------------------------------------------
        //[IN]
        // dst:コピー先RCMD情報
        // src:コピー元RCMD情報
        //[OUT]
        // なし
        //[RTN]
        // 0  :OK
        //-1  :NG
        //---------------------------------------------------
        public static int copy(ref TRCMD_INFO dst, TRCMD_INFO src) {
            // Deep-copies src into dst, creating dst when null and otherwise clearing it first;
            // returns -1 only for a null source.
            if (src == null) return -1;

            int i;
            // Clearing or creating dst leaves its last_pos at 0, since copy does not transfer it,
            // so add_link_data on the copy targets the first parameter.
            if(dst == null) dst = new TRCMD_INFO(); else dst.clear();

            dst.cmd = src.cmd;
            dst.count = src.count;
            if(src.count > 0) {
                // A new parameter array is filled through TOBJ_PARA.copy; with a source count of 0
                // dst keeps its previous array while its count is 0.
                dst.list = new TOBJ_PARA[src.count];
                for(i = 0; i < src.count; i++) {
                    dst.list[i] = new TOBJ_PARA();
                    TOBJ_PARA.copy(ref dst.list[i], src.list[i]);
                }
            }
            return 0;
        }
    }
}
