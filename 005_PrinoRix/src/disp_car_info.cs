/*
 * Writes carrier data to DshLog. disp_TCAR_INFO prints the carrier fields followed by its slots,
 * and disp_car_slot prints only the slots. Both hand each slot to disp_slot_info along with its
 * index.
 */
namespace PrinoRix
{
    using CYVADOR;

    class disp_car_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_TCAR_INFO(ref TCAR_INFO info)
        {
            int i;

            OutLog("----- TCAR_INFO Class information -----");
            OutLog("    carid      = " + info.carid);
            OutLog("    capacity   = " + info.capacity.ToString());
            OutLog("    usage      = " + info.usage);
            OutLog("    location   = " + info.location);
            OutLog("    map status = " + info.map_status.ToString());
            OutLog("    acc status = " + info.acc_status.ToString());
            OutLog("    Id  status = " + info.id_status.ToString());
            OutLog("    slot count = " + info.slot_count.ToString());
            // When slot_count is zero or negative, no slot lines are written.
            if (0 < info.slot_count)
            {
                for (i = 0; i < info.slot_count; i++)
                {
                    // Passes the array element itself by reference rather than a local copy.
                    disp_slot_info(i, ref info.slot_list[i]);
                }
            }
            OutLog("");
        }

        public static void disp_car_slot(ref TCAR_INFO info)
        {
            int i;
            OutLog("----- class_CAR.slot_list Information -----");
            OutLog("    slot count = " + info.slot_count.ToString());
            if (0 < info.slot_count)
            {
                for (i = 0; i < info.slot_count; i++)
                {
                    // Prints each slot in the same form as disp_TCAR_INFO does.
                    disp_slot_info(i, ref info.slot_list[i]);
                }
            }
            OutLog("");
        }

        public static void disp_slot_info(int i, ref TSLOT_INFO info)
        {
            // PadLeft(2) lines up indexes below 100, so 3 prints as " 3" and 12 as "12".
            OutLog("     " + i.ToString().PadLeft(2) + ". slotid     = " + info.slotid.ToString());
            OutLog("        mid         = " + info.mid);
            OutLog("        substid     = " + info.substid);
            OutLog("        location    = " + info.location);
        }
    }
}
