/*
 * Converts S3F17 messages and their S3F18 replies between the wire item stream and TCACT_INFO /
 * TCACT_ERR_INFO objects. Decoders reset the item cursor with D_InitItemGet and pull items in
 * exact message order, stopping at the first negative library result. Encoders start a message
 * with setup_DSHMSG and push items in the same order. Each attribute is a two-item list of an id
 * and a value whose format is picked from the id's class_CACT_TAB index. The content and slot maps
 * are nested lists handled by helper methods, and every method returns 0 on success or -1 on
 * failure.
 */
namespace CYVADOR
{
    public class class_S3F17
    {
        /// <summary>
        /// Buffer size passed to setup_DSHMSG for the messages built in this class.
        /// </summary>
        private static int BUFF_SIZE = 0x2000;
        /// <summary>
        /// Receives the data id decoded by DecodeS3F17. Because it is static, it holds the id from
        /// the last decoded message; the value is not copied into info. EncodeS3F17 uses its own
        /// local dataid instead.
        /// </summary>
        private static uint dataid = 0;

        /// <summary>
        /// Reads the five-item body in order: data id, action, carrier id, port and attribute list.
        /// A null info is replaced with a new object and an existing one is cleared, so earlier
        /// contents never leak into the result. Unknown action or attribute ids count as failures.
        /// An empty attribute list ends decoding successfully with attr_count 0 and no attr_list
        /// allocated.
        /// </summary>
        public static int DecodeS3F17(ref DSHMSG smsg, ref TCACT_INFO info)
        {
            if (info == null)
            {
                info = new TCACT_INFO();
            }
            else
            {
                info.clear();
            }
            HSMS.D_InitItemGet(ref smsg);
            int ret;
            // This loop body runs once. Each break leaves it with ret holding either the failing
            // result or the last successful one.
            while (true)
            {
                // Reads the outer list header, passing 5 as the expected item count. A negative
                // result aborts decoding.
                ret = HSMS.D_GetITEM_LX(ref smsg, 5);
                if (ret < 0)
                {
                    break;
                }
                int i = 0;
                // The data id format comes from HSMS_LIB, so it matches the configured format. The
                // value lands in the static dataid field.
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.action);
                if (ret < 0)
                {
                    break;
                }
                // The action text must map to a known index. A negative index is turned into ret =
                // -1 so the final check reports failure.
                info.action_index = class_CACT_TAB.get_cact_action_index(info.action);
                if (info.action_index < 0)
                {
                    ret = -1;
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.carid);
                if (ret < 0)
                {
                    break;
                }
                // The port is read in the format configured for X_FMT_PTN, which is the same
                // format EncodeS3F17 writes.
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN), ref info.port, 1);
                if (ret < 0)
                {
                    break;
                }
                // D_GetITEM_L returns the element count of the attribute list, and that count is
                // stored as attr_count before the empty check.
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                info.attr_count = ret;
                // With zero attributes ret is 0, so this break leads to a successful return.
                if (ret == 0)
                {
                    break;
                }
                info.attr_list = new TCACT_ATTR[ret];
                i = 0;
                // Each pass reads one two-item pair: the attribute id text, then its value. The
                // element is created first because the ref reads below need a non-null target.
                while (true)
                {
                    if (i >= info.attr_count)
                    {
                        break;
                    }
                    info.attr_list[i] = new TCACT_ATTR();
                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].attrid);
                    if (ret < 0)
                    {
                        break;
                    }
                    // The index goes into both ret and attr_index, so an unknown attribute id
                    // stops the loop and is also recorded as negative.
                    ret = info.attr_list[i].attr_index = class_CACT_TAB.get_cact_attrid_index(info.attr_list[i].attrid);
                    if (ret < 0)
                    {
                        break;
                    }
                    // The value format depends on the attribute. Type, id, location and usage are
                    // text. The statuses, capacity and substrate count are a single U1. The two
                    // maps are nested lists.
                    switch (info.attr_list[i].attr_index)
                    {
                        case class_CACT_TAB.CA_ObjType:
                            ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].objtype);
                            break;

                        case class_CACT_TAB.CA_ObjId:
                            ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].objid);
                            break;

                        case class_CACT_TAB.CA_Capacity:
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].capacity, 1);
                            break;

                        case class_CACT_TAB.CA_CarrierAccessingStatus:
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].car_access_status, 1);
                            break;

                        case class_CACT_TAB.CA_CarrierIDStatus:
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].id_status, 1);
                            break;

                        case class_CACT_TAB.CA_ContentMap:
                            // For a map the list count is read first. An empty map (ret 0) leaves
                            // the map field untouched and keeps ret at 0, so decoding moves on to
                            // the next attribute.
                            ret = HSMS.D_GetITEM_L(ref smsg);
                            if (ret <= 0)
                            {
                                break;
                            }
                            ret = GetContentMap(ref smsg, ref info.attr_list[i].content_map, ret);
                            break;

                        case class_CACT_TAB.CA_LocationID:
                            ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].location);
                            break;

                        case class_CACT_TAB.CA_SlotMap:
                            ret = HSMS.D_GetITEM_L(ref smsg);
                            if (ret <= 0)
                            {
                                break;
                            }
                            ret = GetSlotMap(ref smsg, ref info.attr_list[i].slot_map, ret);
                            break;

                        case class_CACT_TAB.CA_SlotMapStatus:
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].map_status, 1);
                            break;

                        case class_CACT_TAB.CA_SubStrateCount:
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].subst_count, 1);
                            break;

                        case class_CACT_TAB.CA_Usage:
                            ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].usage);
                            break;

                        // Any index without a case here fails the message, even if the table
                        // recognises it.
                        default:
                            ret = -1;
                            break;
                    }
                    if (ret < 0)
                    {
                        break;
                    }
                    i++;
                }
                // Reached after the attribute loop, whether it finished or broke, to leave the
                // single-pass outer loop.
                break;
            }
            // Only the sign of ret matters here, because a positive count from the last read still
            // means success.
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Fills a content map from count two-item pairs of lot id and substrate id. The caller has
        /// already consumed the enclosing list header. Both arrays are sized to count up front, so
        /// after a failure the entries past the failing pair stay null. A null info is created here
        /// and handed back through the ref.
        /// </summary>
        public static int GetContentMap(ref DSHMSG smsg, ref TCACT_CONTENT info, int count)
        {
            int ret = 0;
            if (info == null)
            {
                info = new TCACT_CONTENT();
            }
            info.count = count;
            info.lotid_list = new string[count];
            info.substid_list = new string[count];
            for (int i = 0; i < count; i++)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.lotid_list[i]);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.substid_list[i]);
                if (ret < 0)
                {
                    break;
                }
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Reads count U1 slot values into a new slot_list; count comes from the list header the
        /// caller already read. For example, a header of 25 gives 25 D_GetItem calls filling
        /// slot_list[0] through slot_list[24].
        /// </summary>
        public static int GetSlotMap(ref DSHMSG smsg, ref TCACT_SLOT_INFO info, int count)
        {
            int ret = 0;
            if (info == null)
            {
                info = new TCACT_SLOT_INFO();
            }
            info.count = count;
            info.slot_list = new int[count];
            for (int i = 0; i < count; i++)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.slot_list[i], 1);
                if (ret < 0)
                {
                    break;
                }
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Builds the reply as a two-item list: caack as U1, then an error list whose entries are
        /// code (U1) and text pairs. err_list must hold at least err_count entries. On any put
        /// failure smsg.buffer is released before -1 is returned, so smsg must not then be sent.
        /// </summary>
        public static int EncodeS3F18(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {
            int ret;
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x12, 0, BUFF_SIZE);
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.caack, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                if (ret < 0)
                {
                    break;
                }
                // A break inside this for loop only leaves the for loop. The break after it then
                // exits the outer loop while ret is still negative.
                for (int i = 0; i < erinfo.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Builds an S3F17 from info in the layout DecodeS3F17 reads. A new data id is taken from
        /// HSMS_LIB.get_dataid(3) for every message. Each value's format is chosen by looking up
        /// the attrid's index again, not from the stored attr_index.
        /// </summary>
        public static int EncodeS3F17(ref DSHMSG smsg, TCACT_INFO info)
        {
            int ret;
            uint dataid = HSMS_LIB.get_dataid(3);
            int formatId = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN);
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 0x11, 1, BUFF_SIZE);
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 5);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.action);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.carid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, formatId, ref info.port, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, info.attr_count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_count; i++)
                {
                    int attrIndex = -1;
                    // A null entry in attr_list fails the whole message instead of throwing.
                    if (info.attr_list[i] == null)
                    {
                        ret = -1;
                        break;
                    }
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    // The index is looked up before the id text is written but checked only
                    // afterwards, so an unknown id is written before the message is abandoned and
                    // freed.
                    attrIndex = class_CACT_TAB.get_cact_attrid_index(info.attr_list[i].attrid);
                    ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].attrid);
                    if (ret < 0)
                    {
                        break;
                    }
                    if (attrIndex < 0)
                    {
                        ret = -1;
                        break;
                    }
                    // ret is preset to -1 so that an index matching no case fails; this switch has
                    // no default.
                    ret = -1;
                    switch (attrIndex)
                    {
                        case class_CACT_TAB.CA_ObjType:
                            ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objtype);
                            break;

                        case class_CACT_TAB.CA_ObjId:
                            ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].objid);
                            break;

                        case class_CACT_TAB.CA_Capacity:
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].capacity, 1);
                            break;

                        case class_CACT_TAB.CA_CarrierAccessingStatus:
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].car_access_status, 1);
                            break;

                        case class_CACT_TAB.CA_CarrierIDStatus:
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].id_status, 1);
                            break;

                        case class_CACT_TAB.CA_ContentMap:
                            // The map helpers write their own list header and elements for
                            // attribute i.
                            ret = DshPutContentMap(ref smsg, info, i);
                            break;

                        case class_CACT_TAB.CA_LocationID:
                            ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].location);
                            break;

                        case class_CACT_TAB.CA_SlotMap:
                            ret = DshPutSlotMap(ref smsg, info, i);
                            break;

                        case class_CACT_TAB.CA_SlotMapStatus:
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].map_status, 1);
                            break;

                        case class_CACT_TAB.CA_SubStrateCount:
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[i].subst_count, 1);
                            break;

                        case class_CACT_TAB.CA_Usage:
                            ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].usage);
                            break;
                    }
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            // On failure the partly built buffer is freed before -1 is returned.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes attribute x's content map as a list of count two-item lists, each holding a lot
        /// id and a substrate id. content_map must be non-null and both arrays at least count long.
        /// When count is 0 only an empty list header is written.
        /// </summary>
        public static int DshPutContentMap(ref DSHMSG smsg, TCACT_INFO info, int x)
        {
            int ret = 0;
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].content_map.count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_list[x].content_map.count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.lotid_list[i]);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, info.attr_list[x].content_map.substid_list[i]);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes attribute x's slot map as a list of count U1 values. For example, count 3 with
        /// slots {1,0,1} produces a three-element list of U1 items 1, 0 and 1.
        /// </summary>
        public static int DshPutSlotMap(ref DSHMSG smsg, TCACT_INFO info, int x)
        {
            int ret = 0;
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, info.attr_list[x].slot_map.count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < info.attr_list[x].slot_map.count; i++)
                {
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.attr_list[x].slot_map.slot_list[i], 1);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Parses an S3F18 reply into erinfo, which must be non-null because it is cleared first.
        /// caack may arrive as binary or as U1; any other format fails. On failure erinfo is
        /// cleared again, so a caller never sees a partly filled reply.
        /// </summary>
        public static int DecodeS3F18(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
        {
            erinfo.clear();
            int ret;
            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                // smsg.next holds the format code of the item about to be read. This lets one
                // D_GetItem call accept either allowed format.
                int format = smsg.next;
                if (format != HSMS.ICODE_B && format != HSMS.ICODE_U1)
                {
                    ret = -1;
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, format, ref erinfo.caack, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                erinfo.err_count = ret;
                // err_list is allocated even when the count is zero, which gives an empty array
                // rather than null.
                erinfo.err_list = new TERR_INFO[ret];
                int index = 0;
                while (true)
                {
                    if (index >= erinfo.err_count)
                    {
                        break;
                    }
                    erinfo.err_list[index] = new TERR_INFO();
                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[index].errcode, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[index].errtext);
                    if (ret < 0)
                    {
                        break;
                    }
                    index++;
                }
                break;
            }
            if (ret < 0)
            {
                erinfo.clear();
                return -1;
            }
            return 0;
        }
    }
}
