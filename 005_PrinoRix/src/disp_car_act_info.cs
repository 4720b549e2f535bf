/*
 * Writes a carrier action record to DshLog: its action, its carid, and one block per attribute.
 * Each attribute's attr_index chooses which of its fields is printed. Content maps and slot maps
 * expand into one line per entry.
 */
namespace PrinoRix
{
    using CYVADOR;

    class disp_car_act_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_class_CARdAction(TCACT_INFO info)
        {
            // k is reused as the entry index by both the content-map loop and the slot-map loop.
            int i, k;
            OutLog("----- TCACT_INFO Class Information -----");
            OutLog("    action    = " + info.action);
            OutLog("    carid     = " + info.carid);
            OutLog("    attr count= " + info.attr_count.ToString());

            // Bounded by attr_count, which expects attr_list to hold at least that many entries.
            for (i=0;i<info.attr_count;i++)
            {
                OutLog("      " + i.ToString() + ". attrid    = " + info.attr_list[i].attrid);
                // There is no default case, so an attribute whose index matches no case logs only
                // its attrid line.
                switch (info.attr_list[i].attr_index)
                {
                    case class_CACT_TAB.CA_ObjType:
                        OutLog("         objtype   = " + info.attr_list[i].objtype);
                        break;
                    case class_CACT_TAB.CA_ObjId:
                        OutLog("         objid     = " + info.attr_list[i].objid);
                        break;
                    case class_CACT_TAB.CA_Capacity:
                        OutLog("         capacity  = " + info.attr_list[i].capacity.ToString());
                        break;
                    case class_CACT_TAB.CA_CarrierAccessingStatus:
                        OutLog("         access_status = " + info.attr_list[i].car_access_status.ToString());
                        break;
                    case class_CACT_TAB.CA_CarrierIDStatus:
                        OutLog("         id_status = " + info.attr_list[i].id_status.ToString());
                        break;
                    // lotid_list and substid_list are read in parallel with the same k, so both
                    // must hold content_map.count entries.
                    case class_CACT_TAB.CA_ContentMap:
                        OutLog("         contentnmap ");
                        OutLog("           count  = " + info.attr_list[i].content_map.count.ToString());
                        for (k = 0; k < info.attr_list[i].content_map.count; k++)
                        {
                            OutLog("             " + k.ToString() + ". lotid   = " + info.attr_list[i].content_map.lotid_list[k]);
                            OutLog("                substid = " + info.attr_list[i].content_map.substid_list[k]);
                        }
                        break;
                    case class_CACT_TAB.CA_LocationID:
                        OutLog("         location  = " + info.attr_list[i].location);
                        break;
                    case class_CACT_TAB.CA_SlotMap:
                        OutLog("         slotmap ");
                        OutLog("           count   = " + info.attr_list[i].slot_map.count.ToString());
                        // Prints one slot id per line, up to slot_map.count.
                        for (k = 0; k < info.attr_list[i].slot_map.count; k++)
                        {
                            OutLog("             " + k.ToString() + ". slotid   =" + info.attr_list[i].slot_map.slot_list[k].ToString());
                        }
                        break;
                    case class_CACT_TAB.CA_SlotMapStatus:
                        OutLog("         map_status= " + info.attr_list[i].map_status.ToString());
                        break;
                    case class_CACT_TAB.CA_SubStrateCount:
                        OutLog("         subst count= " + info.attr_list[i].subst_count.ToString());
                        break;
                    case class_CACT_TAB.CA_Usage:
                        OutLog("         usage     = " + info.attr_list[i].usage);
                        break;
                }
            }
            OutLog("");
        }
    }
}
