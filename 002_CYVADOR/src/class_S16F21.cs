/*
 * Encodes and decodes the S16F21 request, which has no body, and its S16F22 reply. The reply
 * carries one U2 value: EngAPI.M_PRJ max_count minus id_count.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class class_S16F21
    {
        static int BUFF_SIZE = 10;

        public static int EncodeS16F22(ref DSHMSG smsg)
        {
            // For example, max_count 50 with 20 ids held sends 30. Here err holds only this value,
            // not an error code.
            int err = EngAPI.M_PRJ.max_count - EngAPI.M_PRJ.id_count;
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 22, 0, (ushort)BUFF_SIZE);
            HSMS.D_PutItem(ref smsg, MSGFMT.UnsignedInteger2, ref err, 1);
         
            return 0;
        }



        #region Encode S16F21
        public static int EncodeS16F21(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 21, 1, 0);
            return 0;
        }
        #endregion

        #region Decode S16F22
        public static int DecodeS16F22(ref DSHMSG smsg, ref int prj_space)
        {
            prj_space = 0;
            HSMS.D_InitItemGet(ref smsg);
            if (HSMS.D_GetItem(ref smsg, MSGFMT.UnsignedInteger2, ref prj_space, 1) < 0) return -1;

            return 0;
        }
        #endregion

    }
}
