/*
 * Writes a TCE_INFO into a message as nested HSMS items, reads it back, and puts restored rp links
 * into the record EngAPI.M_CE already holds. Encode and decode both hold the class_CE lock while
 * they run. Both use the same layout: a three-item list of ceid (U4), name (text), and a list with
 * one two-item list of rp name and rp id per link. The two methods must therefore change together.
 */
using System;

namespace CYVADOR
{
    public class class_CE_lib
    {
        public static int EncodeTCE_INFO(ref DSHMSG smsg, TCE_INFO info)
        {
            int rc = 0;

            class_CE.get_mutex();

            // Each step runs only if the previous one returned a non-negative result, so the first
            // failure stops encoding with rc negative. rpname_list and rpid_list must hold
            // rp_count entries.
            rc = HSMS.D_PutITEM_L(ref smsg, 3);
            if (rc >= 0)
            {
                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.ceid, 1);
                if (rc >= 0)
                {
                    rc = HSMS.D_PutITEM_A(ref smsg, info.name);
                    if (rc >= 0)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, info.rp_count);
                        if (rc >= 0)
                        {
                            for (int i = 0; i < info.rp_count; i++)
                            {
                                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                                if (rc < 0)
                                    break;
                                rc = HSMS.D_PutITEM_A(ref smsg, info.rpname_list[i]);
                                if (rc < 0)
                                    break;
                                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.rpid_list[i], 1);
                                if (rc < 0)
                                    break;
                            }
                        }
                    }
                }
            }

            // The lock is released on every path, because all the nested ifs fall through to here.
            class_CE.rls_mutex();

            if (rc < 0)
            {
                return -1;
            }
            else
            {
                return 0;
            }
        }

        public static int DecodeTCE_INFO(ref DSHMSG smsg, ref TCE_INFO info)
        {
            int rc = 0;

            class_CE.get_mutex();

            // The result of D_GetITEM_L is treated as the list's item count. Anything other than
            // 3, including a negative result, fails the decode.
            rc = HSMS.D_GetITEM_L(ref smsg);
            if (rc != 3)
            {
                rc = -1;
            }
            else
            {
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.ceid, 1);
                if(rc >= 0)
                {
                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.name);
                    if(rc >= 0)
                    {
                        rc = HSMS.D_GetITEM_L(ref smsg);
                        if(rc >= 0)
                        {
                            // The second list's count becomes rp_count. With 0, rpname_list and
                            // rpid_list are not replaced.
                            info.rp_count = rc;
                            if(rc > 0)
                            {
                                info.rpname_list = new String[rc];
                                info.rpid_list = new uint[rc];
                                for(int i = 0; i < info.rp_count; i ++)
                                {
                                    // Each link must be a two-item list, read through D_GetITEM_LX
                                    // with 2.
                                    rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                                    if (rc < 0)
                                        break;
                                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.rpname_list[i]);
                                    if (rc < 0)
                                        break;
                                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.rpid_list[i], 1);
                                    if (rc < 0)
                                        break;
                                }
                            }
                        }
                    }
                }
            }

            class_CE.rls_mutex();

            if (rc < 0)
            {
                // On failure info is cleared, so the caller gets empty ceid, name and rp links
                // instead of a partly filled record.
                info.clear();
                return -1;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Restores only the rp links of a record that already exists; an unknown ceid returns -1
        /// and nothing is created. Name and enabled stay as they are, and no lock is taken. info's
        /// lists must hold rp_count entries.
        /// </summary>
        public static int restore_backup_data(TCE_INFO info)
        {
            TCE_INFO ci = EngAPI.M_CE.get_TCE_INFO(info.ceid);
            if (ci == null)
            {
                return -1;
            }

            int rp_count = ci.rp_count = info.rp_count;
            ci.rpname_list = new String[rp_count];
            ci.rpid_list = new uint[rp_count];
            for (int i = 0; i < rp_count; i ++)
            {
                ci.rpname_list[i] = info.rpname_list[i];
                ci.rpid_list[i] = info.rpid_list[i];
            }

            return 0;
        }
    }
}
