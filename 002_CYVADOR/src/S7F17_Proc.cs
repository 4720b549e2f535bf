/*
 * Handles the host's S7F17 request to delete process programs and replies with S7F18. The request
 * body is a list of ASCII ids, decoded into a TPPID_LIST. An empty list deletes every stored
 * program through EngAPI.M_PP; otherwise each listed id is deleted in turn. The acknowledge is 1
 * only when decoding fails, and the results of the deletions do not change it. class_S7F17 also
 * encodes the request and decodes the reply for the opposite direction.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F17_Proc
    {
        public static int S7F17_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG ret_smsg = new DSHMSG();
            int result = 0;
            TPPID_LIST ppid_list = new TPPID_LIST();
            int ack7 = 0;

            result = class_S7F17.DecodeS7F17(ref smsg, ref ppid_list);
            // Nothing is deleted unless the whole list decoded, so a message that breaks part-way
            // through leaves the stored programs untouched.
            if (result == 0)
            {
                if (ppid_list.count == 0)
                {
                    EngAPI.M_PP.delete_all_id();
                }
                else
                {
                    for (int i = 0; i < ppid_list.count; i++)
                    {
                        EngAPI.M_PP.delete(ppid_list.ppid_list[i]);
                    }
                }
            }
            else
            {
                ack7 = 1;
            }

            class_S7F17.EncodeS7F18(ref ret_smsg, ack7);
            result = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return result;
        }
    }

    public class class_S7F17
    {
        const int BUFF_SIZE = 1024; //PP_ID[80] 12개 저장 가능
        public static int DecodeS7F17(ref DSHMSG smsg, ref TPPID_LIST list)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);
            // The loop body runs once and serves only as a single exit point. Every failed read
            // breaks out with a negative ret, which becomes the -1 result.
            while (true)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                // The count comes from the list header. If a later entry fails to read, count
                // still shows the header value while the slots after the failure stay null.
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
                break;
            }
            if (ret < 0) return -1;
            return 0;
        }
        public static int EncodeS7F18(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 18, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;
        }
        public static int EncodeS7F17(ref DSHMSG smsg, TPPID_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 17, 1, BUFF_SIZE);
            while (true)
            {
                // The encoder writes the same shape the decoder reads: a list header of count
                // entries, then one ASCII item per id.
                ret = HSMS.D_PutITEM_L(ref smsg, list.count);
                if (ret < 0)
                {
                    break;
                }
                for (int i = 0; i < list.count; i++)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, list.ppid_list[i]);
                    if (ret < 0)
                    {
                        break;
                    }
                }
                break;
            }
            // On failure the buffer set up above is freed before -1 is returned.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
        public static int DecodeS7F18(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;
        }

    }
}
