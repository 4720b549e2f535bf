/*
 * Builds and reads the S5F7 enabled-alarm request and its S5F8 reply. S5F7 has no body, so its
 * encoder only sets up a header with the reply bit and its decoder does nothing. S5F8 uses the
 * same list-of-three layout of alarm code, id and text as S5F6, written and read in the same
 * order.
 */
namespace CYVADOR
{
    using System;

    using PRILAVEL_COM_LIB_HSMS;
    
    public class class_S5F7
    {
        public static int DecodeS5F7(ref DSHMSG smsg)
        {
            return 0;
        }

        /// <summary>
        /// Always returns 0; a failed list header or text item rewrites the body as an empty list.
        /// </summary>
        public static int EncodeS5F8(ref DSHMSG smsg, TAL_S5F6_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 8, 0, BUFF_SIZE);
            while (true)
            {
                HSMS.D_PutITEM_L(ref smsg, list.count);
                if (list.count == 0)
                {
                    break;
                }
                for (int i = 0; i < list.count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (ret < 0)
                    {
                        break;
                    }
                    // Alarm code as one byte, then the id in the format from get_ALID_format, the
                    // same format DecodeS5F8 reads with.
                    HSMS.D_PutItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref list.list[i].alcd, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ALID_format(), ref list.list[i].alid, 1);
                    String new_altx = class_AL.normalize_altx(list.list[i].altx);
                    ret = HSMS.D_PutITEM_A(ref smsg, new_altx);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                HSMS.D_InitItemPut(ref smsg);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }
            return 0;
        }

        public static int EncodeS5F7(ref DSHMSG smsg)
        {
            // Buffer size 0: the message is header only.
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 7, 1, 0);
            return 0;
        }

        /// <summary>
        /// Returns -1 at the first item that can't be read; list.count is then already the outer
        /// length, with later entries null or partly filled.
        /// </summary>
        public static int DecodeS5F8(ref DSHMSG smsg, ref TAL_S5F6_LIST list)
        {
            int ret = 0;
            var alid_format = HSMS_LIB.get_ALID_format();
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                list.count = ret;
                list.list = new TAL_S5F6_INFO[ret];
                for (int i = 0; i < list.count; i++)
                {
                    list.list[i] = new TAL_S5F6_INFO();
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref list.list[i].alcd, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetItem(ref smsg, alid_format, ref list.list[i].alid, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_GetITEM_A(ref smsg, ref list.list[i].altx);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            if (ret < 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Buffer size for the S5F8 reply.
        /// </summary>
        private static int BUFF_SIZE = 8192;
    }
}
