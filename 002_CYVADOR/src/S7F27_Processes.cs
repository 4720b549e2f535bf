/*
 * Receives an S7F27 process program verification report and acknowledges it with S7F28. The report
 * holds a program id and a list of error entries; each entry has an acknowledge code, a sequence
 * number and error text. It is only checked for well-formed structure and then disposed, and
 * nothing from it is stored. The acknowledge is 1 when decoding fails and 0 otherwise. class_S7F27
 * also encodes the report and decodes the acknowledge for the opposite direction.
 */
using BelviRen;

namespace CYVADOR
{
    public class S7F27_Proc
    {
        public static int S7F27_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack7 = 0;
            DSHMSG ret_smsg = new DSHMSG();
            int sub_f = 0;
            TPP_PVS_LIST list = new TPP_PVS_LIST();

            // Only decoding decides the acknowledge; the content of the error entries has no
            // effect on it.
            sub_f = class_S7F27.DecodeS7F27(ref smsg, ref list);
            if (sub_f < 0)
            {
                ack7 = 1;
            }

            class_S7F27.EncodeS7F28(ref ret_smsg, ack7);
            sub_f = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            list.Dispose();

            return sub_f;
        }

    }

    public class class_S7F27
    {
        const int BUFF_SIZE = 256;
        public static int DecodeS7F27(ref DSHMSG smsg, ref TPP_PVS_LIST list)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                // ppid is reset first, so a failed read leaves an empty id rather than one from an
                // earlier use of the list.
                list.ppid = "";
                ret = HSMS.D_GetITEM_A(ref smsg, ref list.ppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                list.err_count = ret;

                // With zero entries err_list is not allocated, so code reading the list must go by
                // err_count.
                if (ret > 0)
                {
                    list.err_list = new TPP_PVS_INFO[ret];

                    for (int i = 0; i < list.err_count; i++)
                    {
                        list.err_list[i] = new TPP_PVS_INFO();

                        // Each entry must be a three-item list in this order: U1 acknowledge code,
                        // U4 sequence number, ASCII error text.
                        ret = HSMS.D_GetITEM_LX(ref smsg, 3);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref list.err_list[i].ackc7a, 1);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref list.err_list[i].seqnum, 1);
                        if (ret < 0)
                        {
                            break;
                        }
                        ret = HSMS.D_GetITEM_A(ref smsg, ref list.err_list[i].errw7);
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                    // A failed entry ends the outer loop as well, so the partly filled list comes
                    // back with -1.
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
        public static int EncodeS7F28(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 28, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }
        public static int EncodeS7F27(ref DSHMSG smsg, TPP_PVS_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 27, 1, BUFF_SIZE);
            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 2);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, list.ppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_L(ref smsg, list.err_count);
                if (ret < 0)
                {
                    break;
                }
                // The loop writes err_count entries, so err_list must hold at least that many.
                for (int i = 0; i < list.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref list.err_list[i].ackc7a, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref list.err_list[i].seqnum, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutITEM_A(ref smsg, list.err_list[i].errw7);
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
        public static int DecodeS7F28(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            // The read result is ignored, so this decoder always returns 0.
            HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }

    }
}
