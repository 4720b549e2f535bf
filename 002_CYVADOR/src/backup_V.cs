/*
 * Serialises one variable's backup record into a DSHMSG as nested list items. The record holds the
 * variable's ID, name, format code and value, then either its linked variable IDs or its limit
 * definitions, followed by its event reports and a timestamp. do_backup_v appends the items in a
 * fixed order, so a reader must decode them in that same order. The variable and event parts are
 * written while class_V's mutex is held; put_date_time runs after the mutex is released. Each
 * section stops at the first negative result from an HSMS put, the method then returns -1, and
 * items already appended stay in the message.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    class backup_V
    {
        /// <summary>
        /// Zero value written as an I4 when a format-0 variable has no value pointer.
        /// </summary>
        private static uint zero_data = 0;
        //////////////////////////////////////////////////////////////////////////////////
        // method : do_backup_v()
        //////////////////////////////////////////////////////////////////////////////////
        public static int do_backup_v(ref DSHMSG smsg, TV_INFO info)
        {
            int d = 0, x, ret;
            int ff, sz;
            string s;
            IntPtr ptr;
            byte[] data;

            // ff decides how Value is written and whether links (ff == 0) or limits (any other ff)
            // follow it.
            ff = info.format;
            sz = info.asize;

            // The loop below only breaks and never returns, so every path from here reaches
            // rls_mutex.
            class_V.get_mutex();
            // Runs once; the loop exists so that a failed put can break straight through to the
            // mutex release.
            while (true)
            {
                // <L [7]
                //      <U4 [1]   VID
                //      <A [1]    Name
                //      <U4 [1]   VFMT
                //      <Any [1]  Value
                //      <L [n]        >
                //          <U4 [1]       Link VID
                //      >                           if VFMT = 0 
                //      <L [n]        >
                //          <L [3]        >
                //              <B [1]        LID
                //              <Any[1]       Upper Limit
                //              <Any[1]       Lower Limit
                //          >                        if VFMT > 0
                //      >
                //  >

                d = HSMS.D_PutITEM_L(ref smsg, 7);
                if (d < 0) break;
                d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.vid, 1);
                if (d < 0) break;
                d = HSMS.D_PutITEM_A(ref smsg, info.name);
                if (d < 0) break;
                d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref ff, 1);
                if (d < 0) break;
                // Format 0 always writes Value as a single I4, using zero_data when there is no
                // value pointer.
                if (ff == 0)
                {
                    if (info.value == (IntPtr)0)
                    {
                        d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, ref zero_data, 1);
                    }
                    else
                    {
                        d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, info.value, 1);
                    }
                }
                else if (ff == 61)
                {
                    // Format 61 also writes Value as one I4, read directly from info.value.
                    d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, info.value, 1);
                }
                else
                {
                    // A missing value produces an empty item of format ff; the result of this call
                    // is not stored in d.
                    if (info.value == (IntPtr)0)
                    {
                        HSMS.D_PutItem(ref smsg, ff, (IntPtr)0, 0);
                    }
                    else
                    {
                        // Formats 16 and 17 are read from info.value as an ANSI string. The item
                        // length is that string's byte count from class_str.get_str_byte_length.
                        if ((ff == 16) || (ff == 17))
                        {
                            s = Marshal.PtrToStringAnsi(info.value);
                            d = HSMS.D_PutItem(ref smsg, ff, info.value, class_str.get_str_byte_length(s));
                        }
                        else
                        {
                            // Arrays use the same put call as scalars. The extra steps here copy
                            // size bytes into data, first from info.value and then from the buffer
                            // position ptr.
                            if (info.asize > 1)
                            {
                                // ptr marks the end of the message contents before the item is
                                // appended. size is the element size times the count; for example,
                                // U2 with asize 4 gives 8 bytes.
                                ptr = smsg.buffer + smsg.length;
                                int size = HSMS_LIB.get_data_fmt_size(ff) * info.asize;
                                EngAPI.OutLog("============");
                                string n = HSMS_LIB.get_fmt_name(ff);
                                data = new byte[size];
                                Marshal.Copy(info.value, data, 0, size);
                                EngAPI.OutLog("============");
                                d = HSMS.D_PutItem(ref smsg, ff, info.value, info.asize);
                                Marshal.Copy(ptr, data, 0, size);
                                ret = d;
                            }
                            else
                            {
                                d = HSMS.D_PutItem(ref smsg, ff, info.value, info.asize);
                            }
                        }
                    }
                }
                if (d < 0) break;
                // After Value, format 0 writes the list of linked VIDs and other formats write the
                // list of limits. An empty list is still written as L[0], so the record keeps all
                // seven elements.
                if (ff == 0)
                {
                    if (info.link_v_count == 0)
                    {
                        d = HSMS.D_PutITEM_L(ref smsg, 0);
                    }
                    else
                    {
                        d = HSMS.D_PutITEM_L(ref smsg, info.link_v_count);
                        // Each link VID is one U4 element. The loop stops at the first failed put,
                        // and d carries that failure out.
                        for (x = 0; x < info.link_v_count; x++)
                        {
                            d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.link_vid_list[x], 1);
                            if (d < 0) break;
                        }
                    }
                }
                else
                {
                    if (info.limit == null)
                    {
                        d = HSMS.D_PutITEM_L(ref smsg, 0);
                    }
                    else
                    {
                        // Each limit becomes an L[3] holding the limit ID, the upper bound and the
                        // lower bound.
                        int limit_id_cnt = info.limit.limitid_count;
                        d = HSMS.D_PutITEM_L(ref smsg, limit_id_cnt);
                        for (x = 0; x < limit_id_cnt; x++)
                        {
                            d = HSMS.D_PutITEM_L(ref smsg, 3);
                            if (d < 0) break;
                            d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref info.limit.limitid_list[x].limit_id, 1);
                            if (d < 0) break;
                            // For format 16 the bounds at upperdb and lowerdb are read as ANSI
                            // strings and written as A items.
                            if (ff == 16)
                            {
                                s = Marshal.PtrToStringAnsi(info.limit.limitid_list[x].upperdb);
                                d = HSMS.D_PutITEM_A(ref smsg, s);
                                if (d < 0) break;
                                s = Marshal.PtrToStringAnsi(info.limit.limitid_list[x].lowerdb);
                                d = HSMS.D_PutITEM_A(ref smsg, s);
                                if (d < 0) break;
                            }
                            else
                            {
                                // Other formats write each bound as one element of format ff from
                                // its pointer. OR-ing the two results keeps d negative if either
                                // put fails, because the sign bit survives: -1 | 7 is -1.
                                d = HSMS.D_PutItem(ref smsg, ff, info.limit.limitid_list[x].upperdb, 1);
                                d |= HSMS.D_PutItem(ref smsg, ff, info.limit.limitid_list[x].lowerdb, 1);
                            }
                            if (d < 0) break;
                        }
                    }
                }
                break;
            }
            // The event list is written only if the variable body succeeded.
            if (d >= 0)
            {
                // <L [n] EventRPT
                //      <L [2]
                //          <A [1]   Event Name
                //          <U4 [1]  CEID
                //      >
                // >

                d = HSMS.D_PutITEM_L(ref smsg, info.ce_count);
                if (d >= 0)
                {
                    for (x = 0; x < info.ce_count; x++)
                    {
                        // The L[2] result is overwritten by the name put, so only the name and
                        // CEID puts are checked.
                        d = HSMS.D_PutITEM_L(ref smsg, 2);
                        d = HSMS.D_PutITEM_A(ref smsg, info.ce_name_list[x]);
                        if (d < 0) break;
                        d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.ceid_list[x], 1);
                        if (d < 0) break;
                    }
                }
            }
            class_V.rls_mutex();
            // A failure in either section gives -1, and the timestamp is appended only after both
            // sections succeed.
            if (d < 0) return -1;
            d = put_date_time(ref smsg);
            if (d < 0) return -1;
            return 0;
        }
        //////////////////////////////////////////////////////////////////////////////////
        // method : put_date_time()
        //////////////////////////////////////////////////////////////////////////////////
        public static int put_date_time(ref DSHMSG smsg)
        {
            int d;
            DateTime dt;
            ushort val;

            // Local time is read once, so all eight fields describe the same instant; the year is
            // at most 9999 and fits in a U2.
            dt = DateTime.Now;
            // <L [8]
            //      <U2 [1] Year
            //      <U2 [1] Month
            //      <U2 [1] Day of Week (0 = Sunday)
            //      <U2 [1] Day
            //      <U2 [1] Hour
            //      <U2 [1] Minutes
            //      <U2 [1] Seconds
            //      <U2 [1] Milliseconds
            // >
            d = HSMS.D_PutITEM_L(ref smsg, 8);
            val = (ushort)dt.Year;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Month;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            // DayOfWeek converts to its enum number, from 0 for Sunday to 6 for Saturday.
            val = Convert.ToUInt16(dt.DayOfWeek);
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Day;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Hour;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Minute;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Second;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);
            val = (ushort)dt.Millisecond;
            d |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_U2, ref val, 1);

            // Results are OR-ed, so any negative put leaves d negative and the method returns -1.
            // Otherwise it returns the OR of the non-negative results, which is not necessarily 0.
            if (d < 0) return -1;
            return d;
        }

    }
}
