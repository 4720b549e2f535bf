/*
 * Holds recipe records together with the id lists and verification results that travel with them.
 * TPP_INFO pairs an id with a body and keeps asize, the body's byte length, in step through set
 * and set_ppbody. Its id constructor and its copy methods fill an instance from the shared
 * EngAPI.M_PP store or from another instance. TPPID_LIST and TPP_PVS_LIST grow or rebuild arrays
 * whose count fields must match the number of entries in use, and their copy methods build new
 * arrays for the destination. Dispose on each type runs clear only once, guarded by its disposed
 * flag.
 */
using System;

namespace CYVADOR
{
    #region TPP_INFO
    public class TPP_INFO :IDisposable
    {
        // 属性
        public int flag;
        public string name;
        public string ppid;
        public string ppbody;
        public int state;    // 配方状态
        public int format;
        /// <summary>
        /// Byte length of ppbody as measured by class_str.get_str_byte_length; set_ppbody
        /// recomputes it and sets it to 0 for a null body.
        /// </summary>
        public int asize;

        /// <summary>
        /// The default constructor sets the body format to the HSMS ASCII item code; copy carries
        /// format across from the source.
        /// </summary>
        public TPP_INFO() { format = HSMS.ICODE_A; }
        public TPP_INFO(string id)
        {
            // Looks the id up in the shared EngAPI.M_PP store. When nothing is found the instance
            // keeps its field defaults, so format is 0 rather than ICODE_A on this path, because
            // this constructor does not run the default one.
            TPP_INFO pp_info = EngAPI.M_PP.get_TPP_INFO(id);
            if (pp_info == null) return;
            copy(pp_info);
        }

        private bool disposed = false;   // 避免重复释放，冗余操作

        public void Dispose()
        {
            if (!disposed)
            {
                clear();   // 释放托管资源
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public void clear()
        {
            ppid = null; ppbody = null;
        }

        public int set(string id, string body)
        {
            // Rejects a null id or an empty body with -1. A null body passes this check, and
            // set_ppbody then stores it as an empty string with asize 0.
            if (id == null || body == "") return -1;
            ppid = id; set_ppbody(body);
            return 0;
        }
        public void get(ref string id, ref string body)
        {
            id = ppid; body = ppbody;
        }
        public void set_ppbody(string body)
        {
            ppbody = body;
            // A null body is normalised so that readers see an empty string instead of null; for
            // example, set_ppbody(null) leaves ppbody as "" and asize as 0.
            if (body == null)
            {
                ppbody = ""; asize = 0;
            }
            else asize = class_str.get_str_byte_length(body);
        }
        public void get_ppbody(ref string body)
        {
            body = ppbody;
        }

        // 把info的内容 复制到自己类成员
        public int copy(TPP_INFO src_info)
        {
            // Copies only ppid, ppbody, format and asize, so flag, name and state keep their
            // current values. Returns -1 without changing anything when the source is null.
            if (src_info == null) return -1;
            ppid = src_info.ppid;
            ppbody = src_info.ppbody;
            format = src_info.format;
            asize = src_info.asize;
            return 0;
        }

        /// <summary>
        /// Static form of copy that creates the destination when the ref is null. It copies the
        /// same four fields as the instance copy.
        /// </summary>
        public static int copy(ref TPP_INFO dst_info, TPP_INFO src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPP_INFO();
            dst_info.ppid = src_info.ppid;
            dst_info.ppbody = src_info.ppbody;
            dst_info.format = src_info.format;
            dst_info.asize = src_info.asize;
            return 0;
        }
    }
    #endregion

    #region TPPID_LIST
    /// <summary>
    /// Pairs a recipe id with the body length passed to set; clear resets both so that the instance
    /// can be reused.
    /// </summary>
    public class TPPINQ_INFO : IDisposable
    {
        public string ppid;
        public uint length;   // sizeof(PPbody) 配方体的长度

        private bool disposed = false;   // 避免重复释放，冗余操作
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            ppid = null;
            length = 0;
        }
        public void set(string ppid, uint len)
        {
            this.ppid = ppid;
            this.length = len;            
        }
    }
    // 配方ID清单 _LIST
    public class TPPID_LIST : IDisposable
    {
        public int count;    // 数量
        public string[] ppid_list;   // 链表数组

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
            count = 0; ppid_list = null;
        }

        /// <summary>
        /// Grows the array by exactly one slot per call, so after add the array length equals
        /// count. Duplicate ids are kept.
        /// </summary>
        public void add(string ppid)
        {
            if (ppid_list == null) ppid_list = new string[0];
            Array.Resize(ref ppid_list, count + 1);
            ppid_list[count++] = ppid;
        }
        /// <summary>
        /// Unlike the other static copies, this one does not create dst_info, so the caller must
        /// pass an existing list. When the source count is 0, only count is set to 0 and the
        /// destination array is left as it was.
        /// </summary>
        public static int copy(ref TPPID_LIST dst_info, TPPID_LIST src_info)
        {
            int rc = 0;   // 返回值
            if (src_info == null) return -1;
            dst_info.count = src_info.count;
            if (src_info.count > 0)
            {
                dst_info.ppid_list = new string[src_info.count];
                for (int i = 0; i < src_info.count; i++)
                    dst_info.ppid_list[i] = src_info.ppid_list[i];
            }
            return rc;
        }
    }
    #endregion


    #region TPP_PVS

    // Process program send Verify Result (process-program transmission validation)
    public class TPP_PVS_INFO : IDisposable
    {
        public int ackc7a;
        public int seqnum;    // sequence number of the recipe in the recipe management list that failed the transmission validation
        public string errw7;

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
            ackc7a = 0; seqnum = 0; errw7 = null;
        }
        public void set(int ack,int seq,string err)
        {
            ackc7a = ack; seqnum = seq; errw7 = err;
        }

        public static int copy(ref TPP_PVS_INFO dst_info, TPP_PVS_INFO src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPP_PVS_INFO();
            dst_info.ackc7a = src_info.ackc7a;
            dst_info.seqnum = src_info.seqnum;
            dst_info.errw7 = src_info.errw7;
            
            return 0;
        }


    }
    /// <summary>
    /// Groups the verification errors reported for one recipe id; err_count says how many entries
    /// of err_list are in use.
    /// </summary>
    public class TPP_PVS_LIST : IDisposable
    {
        public string ppid;
        public int err_count;    // 错误数量
        public TPP_PVS_INFO[] err_list;   // 链表数组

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
            ppid = null;
            // Clears each entry before dropping the array, which relies on err_list holding
            // err_count non-null entries.
            if (err_count > 0)
            {
                for (int i = 0; i < err_count; i++)
                    err_list[i].clear();
            }
            err_count = 0; err_list = null;
        }

        public int set(string id, int e_count, TPP_PVS_INFO[] e_list)
        {
            int rc = 0;
            ppid = id; err_count = e_count;
            if (e_count > 0)
            {
                err_list = new TPP_PVS_INFO[e_count];
                for (int i = 0; i < e_count; i++)
                {
                    err_list[i] = new TPP_PVS_INFO();
                    rc = TPP_PVS_INFO.copy(ref err_list[i], e_list[i]);
                    // A null entry in e_list makes TPP_PVS_INFO.copy return -1. The loop then
                    // stops and err_count is cut to the number of entries copied so far: for
                    // example, e_count 3 with e_list[1] null leaves err_count at 1 and returns -1.
                    if (rc < 0) { err_count = i; break; }
                }
            }
            return rc;
        }
        /// <summary>
        /// Creates the destination when it is null and gives it fresh TPP_PVS_INFO objects, so
        /// editing the copy never touches the source entries.
        /// </summary>
        public static int copy(ref TPP_PVS_LIST dst_info, TPP_PVS_LIST src_info)
        {
            if (src_info == null) return -1;
            if (dst_info == null) dst_info = new TPP_PVS_LIST();
            dst_info.ppid = src_info.ppid;
            dst_info.err_count = src_info.err_count;
            if (src_info.err_count > 0) dst_info.err_list = new TPP_PVS_INFO[src_info.err_count];
            for (int i = 0; i < src_info.err_count; i++)
            {
                dst_info.err_list[i] = new TPP_PVS_INFO();
                TPP_PVS_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
            }
            return 0;
        }


    }

    #endregion


}
