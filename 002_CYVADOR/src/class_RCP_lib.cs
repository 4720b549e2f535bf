/*
 * Converts recipe entries between TRCP_INFO and SECS item streams and puts a restored entry back
 * into EngAPI.M_RCP. EncodeTRCP_INFO writes the recipe ID, the parameter pairs and the body.
 * DecodeTRCP_INFO reads the six-element record that class_restore_RCP takes from a backup file,
 * and restore_backup_data stores the decoded result. Every method returns 0 on success and -1 on
 * any failure.
 */
using System;

namespace CYVADOR
{
    public class class_RCP_lib
    {

        static int BUFF_SIZE = 512*8;
        public static int EncodeTRCP_INFO(ref DSHMSG smsg, TRCP_INFO info)
        {
            int rtn = 0;
            while (true)
            {
                // Results are ORed instead of checked one at a time, so every item is still
                // written after a failure. Any negative result sets the sign bit, so a single
                // failed put (for example 0 | -1 = -1) makes the whole encode return -1.
                rtn |= (HSMS.D_PutITEM_A(ref smsg, info.rcpid));
                rtn |= (HSMS.D_PutITEM_L(ref smsg, info.para_count));
                for (var i = 0; i < info.para_count; i++)
                {
                    rtn |= (HSMS.D_PutITEM_L(ref smsg, 2));
                    rtn |= (HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].attrid));
                    rtn |= (HSMS.D_PutItem(ref smsg, info.attr_list[i].format, info.attr_list[i].attrdata, info.attr_list[i].asize));
                }
                rtn |= (HSMS.D_PutITEM_A(ref smsg, info.rcpbody));
                break;
            }
            if (rtn < 0) return -1;
            return 0;
        }

        public static int DecodeTRCP_INFO(ref DSHMSG smsg, ref TRCP_INFO info)
        {
            int rtn = 0;
            // One 4096-byte scratch buffer (512 * 8) is reused for every attribute value. Each
            // failure breaks out to the single FreeMemory below, so the buffer is released on
            // every path.
            IntPtr buff_ptr = DSH_Malloc.AllocMem(BUFF_SIZE,7070);
            while (true)
            {
                // The record must be a six-element list: index, state, name, recipe ID, parameter
                // list and body.
                rtn = HSMS.D_GetITEM_LX(ref smsg, 6);
                if (rtn < 0) break;
                rtn = HSMS.D_GetItem(ref smsg, SECS_ELEMENT.U4, ref info.index, 1);
                if (rtn < 0) break;
                rtn = HSMS.D_GetItem(ref smsg, SECS_ELEMENT.U4, ref info.state, 1);
                if (rtn < 0) break;
                rtn |= (HSMS.D_GetITEM_A(ref smsg, ref info.name));
                rtn |= (HSMS.D_GetITEM_A(ref smsg, ref info.rcpid));
                if (rtn < 0) break;
                rtn = HSMS.D_GetITEM_L(ref smsg);
                if (rtn < 0) break;
                info.para_count = rtn;
                if (rtn > 0)
                {
                    info.attr_list = new TRCP_ATTR[rtn];
                    for (var i = 0; i < info.para_count; i++)
                    {
                        info.attr_list[i] = new TRCP_ATTR();
                        rtn = HSMS.D_GetITEM_L(ref smsg);
                        if (rtn != 2)
                        {
                        }
                        rtn = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].attrid);
                        if (rtn < 0) break;
                        // smsg.next gives the format of the value about to be read, so it is saved
                        // first. It is then used both to read the value into the scratch buffer
                        // and to copy it out; the item count returned becomes asize.
                        info.attr_list[i].format = smsg.next;
                        rtn = HSMS.D_GetItem(ref smsg, smsg.next, buff_ptr, BUFF_SIZE);
                        if (rtn < 0) break;
                        info.attr_list[i].asize = rtn;
                        if (class_data_lib.CopyPtrToFormatData(ref info.attr_list[i].attrdata, buff_ptr, info.attr_list[i].format, rtn) < 0)
                        {
                            rtn = -1;
                            break;
                        }
                    }
                }
                // A break inside the parameter loop leaves only that loop, so this check is what
                // carries the failure out of the whole decode.
                if (rtn < 0) break;
                rtn = HSMS.D_GetITEM_A(ref smsg, ref info.rcpbody);
                break;
            }
            DSH_Malloc.FreeMemory(buff_ptr);
            if (rtn < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Stores a decoded backup entry under its recipe ID. If an entry with that ID already
        /// exists it is cleared first. In both cases M_RCP.set then stores the backup object, and a
        /// negative result from set becomes -1.
        /// </summary>
        public static int restore_backup_data(TRCP_INFO info)
        {
            TRCP_INFO old_info = null;
            int rtn = 0;
            old_info = EngAPI.M_RCP.get_TRCP_INFO(info.rcpid);
            if (old_info != null)
            {
                old_info.clear();
                rtn = EngAPI.M_RCP.set(info.rcpid, info);
            }
            else
            {
                rtn = EngAPI.M_RCP.set(info.rcpid, info);
            }
            if (rtn < 0) return -1;
            return 0;
        }
    }
}
