/*
 * Encodes and decodes S7F3, which sends a process program as a two-item list of an ASCII id and an
 * ASCII body, along with its single-byte S7F4 acknowledge. Both directions handle the items in the
 * same order, id first and body second.
 */
using BelviRen;


namespace CYVADOR
{
    public class class_S7F3
    {
        const int BUFF_SIZE = 1000;
 
        public static int DecodeS7F3(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                // Clearing the id first means a failed read leaves it empty rather than holding an
                // earlier program's id.
                info.ppid = "";
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);
                if (ret < 0)
                {
                    break;
                }
                // Reading the body is the last step, so its result alone decides whether the
                // method returns -1. The whole body is kept as one ASCII string.
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);
                break;
            }
            if (ret < 0) return -1;
            return 0;

        }

        public static int EncodeS7F3(ref DSHMSG smsg, TPP_INFO info)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 3, 1, BUFF_SIZE);
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.ppid);
                if (ret < 0)
                {
                    break;
                }
                // The encoder ends the same way, so only a failed body write after a good id
                // returns -1 at this step.
                ret = HSMS.D_PutITEM_A(ref smsg, info.ppbody);
                break;
            }
            if (ret < 0) return -1;
            return 0;

        }
        public static int DecodeS7F4(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;

        }
        public static int EncodeS7F4(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 4, 0, 16);
            // The acknowledge goes out as a one-element binary item, the same form DecodeS7F4
            // reads back.
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }

    }
}
