/*
 * Answers two stream 6 requests over HSMS: a length query (S6F19, answered with S6F20) and a
 * spooled-data request (S6F23, answered with S6F24). Each handler decodes the incoming message
 * with class_S6F19 or class_S6F23 and decides a reply value. It then encodes the reply into a
 * fresh DSHMSG and passes it to EngAPI.SendResponse under the caller's transaction id, returning
 * that call's result. class_S6F23 also holds the encoder and decoder for the host side of the same
 * exchange.
 */
using BelviRen;

namespace CYVADOR
{
    public class S6F19_Proc
    {
        public static int S6F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG rsp = new DSHMSG();
            int ret = 0;
            uint length = 0;
            // A failed decode does not stop the reply: the length is forced to 0xffffffff, so
            // S6F20 still goes out and carries that value.
            ret = class_S6F19.DecodeS6F19(ref smsg, ref length);
            if (ret < 0)
            {
                length = 0xffffffff;
            }

            class_S6F19.EncodeS6F20(ref rsp, length);
            ret = EngAPI.SendResponse(ref rsp, (uint)trid);
            return ret;
        }
    }

    public class S6F23_Proc
    {
        public static int S6F23_r_proc(ref DSHMSG smsg, int trid)
        {
            int req = 0;
            int rsda = 0;
            DSHMSG rsp = new DSHMSG();

            int ret = 0;
            ret = class_S6F23.DecodeS6F23(ref smsg, ref req);
            if (ret < 0)
            {
                rsda = 1;
            }
            else
            {
                // Request code 0 is answered with 0 only while class_EngStatus.spool_state is 0.
                // Code 1 purges the spool and answers 0. Any other code, or a decode failure,
                // answers 1.
                if (req == 0)
                {
                    if (class_EngStatus.spool_state != 0)
                        rsda = 1;
                }
                else if (req == 1)
                {
                    purge_spool_msg();
                    rsda = 0;
                }
                else
                {
                    rsda = 1;
                }
            }

            class_S6F23.EncodeS6F24(ref rsp, rsda);
            ret = EngAPI.SendResponse(ref rsp, (uint)trid);
            return ret;
        }

        public static void purge_spool_msg()
        {
            uint rsvsid = 0;
            int ret = class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_SPOOL_ACTUAL, ref rsvsid);
            class_Spool.purge();
        }

    }

    public class class_S6F23
    {
        const int BUFF_SIZE = 50;
        public static int DecodeS6F23(ref DSHMSG smsg, ref int rsdc)
        {
            HSMS.D_InitItemGet(ref smsg);

            int ret = 0;

            // Exactly one U1 item is read as the request code, and any read failure returns -1.
            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsdc, 1);
            if (ret < 0) return -1;

            return 0;
        }
        public static int EncodeS6F24(ref DSHMSG smsg, int rsda)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 24, 0, BUFF_SIZE);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsda, 1);
            return 0;
        }
        public static int EncodeS6F23(ref DSHMSG smsg, int rsdc)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 23, 1, BUFF_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsdc, 1);
            if (ret < 0)
            {
                // On a failed put this method releases the message buffer itself, so a caller that
                // gets -1 must neither send nor free smsg again.
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

        public static int DecodeS6F24(ref DSHMSG smsg, ref int rsda)
        {
            rsda = 0;
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsda, 1);
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

    }
}
