/*
 * Answers S7F29, which carries one U4 length, with S7F30. The acknowledge is 1 only when that
 * length cannot be decoded; the value itself does not change it. class_S7F29 also encodes the
 * request and decodes the acknowledge, ignoring that read's result, so the decoder always returns
 * 0.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F29_Proc
    {
        public static int S7F29_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack7 = 0;
            DSHMSG ret_smsg = new DSHMSG();
            int sub_f = 0;
            uint length = 0;
            TPP_INFO info = new TPP_INFO();

            // The decoded length serves only the decode check; the handler does not use it
            // afterwards.
            sub_f = class_S7F29.DecodeS7F29(ref smsg, ref length);
            if (sub_f < 0)
            {
                ack7 = 1;
            }

            class_S7F29.EncodeS7F30(ref ret_smsg, ack7);

            sub_f = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return sub_f;
        }

    }

    public class class_S7F29
    {
        public static int DecodeS7F29(ref DSHMSG smsg, ref uint length)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref length, 1);
            if (ret < 0) return -1;
            return 0;

        }
        public static int EncodeS7F30(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 30, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }
        public static int EncodeS7F29(ref DSHMSG smsg, ref uint length)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 29, 1, 32);
            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref length, 1);
            if (ret < 0) return -1;
            return 0;

        }
        public static int DecodeS7F30(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }

    }
}
