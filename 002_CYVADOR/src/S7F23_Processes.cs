/*
 * Receives a formatted process program in S7F23, stores it through EngAPI.M_FPP under its own id,
 * and answers S7F24 with 0 on success or 1 when decoding or storing fails. class_S7F23 decodes a
 * nested structure: a four-item list of id, model name and software revision, then a list of
 * command codes. Each command code is a pair made of a code item and a list of parameter items,
 * and their formats are read from the message itself. Every item is read into one unmanaged
 * scratch buffer and turned into managed data by class_data_lib.PtrToFormatData. BUFF_SIZE is
 * static state shared by the decoder's scratch buffer and the encoder's message size.
 */
using System;
using BelviRen;

namespace CYVADOR
{
    public class S7F23_Proc
    {
        public static int S7F23_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack7 = 0x00;
            DSHMSG ret_smsg = new DSHMSG();
            int sub_f = 0;
            TFPP_INFO info = new TFPP_INFO();
            sub_f = class_S7F23.DecodeS7F23(ref smsg, ref info);
            if (sub_f == 0)
            {
                // Only a negative result from M_FPP.set produces a negative acknowledge; positive
                // values count as success.
                sub_f = EngAPI.M_FPP.set(info.fppid, info);
            }
            if (sub_f < 0)
            {
                ack7 = 1;
            }

            class_S7F23.EncodeS7F24(ref ret_smsg, ack7);
            sub_f = EngAPI.SendResponse(ref ret_smsg, (uint)trid);

            return sub_f;
        }

    }

    public class class_S7F23
    {
        static int BUFF_SIZE = 4096;
        /// <summary>
        /// Setting this changes the scratch buffer of every later decode and the buffer size of
        /// every S7F23 encoded afterwards, because both read the same static field.
        /// </summary>
        public static int S7F23_MSG_size { set { BUFF_SIZE = value; } }
        public static int DecodeS7F23(ref DSHMSG smsg, ref TFPP_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            // One scratch buffer is reused for every code and parameter. It is freed once after
            // the loop, on both the success and the failure path.
            IntPtr temp_ptr = DSH_Malloc.AllocMem(BUFF_SIZE, 9214);

            // The loop body runs once. Each break is an error exit that leaves a negative ret for
            // the check after the loop.
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 4);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.fppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.mdln);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.softrev);
                if (ret < 0)
                {
                    break;
                }
                ret = info.ccode_count = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                int i, j;

                if (ret > 0)
                {
                    info.ccode_list = new TFPP_CCODE[info.ccode_count];

                    for (i = 0; i < info.ccode_count; i++)
                    {
                        info.ccode_list[i] = new TFPP_CCODE();

                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (ret < 0) break;

                        // The format is taken from smsg.next before the item is read, so the
                        // stored format matches the item D_GetItem then takes, and code items of
                        // any format can be kept.
                        info.ccode_list[i].ccode_fmt = smsg.next;

                        // The return value becomes the item size, which PtrToFormatData needs
                        // together with the format to rebuild the value from the scratch buffer.
                        ret = HSMS.D_GetItem(ref smsg, smsg.next, temp_ptr, BUFF_SIZE);
                        // A zero-length item also ends the loop and marks the message as failed.
                        if (ret <= 0) { ret = -1; break; }

                        info.ccode_list[i].ccode_size = ret;

                        info.ccode_list[i].ccode = class_data_lib.PtrToFormatData(temp_ptr, info.ccode_list[i].ccode_fmt, info.ccode_list[i].ccode_size, 5550);

                        ret = HSMS.D_GetITEM_L(ref smsg);
                        if (ret < 0)
                        {
                            break;
                        }
                        info.ccode_list[i].para_count = ret;
                        if (ret == 0)
                        {
                        }
                        else
                        {
                            info.ccode_list[i].para_list = new TFPP_PARA[ret];

                            for (j = 0; j < info.ccode_list[i].para_count; j++)
                            {
                                info.ccode_list[i].para_list[j] = new TFPP_PARA();

                                info.ccode_list[i].para_list[j].para_fmt = smsg.next;

                                ret = HSMS.D_GetItem(ref smsg, smsg.next, temp_ptr, BUFF_SIZE);
                                // An empty parameter is a valid item; only a failed read ends
                                // the loop, and the outer check then ends the command-code loop too.
                                if (ret < 0) break;

                                info.ccode_list[i].para_list[j].para_size = ret;

                                info.ccode_list[i].para_list[j].para = class_data_lib.PtrToFormatData(temp_ptr, info.ccode_list[i].para_list[j].para_fmt, info.ccode_list[i].para_list[j].para_size, 5551);
                            }
                            if (ret < 0)
                            {
                                break;
                            }
                        }
                    }
                }
                break;
            }
            DSH_Malloc.FreeMemory(temp_ptr);
            // A failure at any depth clears info, so the caller never receives a partly filled
            // program along with -1.
            if (ret < 0) 
            {
                info.clear();
                return -1;
            }

            return 0;

        }

        public static int DecodeS7F24(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;

        }
        public static int EncodeS7F24(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 24, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            return 0;

        }
        public static int EncodeS7F23(ref DSHMSG smsg, TFPP_INFO info)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 23, 1, BUFF_SIZE);
            while (true)
            {
                // The encoder mirrors the decoder's order: four-item header, id, model name,
                // software revision, code list, and per code a pair of code item and parameter
                // list.
                ret = HSMS.D_PutITEM_L(ref smsg, 4);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.fppid);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.mdln);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, info.softrev);
                if (ret < 0)
                {
                    break;
                }
                ret = info.ccode_count = HSMS.D_PutITEM_L(ref smsg, info.ccode_count);
                if (ret < 0)
                {
                    break;
                }
                int i, j;
                if (ret > 0)
                {
                    for (i = 0; i < info.ccode_count; i++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (ret < 0)
                        {
                            break;
                        }
                        // The code item is written in the format returned by
                        // HSMS_LIB.get_ccode_format, not in the stored ccode_fmt. Parameters keep
                        // their own stored formats.
                        ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ccode_format(), info.ccode_list[i].ccode, info.ccode_list[i].ccode_size);
                        if (ret <= 0)
                        {
                            break;
                        }

                        ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[i].para_count);
                        if (ret < 0)
                        {
                            break;
                        }
                        for (j = 0; j < info.ccode_list[i].para_count; j++)
                        {
                            ret = HSMS.D_PutItem(ref smsg, info.ccode_list[i].para_list[j].para_fmt, info.ccode_list[i].para_list[j].para, info.ccode_list[i].para_list[j].para_size);
                            if (ret < 0)
                            {
                                break;
                            }
                        }
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                }
                break;
            }
            // On failure the message is released through free_DSHMSG before -1 is returned.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;

        }
    }
}
