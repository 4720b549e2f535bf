/*
 * Encodes and decodes the S15F1/S15F2 pair. S15F1 has no body, so its decoder only returns 0 and
 * its encoder sets up a header with a zero-size buffer. S15F2 carries one binary rmgrnt item.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class class_S15F1
    {
        
        public static int DecodeS15F1(ref DSHMSG smsg)
        {
            return 0;
        }

        public static int EncodeS15F2(ref DSHMSG smsg, int rmgrnt)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 2, 0, 16);
            // The put result is ignored, so this encoder returns 0 even if the item could not be
            // added.
            HSMS.D_PutItem(ref smsg, MSGFMT.Binary, ref rmgrnt, 1);
            
            return 0;
        }

        public static int EncodeS15F1(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 1, 1, 0);
            return 0;
        }


        public static int DecodeS15F2(ref DSHMSG smsg, ref int rmgrnt)
        {
            HSMS.D_InitItemGet(ref smsg);
            if (HSMS.D_GetItem(ref smsg, MSGFMT.Binary, ref rmgrnt, 1) < 0)
                return -1;

            return 0;
        }
      
    }
}
