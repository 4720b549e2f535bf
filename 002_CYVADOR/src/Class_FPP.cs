/*
 * Keeps a fixed-capacity table of TFPP_INFO records keyed by string id. class_hash_string maps
 * each id to a slot index, and free slots are chained through index_id_list: allocate_id takes
 * them from top_ptr and delete puts them back at bottom_ptr. set and get copy whole records in or
 * out, deep-copying each record's TFPP_CCODE list and each code's TFPP_PARA list, whose buffers
 * are native memory from DSH_Malloc released by the clear methods. All instances share one static
 * Monitor lock, and because Monitor is reentrant, set can call allocate_id and delete_all_id can
 * call delete while already holding it. TMSG_MGR_INFO separately holds a send message, its reply,
 * callbacks and a wait event.
 */
using System;
using System.Threading;

namespace CYVADOR
{
    //-----------------------------------------------------------------------------
    //
    public class class_FPP : IDisposable
    {
        /// <summary>
        /// Shared by all instances; set, set_mdln, set_softrev and delete_all_id set it to 1 after
        /// changing stored data.
        /// </summary>
        public static int v_change = 0;

        /// <summary>
        /// One lock object for every class_FPP instance, so operations on two different tables
        /// still wait for each other.
        /// </summary>
        private static object syncObject = new object();
        //
        public int max_count;
        /// <summary>
        /// Slot-indexed records, where a null entry marks a free slot. get_TFPP_INFO returns these
        /// objects themselves, so changes made through its result change the table.
        /// </summary>
        public TFPP_INFO[] fpp_info_tab;
        //
        private int top_ptr;            // free id list 의 top
        /// <summary>
        /// delete links a freed slot after this one and then makes it the new tail, so a freed slot
        /// is reused only after every slot ahead of it in the list.
        /// </summary>
        private int bottom_ptr;         // free id list 의 bottom
        /// <summary>
        /// Count of free slots; allocate_id returns -1 when it is zero.
        /// </summary>
        private int free_count;
        //
        public int id_count;
        /// <summary>
        /// Entry i holds the next free slot after slot i, or -1 at the tail; an entry is only
        /// meaningful while its slot is free.
        /// </summary>
        public int[] index_id_list;     // nextid table: link list table 로서 활용.
        /// <summary>
        /// Parallel to fpp_info_tab: the id of each slot in use, null for free slots. get_id_list
        /// scans this array.
        /// </summary>
        public string[] fppid_list;
        /// <summary>
        /// Maps id to slot index; get_x, get_TFPP_INFO and allocate_id all look ids up here.
        /// </summary>
        public class_hash_string hash_tab;
        //
        private bool disposed = false;
        //
        //-----------------------------------------------------------------------------
        //
        public static void get_mutex()
        {
            // Monitor.Enter is reentrant per thread, so nested get_mutex calls work as long as
            // each is matched by one rls_mutex.
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            // Must be called by the same thread that called get_mutex, once per get_mutex call.
            Monitor.Exit(syncObject);
        }

        //
        //-----------------------------------------------------------------------------
        //
        public class_FPP(int max_id)
        {
            // max_id must be at least 1, because index_id_list[max_count - 1] is written below.
            max_count = max_id;
            fpp_info_tab = new TFPP_INFO[max_count];
            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            fppid_list = new string[max_count];
            // Chains every slot in order: with max_id 4 the list becomes [1, 2, 3, -1], with
            // top_ptr 0 and bottom_ptr 3.
            for (int i = 0; i < max_count - 1; i++)
            {
                index_id_list[i] = i + 1;
            }
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            // top_ptr == bottom_ptr 가 될 때는 하나가 남은 상태.

            id_count = 0;                   // real user 의 id 수.
            free_count = max_count;
        }
        /// <summary>
        /// Destructor
        /// </summary>
        ~class_FPP()
        {
            // Finalizer path; the disposed flag keeps the cleanup from running twice.
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                // Runs before terminate_hash_tab so each delete can still find its id in the hash
                // table.
                delete_all_id();

                hash_tab.terminate_hash_tab();

                index_id_list = new int[0];
                // After an explicit Dispose the finalizer no longer runs.
                GC.SuppressFinalize(this);
                //
                disposed = true;
            }
        }
        //
        //-----------------------------------------------------------------------------
        // id 에 해당하는 index 를 return
        //
        public int get_x(string id)
        {
            int index = 0;

            // Returns the slot index stored in the hash table, or -1 when the id is unknown.
            if (hash_tab.get_id_x(id, ref index)) return index;
            else return -1;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public TFPP_INFO get_TFPP_INFO(string id)
        {
            int x = 0;

            // Returns the stored object itself, not a copy, or null when the id has no slot.
            if (!hash_tab.get_id_x(id, ref x)) return null;     // fail

            return fpp_info_tab[x];
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int allocate_id(string id)
        {
            int x = 0, ret;

            // Table full: no slot can be handed out.
            if (free_count == 0) return -1;

            get_mutex();

            // An id already present keeps its slot; the else branch returns that index instead of
            // allocating again.
            if (!hash_tab.get_id_x(id, ref x))
            {
                // Takes the head of the free list. From a fresh table of 4: ret is 0, top_ptr
                // moves to index_id_list[0] = 1, free_count becomes 3 and id_count 1.
                ret = top_ptr;

                // If the hash table refuses the pair, the slot stays at the head of the free list
                // and -1 is returned.
                if (hash_tab.put_x_id(ret, id))
                {
                    top_ptr = index_id_list[ret];

                    free_count--;
                    id_count++;

                    // A new empty record; the id is stored both in it and in fppid_list so
                    // delete_all_id and get_id_list can find it.
                    fpp_info_tab[ret] = new TFPP_INFO();

                    fpp_info_tab[ret].fppid = id;
                    fppid_list[ret] = id;
                }
                else
                {
                    ret = -1;
                }
            }
            else
            {
                ret = x;
            }

            rls_mutex();

            return ret;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set(string id, TFPP_INFO src_info)
        {
            int ret = 0;

            // The lock spans lookup, allocation and copy so no other thread can create or remove
            // this record in between; allocate_id re-enters the same lock.
            get_mutex();

            // The caller's source object is modified: its fppid is overwritten with id before
            // copying.
            src_info.fppid = id;

            TFPP_INFO dst_info = get_TFPP_INFO(id);

            if (dst_info == null)
            {
                // Fails when the table is full or the hash insert fails; the lock is released
                // before this early return.
                if (allocate_id(id) == -1)
                {
                    rls_mutex();
                    return -1;
                }
                dst_info = get_TFPP_INFO(id);
            }
            else
            {
                // The existing record is emptied first, freeing its code and parameter buffers
                // through TFPP_CCODE.clear.
                dst_info.clear();
            }

            // dst_info refers to the stored object and is not null, so copy clears and refills
            // that same object rather than replacing the slot's entry.
            ret = TFPP_INFO.copy(ref dst_info, src_info);

            v_change = 1;

            rls_mutex();

            return ret;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int get(string id, ref TFPP_INFO dst_info)
        {
            int ret = 0;

            get_mutex();

            TFPP_INFO info = get_TFPP_INFO(id);
            if (info == null)
            {
                ret = -1;
            }
            else
            {
                // A null dst_info gets a new TFPP_INFO handed back through the ref; otherwise the
                // caller's object is cleared and refilled. Either way it gets its own code list
                // rather than sharing the stored one.
                ret = TFPP_INFO.copy(ref dst_info, info);
            }

            rls_mutex();

            return ret;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int get_id_count()
        {
            return id_count;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set_mdln(string id, string mdln)
        {
            // The lookup runs before the lock is taken; only the field assignment is guarded.
            TFPP_INFO info = get_TFPP_INFO(id);

            if (info == null) return -1;

            get_mutex();

            info.mdln = mdln;

            v_change = 1;

            rls_mutex();

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set_softrev(string id, string softrev)
        {
            TFPP_INFO info = get_TFPP_INFO(id);

            if (info == null) return -1;

            get_mutex();

            info.softrev = softrev;

            v_change = 1;

            rls_mutex();

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int get_mdln(string id, ref string mdln)
        {
            // On an unknown id the ref argument is left as it was and -1 is returned.
            TFPP_INFO info = get_TFPP_INFO(id);

            if (info == null) return -1;

            get_mutex();

            mdln = info.mdln;

            rls_mutex();

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int get_softrev(string id, ref string softrev)
        {
            // Same pattern as get_mdln: -1 and an untouched ref argument when the id is unknown.
            TFPP_INFO info = get_TFPP_INFO(id);

            if (info == null) return -1;

            get_mutex();

            softrev = info.softrev;

            rls_mutex();

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int get_id_list(string[] id_list, int max_id)
        {
            int i, j;

            // Returns 0 for an empty table and -1 when the ids would not fit in max_id, without
            // touching id_list; otherwise the number of ids copied.
            if (id_count == 0) return 0;
            else if (id_count > max_id) return -1;
            else
            {
                j = 0;

                get_mutex();

                // Ids come out in slot order, not insertion order; id_list must have room for
                // max_id entries.
                for (i = 0; i < this.max_count; i++)
                {
                    if (fppid_list[i] == null) continue;    // free id
                    id_list[j++] = fppid_list[i];
                    if (j == max_id)
                    {
                        break;
                    }
                }

                rls_mutex();

                return j;
            }
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void delete_all_id()
        {
            get_mutex();

            for (int i = 0; i < max_count; i++)
            {
                if (fpp_info_tab[i] == null) continue;  // free id
                // Each delete re-enters the lock, clears the record, removes the hash entry and
                // returns the slot to the free list.
                delete(fpp_info_tab[i].fppid);
            }
            // The record table is replaced by a fresh array here. Dispose calls this before
            // terminating the hash table.
            fpp_info_tab = new TFPP_INFO[max_count];

            // Set after the loop, so the count reads zero whatever the individual deletes left in
            // it.
            id_count = 0;

            v_change = 1;

            rls_mutex();
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void delete(string id)
        {
            TFPP_INFO curr;
            int x;

            get_mutex();

            x = get_x(id);
            // Unknown ids are ignored; the lock is released before each early return.
            if (x == -1) { rls_mutex(); return; }

            curr = get_TFPP_INFO(id);
            if (curr == null) { rls_mutex(); return; }

            // Frees the record's native buffers before the slot is dropped.
            curr.clear();

            fpp_info_tab[x] = null;
            // Hash removal needs both the slot index and the id.
            hash_tab.hash_tab_delete(x, id);

            // When no slot was free, the freed slot also becomes the head, so the next allocate_id
            // takes it.
            if (free_count == 0) top_ptr = x;  // list was empty
            // Appends at the tail. With free list 1 -> 2 -> 3 and bottom_ptr 3, deleting slot 0
            // sets index_id_list[3] = 0 and index_id_list[0] = -1, giving 1 -> 2 -> 3 -> 0 with
            // bottom_ptr 0.
            index_id_list[bottom_ptr] = x;     // linked with bottom
            index_id_list[x] = -1;             // self

            fppid_list[x] = null;

            bottom_ptr = x;                // x is bottom

            free_count++;
            id_count--;

            rls_mutex();
        }
        //
        //-----------------------------------------------------------------------------
        //
    }
    #region Class TFPP_INFO
    //----------------------------------------------------------------------------
    // info_tab element
    //
    public class TFPP_INFO : IDisposable
    {
        public int index;
        public int state;

        public string name;
        public string fppid;
        public string mdln;
        public string softrev;

        /// <summary>
        /// Number of valid entries in ccode_list; add_ccode, clear_list, set_ccode_list and both
        /// copy methods keep the two in step.
        /// </summary>
        public int ccode_count;
        public TFPP_CCODE[] ccode_list;

        /// <summary>
        /// Not touched by clear or either copy method.
        /// </summary>
        public int flag = 0;

        private bool disposed = false;
        //
        public TFPP_INFO()
        {
        }

        public TFPP_INFO(string id)
        {
            // Reads the record from the table reached through EngAPI.M_FPP and copies it; an
            // unknown id leaves every field at its default.
            TFPP_INFO src_info = EngAPI.M_FPP.get_TFPP_INFO(id);
            if (src_info == null) return;

            this.copy(src_info);
        }
        //
        /// <summary>
        /// Destructor
        /// </summary>
        ~TFPP_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                // Releases the native buffers held by the code list; the finalizer reaches this
                // through Dispose.
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void clear()
        {
            // name and flag are left as they were.
            index = 0;
            state = 0;
            fppid = null;
            mdln = null;
            softrev = null;
            // Frees each code's native buffers before dropping the array.
            clear_list(ref ccode_list);
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void set_fppid_info(string id, string mdln, string softrev)
        {
            fppid = id;
            this.mdln = mdln;
            this.softrev = softrev;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int add_ccode(TFPP_CCODE info)
        {
            // Grows by exactly one element per call: with ccode_count 2 the array is resized to 3
            // and the new entry goes at index 2.
            if (ccode_count == 0) ccode_list = new TFPP_CCODE[1];
            else Array.Resize<TFPP_CCODE>(ref ccode_list, ccode_count + 1);

            // The caller's TFPP_CCODE is copied into a new entry, not stored, so the caller still
            // owns and must clear its own object.
            ccode_list[ccode_count] = new TFPP_CCODE();
            TFPP_CCODE.copy(ref ccode_list[ccode_count], info);

            ccode_count++;

            // Returns the new count, not a status.
            return ccode_count;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set_ccode_list(TFPP_CCODE[] list, int count)
        {
            int i;

            // A null list gives -1 and leaves this record as it was.
            if (list == null) return -1;

            // list must hold at least count entries; each entry is deep-copied into a new
            // TFPP_CCODE.
            this.ccode_count = count;
            if (count > 0)
            {
                ccode_list = new TFPP_CCODE[count];
                for (i = 0; i < count; i++)
                {
                    ccode_list[i] = new TFPP_CCODE();
                    TFPP_CCODE.copy(ref ccode_list[i], list[i]);
                }
            }

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        private void clear_list(ref TFPP_CCODE[] list)
        {
            if (ccode_count > 0)
            {
                // Reads the ccode_list field directly and clears each element, which releases its
                // native buffers.
                for (int i = 0; i < ccode_count; i++) ccode_list[i].clear();
            }
            ccode_count = 0; ccode_list = null;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int copy(TFPP_INFO src)
        {
            int i;

            // A null source gives -1 and changes nothing.
            if (src == null) return -1;

            this.state = src.state;
            this.fppid = src.fppid;
            this.mdln = src.mdln;
            this.softrev = src.softrev;

            // Unlike the static copy, this leaves name untouched and does not clear this object
            // first; the code array is replaced only when src has codes.
            this.ccode_count = src.ccode_count;
            if (src.ccode_count > 0)
            {
                ccode_list = new TFPP_CCODE[src.ccode_count];

                for (i = 0; i < src.ccode_count; i++)
                {
                    ccode_list[i] = new TFPP_CCODE();
                    TFPP_CCODE.copy(ref ccode_list[i], src.ccode_list[i]);
                }
            }

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public static int copy(ref TFPP_INFO dst, TFPP_INFO src)
        {
            int i;

            if (src == null) return -1;

            // A null dst gets a fresh object, which is why dst is passed by ref; an existing one
            // is cleared, freeing its buffers, before the fields are written.
            if (dst == null) dst = new TFPP_INFO();
            else dst.clear();

            dst.state = src.state;
            dst.fppid = src.fppid;
            // name takes the source's id, not src.name.
            dst.name = src.fppid;
            dst.mdln = src.mdln;
            dst.softrev = src.softrev;

            dst.ccode_count = src.ccode_count;
            if (src.ccode_count > 0)
            {
                dst.ccode_list = new TFPP_CCODE[src.ccode_count];

                for (i = 0; i < src.ccode_count; i++)
                {
                    dst.ccode_list[i] = new TFPP_CCODE();
                    // Each entry is a new TFPP_CCODE built by TFPP_CCODE.copy, so destination and
                    // source do not share entries.
                    TFPP_CCODE.copy(ref dst.ccode_list[i], src.ccode_list[i]);
                }
            }

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
    }
    #endregion // Class TFPP_INFO
    //
    #region Class TFPP_CCODE

    public class TFPP_CCODE : IDisposable
    {
        public int ccode_fmt;
        /// <summary>
        /// Counts elements of the format in ccode_fmt, not bytes; for ICODE_A text it is the
        /// string's byte length.
        /// </summary>
        public int ccode_size;
        /// <summary>
        /// Native buffer from DSH_Malloc; clear releases it with DSH_Malloc.FreeMemory.
        /// </summary>
        public IntPtr ccode;

        /// <summary>
        /// Number of valid entries in para_list, kept in step by add_para, set_para, copy and
        /// clear.
        /// </summary>
        public int para_count;
        public TFPP_PARA[] para_list;

        private bool disposed = false;
        //
        /// <summary>
        /// Destructor
        /// </summary>
        ~TFPP_CCODE()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void clear()
        {
            ccode_fmt = 0;
            ccode_size = 0;
            // IntPtr.Zero marks no buffer, so clear can be called repeatedly.
            if (ccode != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(ccode);
            }
            ccode = IntPtr.Zero;

            if (para_count > 0)
            {
                // Each parameter's clear frees its own native buffer.
                for (int i = 0; i < para_count; i++) para_list[i].clear();
            }
            para_count = 0; para_list = null;
        }
        //
        //-----------------------------------------------------------------------------
        // ccode 의 size 는 data 의 format size 를 적용함. text 데이터인 string 의
        // 경우 ascii code.
        //
        public int set_ccode(int fmt, int size, IntPtr c_code)
        {
            ccode_fmt = fmt;
            ccode_size = size;

            // Bytes requested are the format's element size times the element count: if that size
            // were 4 and size 3, 12 bytes would be requested.
            ccode = DSH_Malloc.AllocMem(HSMS_LIB.get_data_fmt_size(fmt) * ccode_size, 9010);

            // The result of CopyPtrToFormatData is passed straight back.
            return class_data_lib.CopyPtrToFormatData(ref ccode, c_code, ccode_fmt, size);
        }
        //
        //
        //-----------------------------------------------------------------------------
        //
        public int set_ccode(string c_code)
        {
            ccode_fmt = HSMS.ICODE_A;
            ccode_size = class_str.get_str_byte_length(c_code);
            // Text is stored as ICODE_A; memory comes from StrToTasmMem and is freed by clear like
            // any other ccode buffer.
            ccode = DSH_Malloc.StrToTasmMem(c_code, 1075);

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int add_para(string para)
        {
            TFPP_PARA info = new TFPP_PARA();
            // A temporary TFPP_PARA wraps the string so the shared add_para(TFPP_PARA) path builds
            // the list entry.
            info.set(para);

            add_para(info);

            // The temporary is cleared once add_para(TFPP_PARA) has built the list entry from it
            // through TFPP_PARA.copy.
            info.clear();

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int add_para(int fmt, int size, IntPtr paraval)
        {
            TFPP_PARA info = new TFPP_PARA();
            info.para_fmt = fmt;
            info.para_size = size;
            // PtrToFormatData fills the temporary from paraval; it is cleared after the list entry
            // is built from it.
            info.para = class_data_lib.PtrToFormatData(paraval, fmt, size, 5502);

            int result = add_para(info);

            info.clear();

            return result;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int add_para(TFPP_PARA para_info)
        {
            // Grows by exactly one element per call, as add_ccode does for codes.
            if (para_count == 0) para_list = new TFPP_PARA[1];
            else Array.Resize<TFPP_PARA>(ref para_list, para_count + 1);

            para_list[para_count] = new TFPP_PARA();
            // The entry is a new TFPP_PARA filled by TFPP_PARA.copy; the caller keeps its own
            // object.
            TFPP_PARA.copy(ref para_list[para_count], para_info);

            para_count++;

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set_para(TFPP_PARA[] p_list, int p_count)
        {
            int i;

            // p_list must hold at least p_count entries; zero or fewer leaves para_list null.
            para_count = p_count;
            if (p_count > 0)
            {
                para_list = new TFPP_PARA[p_count];
                for (i = 0; i < p_count; i++)
                {
                    para_list[i] = new TFPP_PARA();
                    TFPP_PARA.copy(ref para_list[i], p_list[i]);
                }
            }
            else
            {
                para_list = null;
            }

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public static int copy(ref TFPP_CCODE dst_info, TFPP_CCODE src_info)
        {
            int i;

            if (src_info == null) return -1;

            // dst_info is not cleared here; ccode is replaced only when the source has a nonzero
            // ccode_size, through set_ccode, which allocates a new buffer.
            if (dst_info == null) dst_info = new TFPP_CCODE();

            if (src_info.ccode_size > 0)
            {
                dst_info.set_ccode(src_info.ccode_fmt, src_info.ccode_size, src_info.ccode);
            }

            // para_list is rebuilt only when the source has parameters, each as a new TFPP_PARA.
            dst_info.para_count = src_info.para_count;
            if (src_info.para_count > 0)
            {
                dst_info.para_list = new TFPP_PARA[src_info.para_count];
                for (i = 0; i < src_info.para_count; i++)
                {
                    dst_info.para_list[i] = new TFPP_PARA();
                    TFPP_PARA.copy(ref dst_info.para_list[i], src_info.para_list[i]);
                }
            }

            return 0;
        }
        //
        //
        //-----------------------------------------------------------------------------
    }
    #endregion // Class TFPP_CCODE
    //
    #region Class TFPP_PARA

    public class TFPP_PARA : IDisposable
    {
        public int para_fmt;
        /// <summary>
        /// Counts elements of para_fmt, not bytes; for ICODE_A text it is the string's byte length.
        /// </summary>
        public int para_size;
        /// <summary>
        /// Native buffer from DSH_Malloc, released by clear with DSH_Malloc.FreeMemory.
        /// </summary>
        public IntPtr para;

        private bool disposed = false;

        ~TFPP_PARA()
        {
            Dispose();
        }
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
            para_fmt = 0;
            para_size = 0;
            if (para != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(para);
            }
            para = IntPtr.Zero;
        }
        //
        //-----------------------------------------------------------------------------
        /// <summary>
        /// para_size 만큼 memory 할당하여 para 에 copy
        /// </summary>
        /// <param name="fmt">input</param>
        /// <param name="para">input</param>
        /// <returns>fail : -1</returns>
        public int set(int fmt, int size, IntPtr para)
        {
            // Frees any buffer already held before a new one is allocated.
            clear();

            this.para_fmt = fmt;
            this.para_size = size;

            // Bytes requested are the element size of fmt times para_size.
            this.para = DSH_Malloc.AllocMem(HSMS_LIB.get_data_fmt_size(fmt) * para_size, 9011);

            // The result of CopyPtrToFormatData is passed back as the status.
            return class_data_lib.CopyPtrToFormatData(ref this.para, para, para_fmt, size);
        }
        //
        //-----------------------------------------------------------------------------
        //
        public int set(string para)
        {
            // Frees any previous buffer first, as the pointer overload does.
            clear();

            para_fmt = HSMS.ICODE_A;
            para_size = class_str.get_str_byte_length(para);
            // String data is stored as ICODE_A; clear frees this buffer like any other.
            this.para = DSH_Malloc.StrToTasmMem(para, 1076);

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
        public static int copy(ref TFPP_PARA dst_info, TFPP_PARA src_info)
        {
            // A null source gives -1 and leaves dst_info unchanged.
            if (src_info == null) return -1;

            // A null destination gets a fresh object, which is why it is passed by ref.
            if (dst_info == null) dst_info = new TFPP_PARA();
            dst_info.para_fmt = src_info.para_fmt;
            dst_info.para_size = src_info.para_size;

            // The destination's para is whatever PtrToFormatData returns for the source buffer,
            // format and size.
            dst_info.para = class_data_lib.PtrToFormatData(src_info.para, src_info.para_fmt, src_info.para_size, 5503);

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
    }
    //
    #endregion // Class TFPP_PARA
    //
    #region Class TMSG_MGR_INFO

    //-----------------------------------------------------------------------------
    //
    public class TMSG_MGR_INFO : IDisposable
    {
        public int attr;
        public int state;
        public int trid;

        public int end_status;
        /// <summary>
        /// Set and read by the code that sends and waits on messages.
        /// </summary>
        public int block_mode;                           // wait state
        //
        // message 를 보낼 때 호출되는 callback function pointer
        //
        public class_CALLBACK.callback_send callback;
        //
        // response message 를 받을 때 호출되는 callback function pointer
        //
        public class_CALLBACK.callback_send_rsp callback_rsp;

        //
        // response end 일 때 호출되는 callback function pointer
        //
        public class_CALLBACK.callback_rsp_end callback_rsp_end;

        /// <summary>
        /// Freed together with rmsg by clear through HSMS_LIB.free_DSHMSG.
        /// </summary>
        public DSHMSG smsg;         // send msg
        public IntPtr upara;
        public DSHMSG rmsg;
        public IntPtr u_rmsg;

        /// <summary>
        /// Event a sender can wait on for the reply.
        /// </summary>
        public ManualResetEvent mr_event;

        public IntPtr status_ptr;

        private bool disposed = false;
        //
        /// <summary>
        /// Constructor
        /// </summary>
        public TMSG_MGR_INFO()
        {
        }
        /// <summary>
        /// Destructor
        /// </summary>
        ~TMSG_MGR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                // Runs once; it frees both messages held by this object.
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        //
        //-----------------------------------------------------------------------------
        //
        public void clear()
        {
            HSMS_LIB.free_DSHMSG(ref smsg);
            HSMS_LIB.free_DSHMSG(ref rmsg);
        }
        //
        //-----------------------------------------------------------------------------
        //
        public static int copy(ref TMSG_MGR_INFO dst, TMSG_MGR_INFO src)
        {
            if (src == null) return -1;

            // Only the reference is assigned: dst and src are then the same object, so clearing or
            // disposing through either affects both.
            dst = src;

            return 0;
        }
        //
        //-----------------------------------------------------------------------------
        //
    }
    #endregion // Class TMSG_MGR_INFO
}
