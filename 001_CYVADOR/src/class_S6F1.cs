/*
 * Builds and parses S6F1 trace data messages and their S6F2 acknowledgements. EncodeS6F1 writes a
 * four-item list of TRID, SMPLN, a time string and a flat value list from a TTRACE_MON, walking
 * data_list record by record and nesting list values recursively. DecodeS6F1 reads the same layout
 * and looks the TRID up in EngAPI.M_TRACE to learn which SVID each flat value belongs to, since
 * the message carries only values. Each value is decoded by decode_trace_sv into DSH_Malloc
 * buffers. On failure EncodeS6F1 frees the message and DecodeS6F1 clears minfo.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S6F1
    {
        public static int BUFF_SIZE = 16384;

        /// <summary>
        /// Forwards the size to TraceMonitor; this class keeps no copy of it.
        /// </summary>
        public static void set_S6F1_MSG_size(int size)
        {
            TraceMonitor.set_MSG_size(size);
        }

        /// <summary>
        /// Appends items to smsg without calling setup_DSHMSG, so the caller must already have set
        /// the message up. Each step runs only if the previous one succeeded.
        /// </summary>
        public static int EncodeS6F1(ref DSHMSG smsg, TTRACE_MON minfo)
        {
            int rv = 0;

            HSMS.D_PutITEM_L(ref smsg, 4);                                                  //L,4
            // TRID goes out as ASCII text when that is the configured format. For any other format
            // it is a number parsed from minfo.trid with Convert.ToInt32, which throws if the
            // string is not an integer.
            int fmt = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_TRID);                                          //get TRID data format
            if (fmt == SECSType.ASCII)
                rv = HSMS.D_PutITEM_A(ref smsg, minfo.trid);                                //A, TRID
            else
            {
                int id = Convert.ToInt32(minfo.trid);
                rv = HSMS.D_PutItem(ref smsg, fmt, ref id, 1);                              //id, TRID
            }

            if (rv >= 0)
            {
                // SMPLN is derived, not stored. For example, sample_no 3, repgsz 5 and curr_r_size
                // 2 give 3*5+2 = 17.
                int data = minfo.sample_no * minfo.repgsz + minfo.curr_r_size;
                fmt = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_SMPLN);
                rv = HSMS.D_PutItem(ref smsg, fmt, ref data, 1);                            //id, SMPLN ( sample_no * repgsz + r_size)
                if (rv >= 0)
                {
                    String tstr = "";
                    DALRODEX_INFO.DT_TIME tm = new DALRODEX_INFO.DT_TIME();                         //define time structure
                    DALRODEX_INFO.GetLocalTime(ref tm);                                         //get local time information
                    // Only the exact config value "YYMMDDHHNNSS" selects make_DateTimeStr12; any
                    // other value uses make_DateTimeStr16.
                    if (EngAPI.config.stime == "YYMMDDHHNNSS")
                        DALRODEX_INFO.make_DateTimeStr12(ref tstr, tm);
                    else
                    {
                        DALRODEX_INFO.make_DateTimeStr16(ref tstr, tm);
                    }
                    rv = HSMS.D_PutITEM_A(ref smsg, tstr);                                  //A, time string
                    if (rv >= 0)
                    {
                        // The declared length counts every cell of the grid, so 4 records of 3
                        // SVIDs declare 12 items. setup_S6F1_record must then write exactly that
                        // many items at this level.
                        rv = HSMS.D_PutITEM_L(ref smsg, minfo.record_count * minfo.svid_count); //L,N=record_count * svid_count
                        if (rv >= 0)
                        {
                            rv = setup_S6F1_record(ref smsg, minfo);
                        }
                    }
                }
            }
            // Any failure in the chain frees smsg, so callers must not send it after -1.
            if (rv < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Writes data_list in record-major order: for each record i, every SVID j from
        /// data_list[j, i]. This keeps one sample's values together. A record_count of 0 writes
        /// nothing and succeeds.
        /// </summary>
        static int setup_S6F1_record(ref DSHMSG smsg, TTRACE_MON minfo)
        {
            TTRACE_DATA_SEND ds_info;

            int rv = 0;

            if (minfo.record_count == 0) //No data to send
            {
                rv = 0;
            }
            else
            {
                for (int i = 0; i < minfo.record_count; i++)
                {
                    for (int j = 0; j < minfo.svid_count; j++)
                    {
                        ds_info = minfo.data_list[j, i];
                        rv = setup_S6F1_a_svdata(ref smsg, ds_info);
                        if (rv < 0)
                        {
                            rv = -1;
                            break;
                        }
                    }
                    if (rv < 0) break;
                }
            }
            if (rv < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Writes one value with ds_info.asize. For a List value it then recurses into next_size
        /// children from next_link, and a null child stops with -1.
        /// </summary>
        static int setup_S6F1_a_svdata(ref DSHMSG smsg, TTRACE_DATA_SEND ds_info)
        {
            TTRACE_DATA_SEND sv;
            int rv = 0;


            rv = HSMS.D_PutItem(ref smsg, ds_info.fmt, ds_info.val_ptr, ds_info.asize);  //V, output sv value
            if (rv < 0)
            {
                rv = -1;
            }
            else
            {
                if (ds_info.fmt != SECSType.List) return 0;
                for (int i = 0; i < ds_info.next_size; i++)
                {
                    sv = ds_info.next_link[i];
                    if (sv == null)
                    {
                        rv = -1;
                        break;
                    }
                    rv = setup_S6F1_a_svdata(ref smsg, sv);
                    if (rv < 0) break;
                }
            }
            if (rv < 0) return -1;
            return 0;
        }

        public static int DecodeS6F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);                                                       //access start site
            int rv = HSMS.D_GetItem(ref smsg, SECSType.Binary, ref ack, 1);                     //B, ack
            if (rv < 0) return -1;
            return 0;
        }

        /// <summary>
        /// Fills minfo from an S6F1 laid out as L,4 of TRID, SMPLN, time and a flat value list. The
        /// TRID must have the configured format and name a trace known to EngAPI.M_TRACE. On any
        /// failure minfo is cleared and -1 returned.
        /// </summary>
        public static int DecodeS6F1(ref DSHMSG smsg, ref TTRACE_DATA minfo)
        {
            int rv = 0;

            string trid = "";
            int id = 0;
            TTRACE_INFO t_info = new TTRACE_INFO();
            int tr_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_TRID);
            int smpln_format = HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_SMPLN);
            minfo.clear();
            nint ptr = DSH_Malloc.AllocMem(1024, 2850);
            HSMS.D_InitItemGet(ref smsg);                                                       //access start site
            rv = HSMS.D_GetITEM_LX(ref smsg, 4);                                                //L, 4 : TRID, SMPLN, TIME, DATALIST
            if (rv >= 0)
            {
                // smsg.next gives the format of the next item, so the TRID type is checked before
                // it is read.
                if (smsg.next != tr_format)                                                     //not TRID type
                {
                    rv = -1;
                }
                else
                {
                    if (tr_format == SECSType.ASCII)
                        rv = HSMS.D_GetITEM_A(ref smsg, ref trid);                              //A : TRID
                    else
                    {
                        // Numeric TRIDs become decimal strings, so the M_TRACE lookup and
                        // minfo.trid always use a string.
                        rv = HSMS.D_GetItem(ref smsg, tr_format, ref id, 1);                    //N : TRID
                        if (rv >= 0)
                            trid = id.ToString();
                    }
                    if (rv >= 0)                                                                //get trid
                    {
                        t_info = EngAPI.M_TRACE.get_TTRACE_INFO(trid);                          //get TTRACE_INFO structure
                        if (t_info == null)
                        {
                            rv = -1;
                        }
                        else
                        {
                            minfo.trid = trid;
                            rv = HSMS.D_GetItem(ref smsg, smpln_format, ref minfo.smpln, 1);        //N : SMPLN
                            if (rv >= 0)
                            {
                                rv = HSMS.D_GetITEM_A(ref smsg, ref minfo.stime);                   //A : time
                                if (rv >= 0)
                                {
                                    rv = HSMS.D_GetITEM_L(ref smsg);                                    //L, N=svids * samples
                                    if (rv >= 0)
                                    {
                                        minfo.count = rv;
                                        minfo.sv_list = new TTRACE_SV[rv];

                                        for (int i = 0; i < minfo.count; i++)                              //get list of svids
                                        {
                                            minfo.sv_list[i] = new TTRACE_SV();
                                            // SVIDs repeat every svid_count values, matching the
                                            // record-major order of EncodeS6F1. With svid_count 3,
                                            // entries 0, 1 and 2 get svid_list[0..2], and entry 3
                                            // gets svid_list[0] again. svid_count must be nonzero
                                            // when values are present.
                                            int n = i % t_info.svid_count;
                                            minfo.sv_list[i].svid = t_info.svid_list[n];
                                            rv = decode_trace_sv(ref smsg, ref minfo.sv_list[i]);
                                            if (rv < 0) { minfo.count = i + 1; break; }     // only the entries made so far are cleared
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            DSH_Malloc.FreeMemory(ptr);
            if (rv < 0)
            {
                minfo.clear();
                return -1;
            }
            return 0;

        }

        /// <summary>
        /// Decodes the value at the current position into vinfo and recurses for lists. A scalar
        /// gets a DSH_Malloc buffer held in vinfo.sv, with asize set from the D_GetItemExt result.
        /// A list stores its length in asize and link_count, then decodes each child into
        /// link_list.
        /// </summary>
        static int decode_trace_sv(ref DSHMSG smsg, ref TTRACE_SV vinfo)
        {
            int rv = 0;

            int fmt = smsg.next;
            int bsize = 0;
            int scale = 0;

            vinfo.format = fmt;
            if (fmt != SECSType.List)
            {
                // The buffer is sized scale + 1 from get_fmt_data_size, and the same size is the
                // read limit.
                rv = HSMS.get_fmt_data_size(ref smsg, ref bsize, ref scale);                // bsize is 'int'format size
                vinfo.sv = DSH_Malloc.AllocMem(scale + 1, 9100);
                rv = HSMS.D_GetItemExt(ref smsg, fmt, vinfo.sv, scale + 1);
                if (rv < 0)
                {
                    DSH_Malloc.FreeMemory(vinfo.sv);
                    return -1;
                }
                vinfo.asize = rv;
                return 0;
            }
            else
            {
                rv = HSMS.D_GetITEM_L(ref smsg);
                if (rv < 0) return -1;
                vinfo.format = fmt;
                vinfo.asize = rv;
                vinfo.link_count = rv;
                // An empty list is valid and leaves link_list unset.
                if (rv == 0) return 0;
                vinfo.link_list = new TTRACE_SV[vinfo.link_count];
                for (int i = 0; i < vinfo.link_count; i++)
                {
                    vinfo.link_list[i] = new TTRACE_SV();
                    rv = decode_trace_sv(ref smsg, ref vinfo.link_list[i]);
                    if (rv < 0) break;
                }
                // If a child fails, every child created so far is disposed and link_list is
                // dropped. The failed list therefore holds no children, and the negative rv
                // reaches the caller.
                if (rv < 0)
                {
                    for (int i = 0; i < vinfo.link_count; i++)
                    {
                        if (vinfo.link_list[i] != null)
                        {
                            vinfo.link_list[i].Dispose();
                            vinfo.link_list[i] = null;
                        }
                    }
                    vinfo.link_list = null;
                }
            }
            return rv;
        }

        /// <summary>
        /// The put result is not checked; 0 is returned in every case.
        /// </summary>
        public static int EncodeS6F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 6, 2, 0, 10);
            HSMS.D_PutItem(ref smsg, SECSType.Binary, ref ack, 1);
            return 0;
        }
    }
}
