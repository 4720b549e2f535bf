/*
 * Handles stream 1 functions 11 and 12, where F11 requests status variable ids and F12 answers
 * with the name and units of each id. Request decoding is done by class_V_LIB.Deocde_SVID_LIST,
 * the same routine class_S1F3 uses. When the request holds no ids, EncodeS1F12 fills the list from
 * the EngAPI.M_SV table, taking at most 2048 ids.
 */
namespace CYVADOR
{
    public class class_S1F11
    {
        static int BUFF_SIZE = 16384;
        static int ID_LIST_SIZE = 2048;
        public static int DecodeS1F11(ref DSHMSG smsg , ref TVID_LIST sv_list)
        {
            int ret = 0;
            ret = class_V_LIB.Deocde_SVID_LIST(ref smsg, ref sv_list);
            return ret;
            
        }

        /// <summary>
        /// Writes L[n]{L[3]{svid, ASCII name, ASCII units}}. An id that EngAPI.M_SV.get_TV_INFO
        /// cannot resolve aborts the whole message with -1 and frees the buffer.
        /// </summary>
        public static int EncodeS1F12(ref DSHMSG smsg, TVID_LIST list)
        {
            // An empty request is read as a request for every id. The list's own id_list and count
            // are overwritten with the table contents.
            if (list.count == 0)
            {
                list.id_list = new uint[ID_LIST_SIZE];
                list.count = EngAPI.M_SV.get_id_list(list.id_list, ID_LIST_SIZE);
            }

            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 12, 0, BUFF_SIZE);
            int rc = 0; 
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (rc < 0) break;
                for (int loop = 0; loop < list.count; loop++)
                {                   
                    rc = HSMS.D_PutITEM_L(ref smsg, 3);
                    uint ctl_id = list.id_list[loop];
                    TV_INFO tv = EngAPI.M_SV.get_TV_INFO(ctl_id);
                    if (tv == null)
                    {
                        rc = -1;
                        break;
                    }
                    // The id is written in the format HSMS_LIB.get_SVID_format returns, not the
                    // VID format used in the F11 request.
                    rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_SVID_format(), ref tv.vid, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, tv.name);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, tv.units);
                    if (rc < 0) break;
                }
                break;
            }

            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Writes L[n] followed by the ids in the VID format. A count of 0 gives L[0], which
        /// EncodeS1F12 answers with every id.
        /// </summary>
        public static int EncodeS1F11(ref DSHMSG smsg , TVID_LIST sv_list)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 11, 1, BUFF_SIZE);

            int rc = HSMS.D_PutITEM_L(ref smsg, sv_list.count);
            for (int loop = 0; loop < sv_list.count; loop++)
            {
                rc = HSMS.D_PutItem_U4(ref smsg, HSMS_LIB.get_VID_format(), ref sv_list.id_list[loop], 1);
                if (rc < 0) break;
            }

            if (rc < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;

        }
        /// <summary>
        /// Each entry must be exactly L[3]. Any other length turns into -1 and clears the list,
        /// which must not be null.
        /// </summary>
        public static int DecodeS1F12(ref DSHMSG smsg , ref TSV_NAME_LIST list)
        {
            int rc = 0;
            list.clear();
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_L(ref smsg);
                // An empty reply (rc 0) leaves the loop with success and an empty list.
                if (rc <= 0) break;
                list.count = rc;
                list.name_list = new TSV_NAME[rc];
                for (int loop = 0; loop < list.count; loop++)
                {                   
                    list.name_list[loop] = new TSV_NAME();
                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc != 3)
                    {
                        rc = -1;
                        break;
                    }
					
                    rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.name_list[loop].svid, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[loop].name);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[loop].units);
                    if (rc < 0) break;
                }
                break;
            }

            if (rc < 0)
            {
                list.clear();
                return -1;
            }
            else
            {
                return 0;
            }
        }
    } // class class_S1F11
}
