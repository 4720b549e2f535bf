/*
 * Builds and parses S5F1 alarm reports and their S5F2 acknowledgements. The alarm code byte
 * carries an on/off flag in its top bit: the encoder ORs in 0x80 when on_off is nonzero, and the
 * decoder splits that bit back out. The alarm details used for encoding are looked up in
 * EngAPI.M_AL by id.
 */
namespace CYVADOR
{
    public class class_S5F1
    {
        /// <summary>
        /// A public format code for alarm codes, initialised to binary. The methods in this class
        /// write and read ALCD as binary directly.
        /// </summary>
        public static int alcd_fmt = HSMS.ICODE_B;
        private static int BUFF_SIZE = 0x100;

        public static int EncodeS5F1(ref DSHMSG smsg, uint id, int on_off)
        {
            TAL_INFO info = new TAL_INFO();
            info = EngAPI.M_AL.get_TAL_INFO(id);
            if (info == null)
            {
                return -1;
            }
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 1, 1, BUFF_SIZE);
            int ret = 0;
            // The results are combined with |=, and OR keeps the sign bit, so any negative return
            // makes ret negative. A single check then covers all four puts.
            ret = HSMS.D_PutITEM_L(ref smsg, 3);
            byte tmp = (byte) info.alcd;
            // Example: alcd 5 with on_off 1 is written as 0x85, and with on_off 0 it stays 5.
            if (on_off != 0)
            {
                tmp = (byte) (tmp | 0x80);
            }
            ret |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref tmp, 1);
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_ALID), ref id, 1);
            string buffer = EngAPI.arrange_altx(info.altx);
            // The alarm text is laid out by arrange_altx and written with the length that
            // get_altx_size returns.
            ret |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_A, buffer, EngAPI.get_altx_size());
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int DecodeS5F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeS5F1(ref DSHMSG smsg, ref TAL_INFO info, ref int on_off)
        {
            HSMS.D_InitItemGet(ref smsg);
            if (info == null)
            {
                info = new TAL_INFO();
            }
            int ret = 0;
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (ret < 0)
                {
                    break;
                }
                ret |= HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref info.alcd, 1);
                if (ret < 0)
                {
                    break;
                }
                if ((info.alcd & 0x80) == 0)
                {
                    on_off = 0;
                }
                else
                {
                    on_off = 1;
                }
                // Masks off the flag bit so info.alcd holds only the code; 0x85 gives on_off 1 and
                // alcd 5.
                info.alcd &= 0x7f;
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_ALID), ref info.alid, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.altx);
                break;
            }
            if (ret < 0)
            {
                info.clear();
                return -1;
            }
            return 0;
        }

        public static int EncodeS5F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 2, 0, BUFF_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
    }
}
