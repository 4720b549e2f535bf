/*
 * Holds one CE record: an id, a name, an enabled flag and two parallel arrays of linked RP ids and
 * names whose length is rp_count. The id constructor fills the object by copying the record that
 * EngAPI.M_CE returns for that id. set_rp_link_list checks every id against EngAPI.M_RP before it
 * clears and re-adds the links. clear, delete_all_rp_link, add_rp_link and both copy methods all
 * reset or resize the two arrays together, so rp_count stays equal to their length.
 */
using System;

namespace CYVADOR
{
    public class TCE_INFO
    {
        public UInt32 ceid;         // CE ID
        public string name;         // Configuration Name
        public bool enabled;        // Disabled(False)/Enabled(True)
        public int rp_count;        // The number of linked ACPIDs
        public string[] rpname_list;        // name of linked ACP

        public UInt32[] rpid_list;          // ACPID of linked ACP (Reference Point ID)

        /// <summary>
        /// Copied only by the static copy overload; the instance copy and clear leave it unchanged.
        /// </summary>
        public int flag = 0;
        public TCE_INFO()
        {
        }

        public TCE_INFO(UInt32 id)
        {
            ceid = id;

            // When no stored record exists, the object keeps only ceid; rp_count stays 0 and both
            // arrays stay null.
            TCE_INFO info = EngAPI.M_CE.get_TCE_INFO(id);
            if (info == null)
                return;

            copy(info);

        }

        private bool disposed = false;
        /// <summary>
        /// Clears the record on the first call only; the disposed flag turns later calls into
        /// no-ops.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Empties the id, name and links; enabled and flag keep their values.
        /// </summary>
        public void clear()
        {
            ceid = 0;
            name = "";
            rp_count = 0;
            rpid_list = new UInt32[0];
            rpname_list = new string[0];
        }

        public void delete_all_rp_link()
        {
            rp_count = 0;
            rpname_list = new string[0];
            rpid_list = new UInt32[0];
        }

        /// <summary>
        /// Returns -1 at the first of the first count ids that EngAPI.M_RP does not know, and 0
        /// otherwise; count must not exceed rp_list.Length, and a count of 0 returns 0.
        /// </summary>
        public int check_rpid(int count, UInt32[] rp_list)
        {
            for (int i = 0; i < count; i++)
            {
                TRP_INFO info = EngAPI.M_RP.get_TRP_INFO(rp_list[i]);
                if (info == null)
                    return -1;

            }

            return 0;
        }

        /// <summary>
        /// Every id is checked before any link is removed, so a failure keeps the old links; for
        /// example, [5, 9] with 9 unknown returns -1 and leaves the list as it was.
        /// </summary>
        public int set_rp_link_list(int count, UInt32[] rp_list)
        {
            //먼저, 모든 rp를 지운다.
            if (check_rpid(count, rp_list) < 0)
                return -1;

            delete_all_rp_link();


            for (int i = 0; i < count; i++)
            {
                add_rp_link(rp_list[i]);
            }

            return 0;
        }


        /// <summary>
        /// Grows both lists; the new rpname_list entry is not filled here.
        /// </summary>
        public int add_rp_link(UInt32 rpid)
        {
            TRP_INFO rp_info = EngAPI.M_RP.get_TRP_INFO(rpid);
            if (rp_info == null)
                return -1;

            // With rp_count 2, both arrays become length 3 and the new id goes to index 2, so the
            // indices stay aligned.
            Array.Resize(ref rpid_list, rp_count + 1);
            Array.Resize(ref rpname_list, rp_count + 1);
            rpid_list[rp_count] = rpid;
            rp_count++;

            return 0;
        }

        /// <summary>
        /// Allocates new arrays of src_info.rp_count entries, so later resizing here does not
        /// change src_info; returns -1 for a null source.
        /// </summary>
        public int copy(TCE_INFO src_info)
        {
            if (src_info == null)
                return -1;

            ceid = src_info.ceid;
            name = src_info.name;
            enabled = src_info.enabled;

            rp_count = src_info.rp_count;
            rpid_list = new UInt32[src_info.rp_count];
            rpname_list = new string[src_info.rp_count];
            for (int i = 0; i < src_info.rp_count; i++)
            {
                rpid_list[i] = src_info.rpid_list[i];
                rpname_list[i] = src_info.rpname_list[i];
            }

            return 0;
        }
        /// <summary>
        /// Does the same as the instance copy and also copies flag; returns -1 if either side is
        /// null, and dst_info is never reassigned.
        /// </summary>
        public static int copy(ref TCE_INFO dst_info, TCE_INFO src_info)
        {
            if (dst_info == null || src_info == null)
                return -1;

            dst_info.ceid = src_info.ceid;
            dst_info.name = src_info.name;
            dst_info.enabled = src_info.enabled;
            dst_info.flag = src_info.flag;

            dst_info.rp_count = src_info.rp_count;
            dst_info.rpid_list = new UInt32[src_info.rp_count];
            dst_info.rpname_list = new string[src_info.rp_count];
            for (int i = 0; i < src_info.rp_count; i++)
            {
                dst_info.rpid_list[i] = src_info.rpid_list[i];
                dst_info.rpname_list[i] = src_info.rpname_list[i];
            }

            return 0;
        }
    }
}
