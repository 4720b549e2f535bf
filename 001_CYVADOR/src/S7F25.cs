/*
 * Builds and parses the S7F25 request, which carries a bare ASCII PPID, and its S7F26 reply, which
 * carries FPPID, MDLN, SOFTREV and a nested list of CCODEs that each hold a list of PARAs.
 * S7F25_r_proc decodes an incoming S7F25, looks the PPID up through EngAPI.M_FPP, encodes an S7F26
 * and sends it back under the caller's transaction id. The static BUFF_SIZE sets the encode buffer
 * for both messages and the size of the scratch buffer DecodeS7F26 allocates, so
 * set_S7F25_MSG_size should be called before any message is built.
 */
using System;

namespace CYVADOR
{
    public class class_S7F25
    {
        /// <summary>
        /// Shared by EncodeS7F25, EncodeS7F26 and DecodeS7F26. set_S7F25_MSG_size stores the given
        /// value unchanged, with no lower bound, so a change applies to every later call in the
        /// process.
        /// </summary>
        static int BUFF_SIZE = 4096;
        public static void set_S7F25_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }

        /// <summary>
        /// Resets the item read position and reads a single ASCII item, not wrapped in a list.
        /// Returns -1 if that item can't be read, otherwise 0.
        /// </summary>
        public static int DecodeS7F25(ref DSHMSG smsg, ref string ppid)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);


            //S7F25 : ppid

            ret = HSMS.D_GetITEM_A(ref smsg, ref ppid);
            if (ret < 0) return -1;

            return 0;
        }

        public static int EncodeS7F25(ref DSHMSG smsg, string ppid)
        {
            int ret = 0;

            // The fourth argument is 1 for the request messages in these files and 0 for their
            // replies.
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 25, 1, BUFF_SIZE);


            //S7F25 : ppid

            ret = HSMS.D_PutITEM_A(ref smsg, ppid);
            if (ret < 0) return -1;

            return 0;
        }


        public static int EncodeS7F26(ref DSHMSG smsg, TFPP_INFO info)
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 26, 0, BUFF_SIZE);


            //S7F26: {FPPID MDLN SOFTREV CCODE_COUNT{CCODE{PARA_COUNT{PARA}}}}

            ret = HSMS.D_PutITEM_L(ref smsg, 4);
            if (ret >= 0)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, info.fppid);    //FPPID
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, info.mdln);    //MDLN
                    if (ret >= 0)
                    {
                        ret = HSMS.D_PutITEM_A(ref smsg, info.softrev);    //SOFTREV
                        if (ret >= 0)
                        {
                            // The list header carries ccode_count, so a count of 0 writes an empty
                            // list and skips the loop. Example: two codes with 3 and 0 parameters
                            // gives L4{A A A L2{L2{CCODE L3{P P P}} L2{CCODE L0}}}.
                            ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_count);    //CCODE_COUNT
                            if ((ret >= 0) && (info.ccode_count > 0))
                            {
                                for (int n = 0; n < info.ccode_count; ++n)
                                {
                                    ret = HSMS.D_PutITEM_L(ref smsg, 2);    //CCODE
                                    if (ret < 0) break;
                                    // The CCODE is written with its own stored format code and
                                    // byte size, so it can be any item type, not only ASCII.
                                    ret = HSMS.D_PutItem(ref smsg, info.ccode_list[n].ccode_fmt, 
                                        info.ccode_list[n].ccode, info.ccode_list[n].ccode_size);
                                    if (ret <= 0) break;
                                    ret = HSMS.D_PutITEM_L(ref smsg, info.ccode_list[n].para_count);    //PARA_COUNT
                                    if (ret < 0) break;
                                    if (info.ccode_list[n].para_count != 0)
                                    {
                                        for (int m = 0; m < info.ccode_list[n].para_count; ++m)
                                        {
                                            ret = HSMS.D_PutItem(ref smsg, info.ccode_list[n].para_list[m].para_fmt,
                                                info.ccode_list[n].para_list[m].para, info.ccode_list[n].para_list[m].para_size);    //PARA
                                            if (ret < 0) break;
                                        }
                                        // Passes a failure from the PARA loop out of the CCODE
                                        // loop as well.
                                        if (ret < 0) break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            if (ret < 0) return -1;

            return 0;
        }
        public static int DecodeS7F26(ref DSHMSG smsg, ref TFPP_INFO info)
        {

            HSMS.D_InitItemGet(ref smsg);


            //S7F26: {FPPID MDLN SOFTREV CCODE_COUNT{CCODE{PARA_COUNT{PARA}}}}

            int ret, para_count, ccode_fmt, ccode_size, i, j;
            // One scratch buffer of BUFF_SIZE is reused for every CCODE and PARA value. Every
            // failure leaves the loops through break instead of return, so the buffer is freed
            // further down on all paths.
            IntPtr mp_buf = DSH_Malloc.AllocMem(BUFF_SIZE, 9220);

            // Reads the outer list header, passing 4 as the expected element count.
            ret = HSMS.D_GetITEM_LX(ref smsg, 4);
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.fppid);    //FPPID
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.mdln);    //MDLN
                    if (ret >= 0)
                    {
                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.softrev);    //SOFTREV
                        if (ret >= 0)
                        {
                            // The element count comes from the list header. With a count of 0,
                            // ccode_list is not allocated and keeps whatever it held before.
                            ret = HSMS.D_GetITEM_L(ref smsg);    //CCODE_COUNT
                            if (ret >= 0)
                            {
                                info.ccode_count = ret;
                                if (info.ccode_count > 0)
                                {
                                    info.ccode_list = new TFPP_CCODE[info.ccode_count];

                                    for (i = 0; i < info.ccode_count; ++i)
                                    {
                                        info.ccode_list[i] = new TFPP_CCODE();
                                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);    //CCODE
                                        if (ret < 0) break;
                                        // The format code of the next item is read from smsg.next
                                        // before the item itself, so a value is decoded in
                                        // whatever type the sender used. The code is also stored
                                        // so that EncodeS7F26 can write the value again in the
                                        // same format.
                                        ccode_fmt = info.ccode_list[i].ccode_fmt = smsg.next;
                                        ret = HSMS.D_GetItem(ref smsg, ccode_fmt, mp_buf, BUFF_SIZE);
                                        if (ret < 0) break;
                                        // The value returned by D_GetItem becomes ccode_size, and
                                        // PtrToFormatData uses it to convert the raw bytes in
                                        // mp_buf.
                                        ccode_size = info.ccode_list[i].ccode_size = ret;
                                        info.ccode_list[i].ccode = class_data_lib.PtrToFormatData(mp_buf, ccode_fmt, ccode_size, 5552);

                                        ret = HSMS.D_GetITEM_L(ref smsg);    //PARA_COUNT
                                        if (ret < 0) break;

                                        para_count = info.ccode_list[i].para_count = ret;

                                        // A PARA count of 0 leaves para_list unallocated.
                                        if (ret != 0)
                                        {
                                            info.ccode_list[i].para_list = new TFPP_PARA[para_count];

                                            for (j = 0; j < para_count; ++j)
                                            {
                                                info.ccode_list[i].para_list[j] = new TFPP_PARA();
                                                // Each PARA is read the same way: the format is
                                                // taken from smsg.next first, then the item is read
                                                // into the scratch buffer.
                                                ccode_fmt = info.ccode_list[i].para_list[j].para_fmt = smsg.next;
                                                ret = HSMS.D_GetItem(ref smsg, ccode_fmt, mp_buf, BUFF_SIZE);
                                                if (ret < 0) break;
                                                ccode_size = info.ccode_list[i].para_list[j].para_size = ret;

                                                info.ccode_list[i].para_list[j].para = class_data_lib.PtrToFormatData(mp_buf, ccode_fmt, ccode_size, 5553);    //PARA
                                            }

                                            // Passes a failed PARA read out of the CCODE loop.
                                            if (ret < 0) break;
                                        }

                                    }
                                }

                            }
                        }

                    }
                }
            }


            DSH_Malloc.FreeMemory(mp_buf);

            // Clears info on failure so that a partly filled structure is not left in the caller's
            // hands.
            if (ret < 0)
            {
                info.clear();
                return -1;
            }
            return 0;
        }


    }
    public class S7F25_Proc
    {
        /// <summary>
        /// Handles an incoming S7F25 and always answers it with an S7F26, whether or not the lookup
        /// succeeds.
        /// </summary>
        public static int S7F25_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG omsg = new DSHMSG();
            int ret = 0;
            string ppid = "";
            TFPP_INFO info = new TFPP_INFO();


            ret = class_S7F25.DecodeS7F25(ref smsg, ref ppid);

            if (ret == 0)
            {
                // Fills info from the stored data for the requested PPID. A negative result
                // replaces info with a fresh instance.
                ret = EngAPI.M_FPP.get(ppid, ref info);
                if (ret < 0)
                {
                    info = new TFPP_INFO();
                    ret = -1;
                }
            }
            // Reached both when decoding fails and when the lookup fails. The reply then names the
            // requested PPID, with empty MDLN and SOFTREV and no CCODEs. If decoding failed, ppid
            // may still be the empty string it started as.
            if (ret < 0)
            {
                info.fppid = ppid;
                info.mdln = "";
                info.softrev = "";
                info.ccode_count = 0;
            }

            class_S7F25.EncodeS7F26(ref omsg, info);

            // Sends the reply under the request's transaction id and returns the result of that
            // send.
            ret = EngAPI.SendResponse(ref omsg, (uint)trid);

            // Called only after the reply has been sent, because EncodeS7F26 reads from info.
            info.Dispose();

            return ret;
        }
    }
}
