/*
 * Builds and parses S7F23 and S7F24. S7F23 is L,4 of ASCII fppid, mdln and softrev plus a list of
 * ccode entries, each L,2 of a ccode value and a list of parameter values. DecodeS7F23 turns this
 * into a TFPP_INFO tree of TFPP_CCODE and TFPP_PARA objects, and EncodeS7F23 writes the same tree
 * back. S7F24 is a single Binary ack.
 */
using System;

namespace CYVADOR
{
    public class class_S7F23
    {
        /// <summary>
        /// Used both as the S7F23 message buffer size and as the size of the scratch buffer each
        /// decoded value is read into.
        /// </summary>
        static int BUFF_SIZE = 4096;

        public static void set_S7F23_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }

        public static int DecodeS7F23(ref DSHMSG smsg, ref TFPP_INFO info)
        {
            int rv = 0;

            HSMS.D_InitItemGet(ref smsg);
            // One scratch buffer is reused for every ccode and parameter. Each value is read into
            // ptr and copied out by PtrToFormatData before the next read overwrites it. The buffer
            // is freed once after parsing, on success and failure alike.
            nint ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9214);

            rv = HSMS.D_GetITEM_LX(ref smsg, 4);
            if (rv >= 0)
            {
                rv = HSMS.D_GetITEM_A(ref smsg, ref info.fppid);
                if (rv >= 0)
                {
                    rv = HSMS.D_GetITEM_A(ref smsg, ref info.mdln);
                    if (rv >= 0)
                    {
                        rv = HSMS.D_GetITEM_A(ref smsg, ref info.softrev);
                        if (rv >= 0)
                        {
                            // ccode_count comes straight from the list header. An empty list skips
                            // the loop and leaves ccode_list unset.
                            rv = info.ccode_count = HSMS.D_GetITEM_L(ref smsg);
                            if (rv >= 0 && rv > 0)
                            {
                                info.ccode_list = new TFPP_CCODE[info.ccode_count];
                                for (int i = 0; i < info.ccode_count; i++)
                                {

                                    info.ccode_list[i] = new TFPP_CCODE();
                                    rv = HSMS.D_GetITEM_LX(ref smsg, 2);
                                    if (rv < 0) break;
                                    // The item format is captured from smsg.next before reading
                                    // and is reused both to read the value and to convert it.
                                    info.ccode_list[i].ccode_fmt = smsg.next;
                                    rv = HSMS.D_GetItem(ref smsg, smsg.next, ptr, BUFF_SIZE);
                                    if (rv <= 0) break;
                                    info.ccode_list[i].ccode_size = rv;
                                    // ccode_size is the count returned by D_GetItem. It is passed
                                    // with the format so the copy matches what was read.
                                    info.ccode_list[i].ccode = class_data_lib.PtrToFormatData(ptr, info.ccode_list[i].ccode_fmt, info.ccode_list[i].ccode_size, 5550);
                                    rv = HSMS.D_GetITEM_L(ref smsg);
                                    if (rv < 0) break;
                                    info.ccode_list[i].para_count = rv;
                                    // A ccode with an empty parameter list keeps para_list unset.
                                    if (rv != 0)
                                    {
                                        info.ccode_list[i].para_list = new TFPP_PARA[rv];
                                        for (int j = 0; j < info.ccode_list[i].para_count; j++)
                                        {
                                            info.ccode_list[i].para_list[j] = new TFPP_PARA();
                                            // Each parameter may have its own format, read from
                                            // smsg.next like the ccode.
                                            info.ccode_list[i].para_list[j].para_fmt = smsg.next;
                                            rv = HSMS.D_GetItem(ref smsg, smsg.next, ptr, BUFF_SIZE);
                                            if (rv < 0) break;
                                            info.ccode_list[i].para_list[j].para_size = rv;
                                            info.ccode_list[i].para_list[j].para = class_data_lib.PtrToFormatData(ptr, info.ccode_list[i].para_list[j].para_fmt, info.ccode_list[i].para_list[j].para_size, 5551);
                                        }
                                        // A parameter failure ends both loops, and the cleanup
                                        // below then clears info.
                                        if (rv < 0) break;
                                    }

                                }
                            }
                        }
                    }
                }
            }
            PRILAVEL_Malloc.FreeMemory(ptr);
            if (rv < 0)
            {
                // info is cleared on failure rather than returned partly filled.
                info.clear();
                return -1;
            }
            return 0;
        }

        public static int DecodeS7F24(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref ack, 1);
            if (rv < 0) return -1;
            return 0;
        }

        /// <summary>
        /// S7F24 reply of one Binary ack in a buffer of size 16; the put result is not checked.
        /// </summary>
        public static int EncodeS7F24(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 24, 0, 16);
            HSMS.D_PutItem(ref smsg, SECSType.Binary, ref ack, 1);
            return 0;
        }

        /// <summary>
        /// Writes a TFPP_INFO in the layout DecodeS7F23 reads. ccode_list must hold at least
        /// ccode_count entries, and each para_list at least its para_count entries.
        /// </summary>
        public static int EncodeS7F23(ref DSHMSG smsg, TFPP_INFO info)
        {
            int rv = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 23, 1, BUFF_SIZE);

            rv = HSMS.D_PutITEM_L(ref smsg, 4);
            if (rv >= 0)
            {
                rv = HSMS.D_PutITEM_A(ref smsg, info.fppid);
                if (rv >= 0)
                {
                    rv = HSMS.D_PutITEM_A(ref smsg, info.mdln);
                    if (rv >= 0)
                    {
                        rv = HSMS.D_PutITEM_A(ref smsg, info.softrev);
                        if (rv >= 0)
                        {
                            rv = info.ccode_count = HSMS.D_PutITEM_L(ref smsg, info.ccode_count);
                            if (rv >= 0 && rv > 0)
                            {
                                for (int i = 0; i < info.ccode_count; i++)
                                {
                                    rv = HSMS.D_PutITEM_L(ref smsg, 2);
                                    if (rv < 0) break;
                                    // ccode values are written in the configured ccode format, not
                                    // the stored ccode_fmt, while parameters use their own
                                    // para_fmt.
                                    rv = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ccode_format(), info.ccode_list[i].ccode, info.ccode_list[i].ccode_size);
                                    if (rv <= 0) break;
                                    rv = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[i].para_count);
                                    if (rv < 0) break;
                                    for (int j = 0; j < info.ccode_list[i].para_count; j++)
                                    {
                                        rv = HSMS.D_PutItem(ref smsg, info.ccode_list[i].para_list[j].para_fmt, info.ccode_list[i].para_list[j].para, info.ccode_list[i].para_list[j].para_size);
                                        if (rv < 0) break;
                                    }
                                    if (rv < 0) break;
                                }
                            }
                        }
                    }
                }
            }
            // A failure frees the whole message and returns -1.
            if (rv < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
    }
}
