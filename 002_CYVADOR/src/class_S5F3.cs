/*
 * Builds and parses S5F3 alarm enable requests and their S5F4 acknowledgements. The request is an
 * enable byte plus one alarm id. A zero-length id stands for every alarm: the decoder expands it
 * into the full id list from EngAPI.M_AL, and the encoder writes it when info.count is 0.
 */
namespace CYVADOR
{
    public class class_S5F3
    {
        private static int BUFF_SIZE = 0x10;

        public static int DecodeS5F3(ref DSHMSG smsg, ref TAL_S5F3_INFO info)
        {
            int ret = 0;
            uint tmp_id = 0;
            if (info == null)
            {
                info = new TAL_S5F3_INFO();
            }
            else
            {
                // For an existing info only count is reset. alid_list is replaced below when all
                // alarms are requested.
                info.count = 0;
            }
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref info.enabled, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_ALID_format(), ref tmp_id, 1);
                if (ret < 0)
                {
                    break;
                }
                // ret is the number of values read, so 0 means an empty id item. In that case
                // every alarm id currently known to M_AL is listed.
                if (ret == 0)
                {
                    info.count = EngAPI.M_AL.id_count;
                    info.alid_list = new uint[info.count];
                    EngAPI.M_AL.get_id_list(info.alid_list, info.count);
                }
                else
                {
                    // A single id was sent, so it is appended through add_id.
                    info.add_id(tmp_id);
                }
                break;
            }
            return ret < 0 ? -1 : 0;
        }

        public static int EncodeS5F4(ref DSHMSG smsg, int ack)
        {
            // Returns D_PutItem's result unchanged, so success may be any non-negative value.
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 4, 0, BUFF_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return ret;
        }

        public static int EncodeS5F3(ref DSHMSG smsg, TAL_S5F3_INFO info)
        {
            int ret = 0;
            int ALID_format = HSMS_LIB.get_ALID_format();
            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 5, 3, 1, BUFF_SIZE);
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref info.enabled, 1);
                if (ret < 0)
                {
                    break;
                }
                if (info.count == 0)
                {
                    ret = HSMS.D_PutItem(ref smsg, ALID_format, System.IntPtr.Zero, 0);   // all ALIDs: zero-length ALID
                    break;
                }
                // Only the first id in alid_list is written, because the request holds a single id
                // item.
                ret = HSMS.D_PutItem(ref smsg, ALID_format, ref info.alid_list[0], 1);
                break;
            }
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int DecodeS5F4(ref DSHMSG smsg, ref int ack)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }
    }
}
