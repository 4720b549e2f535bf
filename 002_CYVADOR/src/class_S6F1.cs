/*
 * Encodes and decodes S6F1 trace data messages and their S6F2 acknowledge. EncodeS6F1 writes a
 * four-item list of trace id, sample number, sample time and the collected SV values. It walks the
 * trace monitor's data grid record by record and writes nested list values recursively through
 * setup_S6F1_a_svdata. DecodeS6F1 reads the same layout, checking the trace id against the trace
 * table and reading each value in the format of the matching SVID definition. TRID and SMPLN
 * formats come from HSMS_LIB's configured data formats, so both directions agree.
 */
namespace CYVADOR
{
    using System;
    
    using PRILAVEL_COM_LIB_HSMS;

    public class class_S6F1
    {
        /// <summary>
        /// Writes into smsg without setting up a header, so the caller must have set up the S6F1
        /// message first. Returns -1 and frees smsg on any write failure.
        /// </summary>
        public static int EncodeS6F1(ref DSHMSG smsg, TTRACE_MON minfo)
        {
            int ret = 0;
            while (true)
            {
                HSMS.D_PutITEM_L(ref smsg, 4);
                int trid_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_TRID);
                // An ASCII TRID is written as text; any other format first converts the stored id
                // to a 32-bit integer.
                if (trid_format == HSMS.ICODE_A)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, (String)minfo.trid);
                }
                else
                {
                    var trid = Convert.ToInt32(minfo.trid);
                    ret = HSMS.D_PutItem(ref smsg, trid_format, ref trid, 1);
                }
                if (ret < 0)
                {
                    break;
                }
                // The sample number is sample_no times repgsz plus curr_r_size; e.g. sample_no 3,
                // repgsz 5 and curr_r_size 2 write 17.
                int start_index = minfo.sample_no * minfo.repgsz + minfo.curr_r_size;
                trid_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_SMPLN);
                ret = HSMS.D_PutItem(ref smsg, trid_format, ref start_index, 1);
                if (ret < 0)
                {
                    break;
                }
                String now = "";
                DALRODEX_INFO.DT_TIME t;
                t = new DALRODEX_INFO.DT_TIME();
                DALRODEX_INFO.GetLocalTime(ref t);
                // Only the exact setting "YYMMDDHHNNSSCC" uses make_DateTimeStr12; any other value
                // uses make_DateTimeStr16.
                if (EngAPI.config.stime == "YYMMDDHHNNSSCC")
                {
                    DALRODEX_INFO.make_DateTimeStr12(ref now, t);
                }
                else
                {
                    DALRODEX_INFO.make_DateTimeStr16(ref now, t);
                    ret = 16;
                }
                ret = HSMS.D_PutITEM_A(ref smsg, now);
                if (ret < 0)
                {
                    break;
                }
                // The SV list holds one item for each svid in each record of the current report,
                // which is record_count times svid_count items; with no records the empty list is
                // written by setup_S6F1_record.
                ret = minfo.record_count == 0 ? 0 : HSMS.D_PutITEM_L(ref smsg, minfo.record_count * minfo.svid_count);
                if (ret < 0)
                {
                    break;
                }
                ret = setup_S6F1_record(ref smsg, minfo);
                break;
            }
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes the SV items in record order; for record_count 2 and svid_count 3 the order is
        /// data_ptr[0,0], [1,0], [2,0], [0,1], [1,1], [2,1], six items matching the list length
        /// EncodeS6F1 wrote.
        /// </summary>
        private static int setup_S6F1_record(ref DSHMSG smsg, TTRACE_MON minfo)
        {
            TTRACE_DATA_SEND ds_info;
            int ret = 0;
            if (minfo.record_count == 0)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 0);
            }
            else
            {
                for (int i = 0; i < minfo.record_count; i++)
                {
                    for (int j = 0; j < minfo.svid_count; j++)
                    {
                        ds_info = minfo.data_ptr[j, i];
                        ret = setup_S6F1_a_svdata(ref smsg, ds_info);
                        if (ret < 0)
                        {
                            ret = -1;
                            break;
                        }
                    }
                    if (ret < 0)
                    {
                        break;
                    }
                }
            }
            // Any failing item stops both loops and returns -1.
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Writes one value with its format, pointer and size. A list value then has its next_size
        /// children written after it, each possibly a list again. A null child or a failed write
        /// returns -1.
        /// </summary>
        private static int setup_S6F1_a_svdata(ref DSHMSG smsg, TTRACE_DATA_SEND ds_info)
        {
            int ret = 0;
            ret = HSMS.D_PutItem(ref smsg, ds_info.fmt,
                                       ds_info.val_ptr, ds_info.asize);
            if (ret < 0)
            {
                ret = -1;
            }
            else
            {
                if (ds_info.fmt != (int)HSMS_LIB.FMT_L) return 0;
                TTRACE_DATA_SEND ds;
                for (int i = 0; i < ds_info.next_size; i++)
                {
                    ds = ds_info.next_link[i];
                    if (ds == null)
                    {
                        ret = -1;
                        break;
                    }
                    ret = setup_S6F1_a_svdata(ref smsg, ds);
                    if (ret < 0)
                    {
                        break;
                    }
                }
            }
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Reads the single one-byte acknowledge code of S6F2 into ack.
        /// </summary>
        public static int DecodeS6F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            int ret = (int)HSMS.D_GetItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref ack, 1);
            if (ret < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Fills minfo from an S6F1; any check or read failure clears minfo and returns -1.
        /// </summary>
        public static int DecodeS6F1(ref DSHMSG smsg, ref TTRACE_DATA minfo)
        {
            int ret = 0;
            minfo.clear();
            String trid = "";
            int trid_int = 0;
            TTRACE_INFO trace_info = new TTRACE_INFO();
            var trid_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_TRID);
            var smpln_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_SMPLN);
            TTRACE_INFO temp;
            // 256-byte scratch area that holds one SV value before it is converted; freed after
            // the loop.
            IntPtr temp_sv = PRILAVEL_Malloc.AllocMem(256, 2850);
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                ret = HSMS.D_GetITEM_LX(ref smsg, 4);
                if (ret < 0)
                {
                    break;
                }
                // Compares smsg.next with the configured TRID format and rejects the message on a
                // mismatch.
                if (smsg.next != trid_format)
                {
                    ret = -1;
                    break;
                }
                if (trid_format == HSMS.ICODE_A)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref trid);
                }
                else
                {
                    ret = HSMS.D_GetItem(ref smsg, trid_format, ref trid_int, 1);
                    if (ret >= 0)
                    {
                        // A numeric TRID becomes its decimal string, e.g. 7 gives "7", so both
                        // formats look up the trace table by string.
                        trid = String.Format("{0}", trid_int);
                    }
                }
                if (ret < 0)
                {
                    break;
                }
                temp = EngAPI.M_TRACE.get_TTRACE_INFO(trid);
                if (temp == null)
                {
                    ret = -1;
                    break;
                }
                minfo.trid = trid;
                ret = HSMS.D_GetItem(ref smsg, smpln_format, ref minfo.smpln, 1);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_A(ref smsg, ref minfo.stime);
                if (ret < 0)
                {
                    break;
                }
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                {
                    break;
                }
                // The message may carry fewer SVs than the trace defines but not more; e.g. a
                // trace with SVIDs 100 and 200 and a message with 3 values fails with -1. The i-th
                // value is read with the format of the trace's i-th SVID.
                int svid_total = (temp.svid_list == null) ? 0 : temp.svid_list.Length;
                if (ret > svid_total)
                {
                    ret = -1;
                    break;
                }
                minfo.count = ret;
                minfo.sv_list = new TTRACE_SV[ret];
                for (int i = 0; i < minfo.count; i++)
                {
                    uint svid = temp.svid_list[i];
                    TV_INFO tv;
                    tv = EngAPI.M_SV.get_TV_INFO(svid);
                    if (tv == null)
                    {
                        ret = -1;
                        break;
                    }
                    // Reads exactly one element of the SV's format into temp_sv, then converts it
                    // to a managed value.
                    ret = HSMS.D_GetItem(ref smsg, tv.format, temp_sv, 1);
                    if (ret < 0)
                    {
                        break;
                    }
                    minfo.sv_list[i] = new TTRACE_SV();
                    minfo.sv_list[i].format = tv.format;
                    minfo.sv_list[i].asize = tv.asize;
                    minfo.sv_list[i].sv = class_data_lib.PtrToFormatData(temp_sv, tv.format, 1, 2851);
                }
                break;
            }
            PRILAVEL_Malloc.FreeMemory(temp_sv);
            if (ret < 0)
            {
                minfo.clear();
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Builds an S6F2 with one 1-byte acknowledge in a 10-byte buffer; returns 0 whatever
        /// D_PutItem reports.
        /// </summary>
        public static int EncodeS6F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 2, 0, 10);
            var ret = HSMS.D_PutItem(ref smsg, (int)HSMS_LIB.FMT_1B, ref ack, 1);
            return 0;
        }
    }
}
