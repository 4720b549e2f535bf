/*
 * Builds and parses S6F23 and S6F24. The request carries one U1 value and the reply one Binary
 * value, each in a buffer of size 50.
 */
using System.Windows.Forms;


namespace CYVADOR
{
    public class class_S6F23
    {
        static int BUFF_SIZE = 50;

        /// <summary>
        /// The value arrives as U1, so only 0 to 255 can be received.
        /// </summary>
        public static int DecodeS6F23(ref DSHMSG smsg, ref int rsdc)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsdc, 1);
            if (rv < 0) return -1;
            return 0;
        }

        /// <summary>
        /// The put result is not checked; 0 is returned in every case.
        /// </summary>
        public static int EncodeS6F24(ref DSHMSG smsg, int rsda)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 24, 0, BUFF_SIZE);
            HSMS.D_PutItem(ref smsg, SECSType.Binary, ref rsda, 1);
            return 0;
        }

        public static int EncodeS6F23(ref DSHMSG smsg, int rsdc)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 23, 1, BUFF_SIZE);
            int rv = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsdc, 1);
            if (rv < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Unlike the other decoders here, rsda is reset to 0 before reading.
        /// </summary>
        public static int DecodeS6F24(ref DSHMSG smsg, ref int rsda)
        {
            rsda = 0;
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref rsda, 1);
            if (rv < 0) return -1;
            return 0;
        }
    }
}
