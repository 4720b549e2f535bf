/*
 * Converts TCAR_INFO records to and from message items through the HSMS item calls, and writes a
 * restored record back through EngAPI.M_CAR. EncodeTCAR_INFO writes a nine-item list header and
 * nine scalar and text fields, then a list holding one five-item list per slot. DecodeTCAR_INFO
 * reads the same items in the same order, so the two methods must change together. Both return 0
 * on success and -1 when any item call reports a negative result.
 */
using System;

namespace CYVADOR
{
    public class class_CAR_lib
    {
        public static int EncodeTCAR_INFO(ref DSHMSG smsg, TCAR_INFO info)
        {
            int i;
            int rc;

            // Every put result is ORed into rc, so one negative return keeps rc negative through
            // all later ORs (0 | -1 | 0 = -1). The remaining items are still written after a
            // failure.
            rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 9);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.index, 1);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.capacity, 1);
            rc |= HSMS.D_PutITEM_A(ref smsg, info.usage);
            rc |= HSMS.D_PutITEM_A(ref smsg, info.carid);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.map_status, 1);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.id_status, 1);
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.acc_status, 1);
            rc |= HSMS.D_PutITEM_A(ref smsg, info.location);

            // The slot list header carries slot_count and the loop writes that many entries, so
            // slot_list must hold at least slot_count elements.
            rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, info.slot_count);
            for(i = 0; i < info.slot_count; i ++)
            {
                // Each slot becomes a five-item list: state as U4, slotid as U1, then mid, substid
                // and location as text.
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 5);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.slot_list[i].state, 1);
                rc |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.slot_list[i].slotid, 1);
                rc |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].mid);
                rc |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].substid);
                rc |= HSMS.D_PutITEM_A(ref smsg, info.slot_list[i].location);
            }
            if (rc < 0)
            {
                return -1;
            }
            else
            {
                return 0;
            }
        }

        public static int DecodeTCAR_INFO(ref DSHMSG smsg, ref TCAR_INFO info)
        {
            int i;
            int rc;

            // Clearing first stops values from an earlier use of info from surviving into fields
            // this decode does not reach.
            info.clear();

            // <L[9]
            rc = HSMS.D_GetITEM_LX(ref smsg, 9);
            // A negative result from the header read ends the decode before any field is read.
            if (rc < 0)
            {
                return -1;
            }

            // Fields are read in the order EncodeTCAR_INFO writes them, and the first negative
            // result ends the decode with -1.
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.index, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.capacity, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetITEM_A(ref smsg, ref info.usage);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetITEM_A(ref smsg, ref info.carid);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.map_status, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.id_status, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.acc_status, 1);
            if (rc < 0)
            {
                return -1;
            }
            rc = HSMS.D_GetITEM_A(ref smsg, ref info.location);
            if (rc < 0)
            {
                return -1;
            }

            // The non-negative result of this list read is used as the slot count, and slot_list
            // is sized to it. With 0, slot_list is not replaced.
            rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 1);
            if (rc < 0)
            {
                return -1;
            }
            else
            {
                info.slot_count = rc;
                if(rc > 0)
                {
                    info.slot_list = new TSLOT_INFO[rc];

                    for(i = 0; i < info.slot_count; i ++)
                    {
                        info.slot_list[i] = new TSLOT_INFO();

                        // >L[5]
                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 5);
                        // A failed slot read leaves the loop with rc negative, so the method
                        // returns -1. slot_count still holds the full count, and later slots stay
                        // as freshly constructed TSLOT_INFO objects.
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.slot_list[i].state, 1);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.slot_list[i].slotid, 1);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].mid);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].substid);
                        if (rc < 0)
                            break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.slot_list[i].location);
                        if (rc < 0)
                            break;
                    }
                }
            }

            if (rc < 0)
            {
                return -1;
            }
            else
            {
                return 0;
            }
        }

        public static int restore_backup_data(TCAR_INFO info)
        {
            int rc = 0;

            // An existing record with this carid is cleared before set receives info. Without one,
            // set is called directly with the same arguments, and in either case a negative result
            // from set becomes -1.
            TCAR_INFO cinfo = EngAPI.M_CAR.get_TCAR_INFO(info.carid);
            if (cinfo != null)
            {
                cinfo.clear();
                rc = EngAPI.M_CAR.set(info.carid, info);
            }
            else
            {
                rc = EngAPI.M_CAR.set(info.carid, info);
            }

            if(rc < 0)
            {
                return -1;
            }
            else
            {
                return 0;
            }
        }
    }
}
