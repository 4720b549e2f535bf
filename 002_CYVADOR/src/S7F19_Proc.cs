/*
 * Answers S7F19, the request for the current process program list, with S7F20. The handler asks
 * EngAPI.M_PP for up to max_count ids and encodes them as a list of ASCII items. class_S7F19 also
 * builds the header-only S7F19 request and decodes an S7F20 reply into a TPPID_LIST.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F19_Proc
    {
        public static int S7F19_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG ret_smsg = new DSHMSG();
            TPPID_LIST list = new TPPID_LIST();
            int max_count = EngAPI.M_PP.max_count;
            list.ppid_list = new string[max_count];
            list.count = EngAPI.M_PP.get_id_list((string[])list.ppid_list, max_count);
            // A negative count from get_id_list is treated as no programs, so the reply becomes an
            // empty list rather than an error.
            if (list.count < 0) list.count = 0;

            // If encoding fails, the handler returns -1 and sends no reply.
            if (class_S7F19.EncodeS7F20(ref ret_smsg, list) < 0) return -1;
            int ret = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return ret;
        }
    }

    public class class_S7F19
    {
        const int BUFF_SIZE = 4096;
        public static int EncodeS7F20(ref DSHMSG smsg, TPPID_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 20, 0, BUFF_SIZE);
            ret = HSMS.D_PutITEM_L(ref smsg, list.count);

            // With count 0 the loop is skipped, and the list header's own result decides the
            // return value.
            for (int i = 0; i < list.count; i++)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, list.ppid_list[i]);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret < 0) return -1;
            return 0;
        }

        public static int EncodeS7F19(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 19, 1, 0);
            return 0;
        }
        public static int DecodeS7F20(ref DSHMSG smsg, ref TPPID_LIST list)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = 0;
            // A null list is replaced with a new one, which reaches the caller through ref.
            if (list == null) list = new TPPID_LIST();
            ret = HSMS.D_GetITEM_L(ref smsg);
            if (ret >= 0)
            {
                list.count = ret;
                list.ppid_list = new string[ret];
                for (int i = 0; i < list.count; i++)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref list.ppid_list[i]);
                    if (ret < 0)
                    {
                        break;
                    }
                }
            }
            if (ret < 0) return -1;
            return 0;
        }

    }
}
