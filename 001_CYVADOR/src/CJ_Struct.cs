/*
 * Holds one job record: its id, index, state, object spec and type strings with their flags, and a
 * growing array of TOBJ_ATTR_INFO attributes whose valid length is attr_count. The constructor
 * that takes an id fills the record from EngAPI.M_CJ.get_TCJ_INFO. Both copy methods rebuild the
 * attribute array one element at a time, so the target ends up with its own TOBJ_ATTR_INFO
 * objects. clear empties the attributes and resets the fields, and Dispose runs it at most once,
 * whether it is called directly or from the finalizer.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// TCJ_INFO
    /// </summary>
    /**
     * @class CYVADOR::TCJ_INFO
     * @ingroup CIM
     * @brief 加工ジョブの情報を持つクラス
     * @attention 
     *  - TCJ_INFOは加工ジョブ固有の情報を持つクラスです。
     *  .
     */
    public class TCJ_INFO : IDisposable
    {
        public string name;
        public string cjid;
        public int index;
        public int state;
        public int objspec_flag;
        public string objspec;
        public int objtype_flag;
        public string objtype;
        /// <summary>
        /// attr_count, not attr_list.Length, is the number of valid entries, and every loop here
        /// stops at it.
        /// </summary>
        public int attr_count;
        public TOBJ_ATTR_INFO[] attr_list;

        bool disposed;

        public TCJ_INFO()
        {
        }

        public TCJ_INFO(string cjid)
        {
            this.cjid = cjid;
            // If the lookup returns null, only cjid is set and every other field keeps its default
            // value.
            TCJ_INFO info = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (info == null)
            {
                return;
            }

            this.copy(info);

            return;
        }

        ~TCJ_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// 属性クリア
        /// </summary>
        public void clear()
        {
            // The fields are reset only inside this branch, so a record with zero attributes keeps
            // its other values.
            if (attr_count > 0)
            {
                for (int i = 0; i < attr_count; i++)
                {
                    if (attr_list[i] != null)
                    {
                        attr_list[i].clear();
                    }
                }
                attr_list = null;

                index = 0;
                state = 0;
                objspec_flag = 0;
                objspec = "";
                objtype_flag = 0;
                objtype = "";

                this.cjid = "";

                attr_count = 0;
            }
        }


        public void init_set(string cjid, string objspec, string objtype)
        {
            this.cjid = cjid;
            this.objspec = objspec;
            this.objtype = objtype;
        }

        /// <summary>
        /// 属性要素の追加
        /// </summary>
        /// <param name="info">追加要素</param>
        /// <returns>要素数</returns>
        public int add_attr(TOBJ_ATTR_INFO info)
        {
            if (info == null) return (-1);

            if (attr_count == 0) attr_list = new TOBJ_ATTR_INFO[0];

            // Grows the array by exactly one slot per call. With attr_count 2 the array becomes
            // length 3, slot 2 gets a new TOBJ_ATTR_INFO filled by TOBJ_ATTR_INFO.copy, attr_count
            // becomes 3, and 3 is returned. The info object passed in is not stored itself.
            Array.Resize(ref attr_list, attr_count + 1);
            attr_list[attr_count] = new TOBJ_ATTR_INFO();

            TOBJ_ATTR_INFO.copy(ref attr_list[attr_count], info);
            attr_count++;

            return (attr_count);
        }

        public int copy(TCJ_INFO src_info)
        {
            int ret = 0;

            if (src_info == null) return (-1);

            index = src_info.index;
            state = src_info.state;
            objspec_flag = src_info.objspec_flag;
            objspec = src_info.objspec;
            objtype_flag = src_info.objtype_flag;
            objtype = src_info.objtype;
            cjid = src_info.cjid;

            // When the source has no attributes, attr_count becomes 0 but attr_list is left as it
            // was.
            attr_count = src_info.attr_count;

            if (src_info.attr_count > 0)
            {
                attr_list = new TOBJ_ATTR_INFO[src_info.attr_count];
                for (int i = 0; i < src_info.attr_count; i++)
                {
                    attr_list[i] = new TOBJ_ATTR_INFO();
                    // ret ends up holding the result of the last element's copy, and earlier
                    // results are overwritten; it stays 0 when there are no attributes.
                    ret = TOBJ_ATTR_INFO.copy(ref attr_list[i], src_info.attr_list[i]);
                }
            }

            return ret;
        }

        /// <summary>
        /// Performs the same copy as the instance method, writing into dst_info. Only src_info is
        /// checked for null, so dst_info must already refer to an object.
        /// </summary>
        public static int copy(ref TCJ_INFO dst_info, TCJ_INFO src_info)
        {
            int ret = 0;

            if (src_info == null) return (-1);

            dst_info.index = src_info.index;
            dst_info.state = src_info.state;
            dst_info.objspec_flag = src_info.objspec_flag;
            dst_info.objspec = src_info.objspec;
            dst_info.objtype_flag = src_info.objtype_flag;
            dst_info.objtype = src_info.objtype;
            dst_info.cjid = src_info.cjid;

            dst_info.attr_count = src_info.attr_count;

            if (src_info.attr_count > 0)
            {
                dst_info.attr_list = new TOBJ_ATTR_INFO[src_info.attr_count];
                for (int i = 0; i < src_info.attr_count; i++)
                {
                    dst_info.attr_list[i] = new TOBJ_ATTR_INFO();
                    ret = TOBJ_ATTR_INFO.copy(ref dst_info.attr_list[i], src_info.attr_list[i]);
                }
            }

            return ret;
        }
    }
}
