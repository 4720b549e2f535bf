/*
 * Encodes and decodes the S15F1 request and its S15F2 reply. S15F1 has no body, and S15F2 carries
 * a single binary item holding rmgrnt.
 */
namespace CYVADOR
{
    //S15F1 는 단순 SEND S15F2 만 하면 되기 때문에 별도로 DECODE 함수를 만들지 않는다. 


    public class class_S15F1
    {
        /// <summary>
        /// Returns 0 without reading anything, matching EncodeS15F1, which writes no items.
        /// </summary>
        public static int DecodeS15F1(ref DSHMSG smsg)
        {
            return 0;
        }

        public static int EncodeS15F2(ref DSHMSG smsg, int rmgrnt)
        {
            // A 16-byte buffer is enough for the single binary item.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 2, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rmgrnt, 1);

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

            int ret = 0;

            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rmgrnt, 1);

            if(ret < 0)
            {
                return -1;
            }

            return 0;

        }
    }


}
