/*
 * Builds and parses the S10F5/S10F6 pair: S10F5 holds a binary ID and a list of text lines, and
 * S10F6 holds one binary acknowledge code. TTERM_MULTI_INFO carries the lines as a count plus a
 * list, and both directions walk exactly count entries. The send buffer is 4096 bytes to leave
 * room for several lines, and each encoder frees smsg.buffer when any item fails.
 */
namespace CYVADOR
{
    public class class_S10F5
    {
        static int BUFF_SIZE = 4096;

        public static int DecodeS10F5(ref DSHMSG smsg, ref TTERM_MULTI_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, 2);

            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HsmsFmt.FMT_BINARY, ref info.tid, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret >= 0)
                    {
                        // count is set before the lines are read. For an empty list no array is
                        // allocated, so list keeps whatever it held; a failure partway leaves
                        // later entries null.
                        info.count = ret;
                        if (ret > 0)
                        {
                            info.list = new string[ret];
                            for (int n = 0; n < info.count; n++)
                            {
                                ret = HSMS.D_GetITEM_A(ref smsg, ref info.list[n]);
                                if (ret < 0) break;
                            }
                        }
                    }
                }
            }

            if (ret < 0)
            {
                return (-1);
            }

            return 0;
        }

        public static int EncodeS10F6(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 6, HSMS.FALSE_, (int)SEND_ID.ACK_SIZE);
            int ret = HSMS.D_PutItem(ref smsg, HsmsFmt.FMT_BINARY, ref ack, 1);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return (-1);
            }

            return 0;
        }

        public static int EncodeS10F5(ref DSHMSG smsg, TTERM_MULTI_INFO info)
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 5, HSMS.TRUE_, (int)BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, 2);
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HsmsFmt.FMT_BINARY, ref info.tid, 1);
                if (ret >= 0)
                {
                    // The list header is written from info.count, so info.list must hold at least
                    // that many strings; for example, count 3 writes a three-item list header
                    // followed by three text items.
                    ret = HSMS.D_PutITEM_L(ref smsg, info.count);
                    if (ret >= 0)
                    {
                        for (int n = 0; n < info.count; n++)
                        {
                            ret = HSMS.D_PutITEM_A(ref smsg, info.list[n]);
                            if (ret < 0) break;
                        }
                    }
                }
            }

            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return (-1);
            }
            return 0;
        }

        /// <summary>
        /// Reads the single acknowledge code, with no list header around it.
        /// </summary>
        public static int DecodeS10F6(ref DSHMSG smsg, ref int ack)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetItem(ref smsg, HsmsFmt.FMT_BINARY, ref ack, 1);
            if (ret < 0)
            {
                return (-1);
            }

            return 0;
        }
    }
}
