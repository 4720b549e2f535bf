/*
 * Converts a carrier record to and from an HSMS message body, and re-registers a carrier record
 * under its carrier id. Encoding appends the record's single-value fields, its text fields and a
 * nested list of per-slot entries to the message in a fixed order. Decoding reads the same order
 * back into a cleared record. Items are read by position and carry no names, so the field order in
 * the encoder and the decoder must stay identical. Both codecs return 0 on success and -1 when any
 * library result is negative.
 */
using System;
using static CYVADOR.EngAPI.M_CAR;

namespace CYVADOR
{
    public class class_CAR_lib
    {
        /// <summary>
        /// Appends the record to smsg, writing each slot as a five-element list of state, slot id,
        /// mid, substid and location. Every put result is ORed into result, so a negative value
        /// from any call keeps the sign bit set: for example, 0 | 3 gives 3, and 3 | -2 gives -1,
        /// which the final check maps to -1. Puts after a failure still run.
        /// </summary>
        public static int EncodeTCAR_INFO(ref DSHMSG smsg, TCAR_INFO info)
        {
            int result = 0;
            // LIST 9 0 L
            result = HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 9);
            // 1 index
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.index, 1);
            // 2 state
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.state, 1);
            // 3 capacity
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.capacity, 1);
            // 4 usage
            result |= HSMS.D_PutITEM_A(ref smsg, info.usage);
            // 5 carid
            result |= HSMS.D_PutITEM_A(ref smsg, info.carid);
            // 6 map_status
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.map_status, 1);
            // 7 id_status
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.id_status, 1);
            // 8 acc_status
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.acc_status, 1);
            // 9 location
            result |= HSMS.D_PutITEM_A(ref smsg, info.location);
            // 10  slot_count
            result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, info.slot_count);
            // slot_list must hold at least slot_count entries, because the loop indexes it
            // directly up to slot_count - 1.
            for (int i = 0; i < info.slot_count; i++)
            {
                result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 5);
                result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.slot_list[i].state, 1);
                result |= HSMS.D_PutItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_5, ref info.slot_list[i].slotid, 1);
                result |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].mid);
                result |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].substid);
                result |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].location);
            }

            if (result < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Clears info, then reads the items in the same order EncodeTCAR_INFO writes them. The
        /// while(true) runs once and serves only as a block that any failed read can break out of
        /// to reach the shared return.
        /// </summary>
        public static int DecodeTCAR_INFO(ref DSHMSG smsg, ref TCAR_INFO info)
        {
            int result = 0;

            info.clear();

            while (true)
            {
                result = HSMS.D_GetITEM_LX(ref smsg, 9);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.index, 1);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.state, 1);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.capacity, 1);
                if (result < 0) break;
                result = HSMS.D_GetITEM_A(ref smsg, ref info.usage);
                if (result < 0) break;
                result = HSMS.D_GetITEM_A(ref smsg, ref info.carid);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.map_status, 1);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.id_status, 1);
                if (result < 0) break;
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.acc_status, 1);
                if (result < 0) break;
                result = HSMS.D_GetITEM_A(ref smsg, ref info.location);
                if (result < 0) break;

                // For a list item the library returns its element count, and that count becomes
                // slot_count. A count of 0 skips the allocation, so slot_list stays as clear()
                // left it and the method returns 0.
                result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 1);
                if (result < 0) { result = -1; break; }

                info.slot_count = result;

                if (result > 0)
                {
                    info.slot_list = new TSLOT_INFO[result];
                    for (int i = 0; i < info.slot_count; i++)
                    {
                        info.slot_list[i] = new TSLOT_INFO();
                        result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_L, IntPtr.Zero, 5);
                        // A break here leaves only the slot loop; the outer break that follows
                        // then ends decoding, and the negative result becomes -1.
                        if (result < 0) break;

                        result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_1, ref info.slot_list[i].state, 1);
                        if (result < 0) break;
                        result = HSMS.D_GetItem(ref smsg, (int)class_define.DSH_ITEM_TYPE.ITEM_5, ref info.slot_list[i].slotid, 1);
                        if (result < 0) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].mid);
                        if (result < 0) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].substid);
                        if (result < 0) break;
                        result = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].location);
                        if (result < 0) break;
                    }
                }
                break;
            }

            if (result < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Looks up a stored carrier with the same carid. If one exists it is cleared before info
        /// is passed to set under that carid; otherwise info is passed to set directly. Any
        /// negative return from set becomes -1.
        /// </summary>
        public static int restore_backup_data(TCAR_INFO info)
        {
            int result = 0;
            TCAR_INFO t_info = get_TCAR_INFO(info.carid);

            if (t_info != null)
            {
                t_info.clear();
                result = set(info.carid, info);
            }
            else result = set(info.carid, info);

            if (result < 0) return -1;

            return 0;
        }
    }
}
