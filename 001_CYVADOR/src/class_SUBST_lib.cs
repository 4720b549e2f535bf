/*
 * Converts one substrate record between a TSUBST_INFO object and HSMS message items, and saves a
 * record into the substrate store. DecodeSubst reads the fields from smsg in a fixed order, and
 * EncodeSubst writes them in that same order. The record is an 18-element list: index and state as
 * U4 values, eight ASCII strings, seven U4 status codes, and a nested list of location-history
 * entries. Each history entry is a 3-element list of ASCII strings. Each step runs only if the
 * step before it succeeded, so the first negative result ends the walk. A change to the field
 * order in one method has to be made in the other as well. restore_backup_data is independent of
 * the message code and writes a record into EngAPI.M_SUBST keyed by its substid.
 */
using System;
using System.Linq;

namespace CYVADOR
{
    /// <summary>
    /// Holds only static methods and no state, so callers can use it from anywhere without an
    /// instance.
    /// </summary>
    public class class_SUBST_lib
    {
        //  Message to S42SF
        public static int DecodeSubst(ref DSHMSG smsg, ref TSUBST_INFO pinfo)
        {
            // Holds the result of the most recent item read; after the nested reads, only its sign
            // decides whether decoding succeeded.
            int dn = 0;

            // Clearing first means fields the walk never reaches stay at their cleared values
            // rather than keeping data from an earlier use of pinfo.
            pinfo.clear() ;
            
            // The value returned for the outer list header is compared with 18, the number of
            // elements read below. Any other count, or a negative result, becomes -1 and nothing
            // else is read.
            dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, 1);
            if (dn != 18) dn = -1;
            else
            {
                // Each U4 read asks for one element and writes it straight into the pinfo field
                // passed by ref.
                dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.index, 1);
                if (dn >= 0)
                {
                    dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.state, 1);
                    if (dn >= 0)
                    {
                        // Unlike the strings after it, substid must return a value greater than
                        // zero. A result of exactly 0 skips every later field, but dn is not
                        // negative, so the method still returns 0. In that case only index, state
                        // and substid have been filled.
                        dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.substid);
                        if (dn > 0)
                        {           // could be empty cycle
                            // The remaining strings accept any non-negative result, so each of
                            // them may be empty.
                            dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.acquired_id);
                            if (dn >= 0)
                            { 
                                dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.lotid);
                                if (dn >= 0)
                                { 
                                    dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.location);
                                    if (dn >= 0)
                                    { 
                                        dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.source);
                                        if (dn >= 0)
                                        {
                                            dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.destination);
                                            if (dn >= 0)
                                            {
                                                dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.batch_location);
                                                if (dn >= 0)
                                                {
                                                    dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.pos_in_batch);
                                                    if (dn >= 0)
                                                    {
                                                        // Seven U4 status codes follow in the order
                                                        // id_status, material_status, subst_state,
                                                        // proc_state, loc_state, usage, type; the encoder
                                                        // writes the same sequence.
                                                        dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.id_status, 1);
                                                        if (dn >= 0)
                                                        {
                                                            dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.material_status, 1);
                                                            if (dn >= 0)
                                                            {
                                                                dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.subst_state, 1);
                                                                if (dn >= 0)
                                                                {
                                                                    dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.proc_state, 1);
                                                                    if (dn >= 0)
                                                                    {
                                                                        dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.loc_state, 1);
                                                                        if (dn >= 0)
                                                                        {
                                                                            dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.usage, 1);
                                                                            if (dn >= 0)
                                                                            {
                                                                                dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref pinfo.type, 1);
                                                                                if (dn >= 0)
                                                                                {
                                                                                    // The history list header can report any
                                                                                    // non-negative count, including 0; a count of 0
                                                                                    // gives an empty hist_list and the method succeeds.
                                                                                    dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, 1);
                                                                                    if (dn >= 0)
                                                                                    {
                                                                                        int ii = 0;
                                                                                        int dn_count;
                                                                                        // hist_count records the count from the message, not
                                                                                        // the number of entries actually decoded. For
                                                                                        // example, if the header reports 2, the array gets 2
                                                                                        // slots even if the loop later stops early.
                                                                                        dn_count = pinfo.hist_count = dn;
                                                                                        pinfo.hist_list = new TSUBST_LOC_HIST[dn_count];
                                                                                        for (ii = 0; ii < dn_count; ii++)
                                                                                        {
                                                                                            // The entry is created before its items are read, so
                                                                                            // a failed read still leaves an object in this slot.
                                                                                            // Slots after a break stay null.
                                                                                            pinfo.hist_list[ii] = new TSUBST_LOC_HIST();
                                                                                            // Each history entry must itself be a list of
                                                                                            // exactly 3 items. On a mismatch the loop stops. If
                                                                                            // the reported count was non-negative, for example
                                                                                            // 2, dn stays non-negative and the method still
                                                                                            // returns 0.
                                                                                            dn = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, 1);
                                                                                            if (dn != 3)
                                                                                            {
                                                                                                break;
                                                                                            }
                                                                                            // The three history strings are read in the order
                                                                                            // location, time_in, time_out, and a negative result
                                                                                            // on any of them stops the loop.
                                                                                            dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[ii].location);
                                                                                            if (dn < 0) break;
                                                                                            dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[ii].time_in);
                                                                                            if (dn < 0) break;
                                                                                            dn = HSMS.D_GetITEM_A(ref smsg, ref pinfo.hist_list[ii].time_out);
                                                                                            if (dn < 0) break;
                                                                                        }                                                         /* for ii */
                                                                                    }                                                                  /* ITEM_LIST */
                                                                                }                                                                      /* type */
                                                                            }                                                                          /* usage */
                                                                        }                                                                              /* location state */
                                                                    }                                                                                  /* processing state */
                                                                }                                                                                      /* substrate state */
                                                            }                                                                                        /* id status */
                                                        }                                                                                          /* material status */
                                                    }                                                                                              /* position in batch */
                                                }                                                                                                  /* batch location */
                                            }                                                                                                      // destination
                                        }                                                                                                          // source
                                    }                                                                                                              /* location */
                                }                                                                                                                  /* lotid */
                            }                                                                                                                      /* attr.acquired_id */
                        }                                                                                                                          /* empty cycle */
                    }
                }
                // On any negative result, the record is cleared again so that callers never
                // receive a partly decoded record.
                if (dn < 0) pinfo.clear() ; 
            }
            // Every failure collapses to -1, including a wrong outer count (set to -1 above);
            // otherwise the method returns 0.
            if (dn < 0) return (-1);
            return (0);
        }
        //  Message from S42F
        public static int EncodeSubst(ref DSHMSG smsg, TSUBST_INFO pinfo)
        {
            // Starts at 0 and carries each put result; the final sign check turns it into the
            // method's result.
            int dn = 0;

            // Writes the outer list header announcing 18 elements, matching the count DecodeSubst
            // requires. Only a negative result counts as failure here.
            dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, 18);
            if (dn < 0) dn = -1;
            else
            {
                // The U4 fields are passed by ref to the put call, but pinfo is a local parameter,
                // so reassigning it inside this method would not affect the caller's variable.
                dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.index, 1);
                if (dn >= 0)
                {
                    dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.state, 1);
                    if (dn >= 0)
                    {
                        // As in decoding, substid must produce a result greater than zero. A
                        // result of 0 skips every later field and still returns 0, so the message
                        // then holds fewer elements than the header announced.
                        dn = HSMS.D_PutITEM_A(ref smsg, pinfo.substid);
                        if (dn > 0)
                        {           // could be empty
                            // The remaining strings accept any non-negative result, so empty
                            // strings are written as they are.
                            dn = HSMS.D_PutITEM_A(ref smsg, pinfo.acquired_id);
                            if (dn >= 0)
                            {
                                dn = HSMS.D_PutITEM_A(ref smsg, pinfo.lotid);
                                if (dn >= 0)
                                {
                                    dn = HSMS.D_PutITEM_A(ref smsg, pinfo.location);
                                    if (dn >= 0)
                                    {
                                        dn = HSMS.D_PutITEM_A(ref smsg, pinfo.source);
                                        if (dn >= 0)
                                        {
                                            dn = HSMS.D_PutITEM_A(ref smsg, pinfo.destination);
                                            if (dn >= 0)
                                            {
                                                dn = HSMS.D_PutITEM_A(ref smsg, pinfo.batch_location);
                                                if (dn >= 0)
                                                {
                                                    dn = HSMS.D_PutITEM_A(ref smsg, pinfo.pos_in_batch);
                                                    if (dn >= 0)
                                                    {
                                                        // The U4 status fields are written in the same order
                                                        // DecodeSubst reads them.
                                                        dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.id_status, 1);
                                                        if (dn >= 0)
                                                        {
                                                            dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.material_status, 1);
                                                            if (dn >= 0)
                                                            {
                                                                dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.subst_state, 1);
                                                                if (dn >= 0)
                                                                {
                                                                    dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.proc_state, 1);
                                                                    if (dn >= 0)
                                                                    {
                                                                        dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.loc_state, 1);
                                                                        if (dn >= 0)
                                                                        {
                                                                            dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.usage, 1);
                                                                            if (dn >= 0)
                                                                            {
                                                                                dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref pinfo.type, 1);
                                                                                if (dn >= 0)
                                                                                {
                                                                                    // The history list header uses hist_count, so
                                                                                    // hist_list must hold at least hist_count non-null
                                                                                    // entries. Otherwise the loop below would index past
                                                                                    // the array or dereference a null slot.
                                                                                    dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, pinfo.hist_count);
                                                                                    if (dn >= 0)
                                                                                    {         // location histrory
                                                                                        int ii = 0;
                                                                                        for (ii = 0; ii < pinfo.hist_count; ii++)
                                                                                        {
                                                                                            // Each history entry opens with a 3-element list
                                                                                            // header. If the returned value is not 3 the loop
                                                                                            // stops, but the method returns 0 unless that value
                                                                                            // is negative.
                                                                                            dn = HSMS.D_PutItem(ref smsg, HSMS.ICODE_L, System.IntPtr.Zero, 3);
                                                                                            if (dn != 3)
                                                                                            {
                                                                                                break;
                                                                                            }
                                                                                            // Writes location, time_in and time_out in the order
                                                                                            // the decoder expects them.
                                                                                            dn = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[ii].location);
                                                                                            if (dn < 0) break;
                                                                                            dn = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[ii].time_in);
                                                                                            if (dn < 0) break;
                                                                                            dn = HSMS.D_PutITEM_A(ref smsg, pinfo.hist_list[ii].time_out);
                                                                                            if (dn < 0) break;
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }                                          // error
                                    }                                              // error
                                }                                                  // error
                            }                                                      // error
                        }        /* not empty cycle */
                    }
                }                /* error */
            }
            // Any negative put result becomes -1, and everything else is reported as 0.
            if (dn < 0) return (-1);
            return (0);
        }

        //----------------------------------------------------------------------------
        // restore backup_data
        //  return 0 ... OK
        //  return -1 .. ERROR

        public static int restore_backup_data(TSUBST_INFO info)
        {
            // Receives the store's result; only its sign is checked at the end.
            int ret = 0;
            TSUBST_INFO exist_info;

            // Looks up whether a record with the same substid is already held, so that the
            // existing entry can be reset before it is overwritten.
            exist_info = EngAPI.M_SUBST.get_TSUBST_INFO(info.substid);

            if (exist_info != null)
            {
                // Only the existing entry is cleared. Both branches then store info under the same
                // key with the same call, so the stored result does not depend on whether a record
                // existed.
                exist_info.clear();
                ret = EngAPI.M_SUBST.set(info.substid, info);
            }
            else
            {
                ret = EngAPI.M_SUBST.set(info.substid, info);
            }

            // Any negative result from the store becomes -1; zero or a positive result becomes 0.
            if (ret < 0) return (-1);
            return (0);
        }


    }
}
