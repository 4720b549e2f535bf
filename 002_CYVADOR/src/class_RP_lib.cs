/*
 * Converts TRP_INFO entries to and from a SECS list holding an ID, a name and a list of name/ID
 * pairs, and merges a decoded backup entry into EngAPI.M_RP. Both converters stop at the first
 * item that fails and return -1; otherwise they return 0.
 */
using System;

namespace CYVADOR
{
    public class class_RP_lib
    {
        public static int EncodeTRP_INFO(ref DSHMSG smsg, TRP_INFO info)
        {
            int rtn = 0;
            while (true)
            {
                // Layout: L,3 <U4 rpid> <A name> L,n of L,2 <A vname> <U4 vid>. With v_count 2, n
                // is 2 and two name/ID pairs follow.
                rtn = HSMS.D_PutITEM_L(ref smsg, 3);
                if (rtn < 0) break;
                rtn = HSMS.D_PutItem(ref smsg, SECS_ELEMENT.U4, ref info.rpid, 1);
                if (rtn < 0) break;
                rtn = HSMS.D_PutITEM_A(ref smsg, info.name);
                if (rtn < 0) break;
                rtn = HSMS.D_PutITEM_L(ref smsg, info.v_count);
                if (rtn < 0) break;
                for (int i = 0; i < info.v_count; i++)
                {
                    rtn = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rtn < 0) break;
                    rtn = HSMS.D_PutITEM_A(ref smsg, info.vname_list[i]);
                    if (rtn < 0) break;
                    rtn = HSMS.D_PutItem(ref smsg, SECS_ELEMENT.U4, ref info.vid_list[i], 1);
                    // A break here leaves only the for loop; the outer break and the sign check
                    // below then turn the failure into -1.
                    if (rtn < 0) break;
                }
                break;
            }
            if (rtn < 0) return -1;
            return 0;
        }

        public static int DecodeTRP_INFO(ref DSHMSG smsg, ref TRP_INFO info)
        {
            int rtn = 0;
            while (true)
            {
                rtn = HSMS.D_GetITEM_L(ref smsg);
                // Any element count other than exactly three, including a negative read error, is
                // reported as -1.
                if (rtn != 3)
                {
                    rtn = -1;
                    break;
                }
                rtn = HSMS.D_GetItem(ref smsg, SECS_ELEMENT.U4, ref info.rpid, 1);
                if (rtn < 0) break;
                rtn = HSMS.D_GetITEM_A(ref smsg, ref info.name);
                if (rtn < 0) break;
                rtn = HSMS.D_GetITEM_L(ref smsg);
                if (rtn < 0) break;
                info.v_count = rtn;
                // Both arrays are sized to the pair count, so a count of zero gives empty,
                // non-null arrays.
                info.vname_list = new string[info.v_count];
                info.vid_list = new uint[info.v_count];
                if (rtn > 0)
                {
                    for (int i = 0; i < info.v_count; i++)
                    {
                        rtn = HSMS.D_GetITEM_LX(ref smsg,2);
                        if (rtn < 0) break;
                        rtn = HSMS.D_GetITEM_A(ref smsg, ref info.vname_list[i]);
                        if (rtn < 0) break;
                        rtn = HSMS.D_GetItem(ref smsg, SECS_ELEMENT.U4, ref info.vid_list[i], 1);
                        if (rtn < 0) break;
                    }
                }
                break;
            }
            if (rtn < 0) return -1;
            return 0;
        }

        public static int restore_backup_data(TRP_INFO info)
        {
            TRP_INFO old_info = null;
            int rtn = 0;
            old_info = EngAPI.M_RP.get_TRP_INFO(info.rpid);
            // For an existing entry, only its variable lists are replaced. They get fresh arrays
            // holding copies of the backup's names and IDs, while the stored object and its name
            // stay as they are and set is not called.
            if (old_info != null)
            {
                int vcount = old_info.v_count = info.v_count;
                old_info.vname_list = new string[vcount];
                old_info.vid_list = new UInt32[vcount];

                for (int i = 0; i < vcount; i++)
                {
                    old_info.vname_list[i] = info.vname_list[i];
                    old_info.vid_list[i] = info.vid_list[i];
                }
            }
            else
            {
                // An ID not yet present is added by storing the backup object itself.
                rtn = EngAPI.M_RP.set(info.rpid, info);
                if (rtn < 0)
                    return -1;
            }
            return 0;
        }
    }
}
