/*
 * Converts a substrate record to and from an HSMS message body, and re-registers a substrate
 * record under its substrate id. The message form is an 18-element list: seventeen fixed fields
 * followed by a list of location-history entries, each a three-element list of location, time in
 * and time out. Encoding and decoding walk the fields in the same order, and each stops at the
 * first negative library result. Both return 0 on success and -1 on failure, and decoding also
 * clears the record on failure.
 */
using System;
using static CYVADOR.EngAPI.M_SUBST;

namespace CYVADOR
{
    public class class_SUBST_lib
    {
        /// <summary>
        /// Reads the outer list header first and rejects any element count other than 18, so a
        /// message with a field added or missing fails before any field is read. The inner
        /// while(true) runs once and exists so that each failed read can break to the shared exit.
        /// </summary>
        public static int DecodeSubst(ref DSHMSG smsg, ref TSUBST_INFO pinfo)
        {
	        int result;

	        pinfo.clear();

	        result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 1 );
	        if( result != 18 ) { result = -1; }
	        else
            {
		        while(true)
                {
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.index, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.state, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.substid);
                    // Unlike the other reads, a zero return for substid also stops decoding.
                    // Because 0 is not negative, the method then returns 0, with the fields after
                    // substid left as clear() set them.
                    if (result <= 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.acquired_id);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.lotid);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.location);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.source);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.destination);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.batch_location);
                    if (result < 0) break;
                    result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.pos_in_batch);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.id_status, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.material_status, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.subst_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.proc_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.loc_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.usage, 1);
                    if (result < 0) break;
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.type, 1);
                    if (result < 0) break;
                    // The history list's element count becomes both hist_count and the length of
                    // hist_list, so a count of 0 produces an empty array.
                    result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 1);
                    if (result < 0) break;

                    int hcount = result;
                    pinfo.hist_count = result;

                    pinfo.hist_list = new TSUBST_LOC_HIST[hcount];

                    for (int i = 0; i < hcount; i++)
                    {
                        pinfo.hist_list[i] = new TSUBST_LOC_HIST();
                        result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 1);
                        // Each history entry must be a three-element list. A non-negative count
                        // other than 3 ends the loop without failing, and the entries after it are
                        // never filled.
                        if (result != 3) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[i].location);
                        if (result < 0) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[i].time_in);
                        if (result < 0) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[i].time_out);
                        if (result < 0) break;
                    }

                    break;
		        }
	        }

	        // Clearing again on failure discards any fields that were filled before the failing
	        // read.
	        if( result < 0 ) { pinfo.clear(); return -1; }

	        return 0;
        }

        /// <summary>
        /// Writes the 18-element list header, then the fields in the same order DecodeSubst reads
        /// them. hist_count sets both the history list header and how many hist_list entries are
        /// written, so hist_list must hold at least that many entries.
        /// </summary>
        public static int EncodeSubst(ref DSHMSG smsg, TSUBST_INFO pinfo)
        {
	        int result;

	        result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 18);
	        if( result < 0 ) { result = -1; }
            else
            {
		        while(true)
                {
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.index, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.state, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.substid);
                    // As in decoding, a zero return for substid stops encoding early, yet the
                    // method still returns 0.
                    if (result <= 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.acquired_id);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.lotid);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.location);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.source);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.destination);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.batch_location);
                    if (result < 0) break;
                    result = HSMS.D_PutITEM_A(ref smsg, pinfo.pos_in_batch);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.id_status, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.material_status, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.subst_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.proc_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.loc_state, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.usage, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref pinfo.type, 1);
                    if (result < 0) break;
                    result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, pinfo.hist_count);
                    if (result < 0) break;

                    for (int i = 0; i < pinfo.hist_count; i++)
                    {
                        result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 3);
                        // Putting a three-element list header is expected to return 3 here; any
                        // other non-negative value ends the history loop without failing the
                        // encode.
                        if (result != 3) break;
                        result = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[i].location);
                        if (result < 0) break;
                        result = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[i].time_in);
                        if (result < 0) break;
                        result = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[i].time_out);
                        if (result < 0) break;
                    }

                    break;
		        }
	        }

	        if( result < 0 ) return -1;
	        return 0;
        }

        /// <summary>
        /// Follows the same pattern as the carrier version. An existing substrate with this substid
        /// is cleared first, then info is passed to set under substid, and a negative result from
        /// set becomes -1.
        /// </summary>
        public static int restore_backup_data(TSUBST_INFO info)
        {
            int result = 0;
            TSUBST_INFO t_info = get_TSUBST_INFO(info.substid);

            if (t_info != null)
            {
                t_info.clear();
                result = set(info.substid, info);
            }
            else result = set(info.substid, info);

            if (result < 0) return -1;

            return 0;
        }
    }
}
