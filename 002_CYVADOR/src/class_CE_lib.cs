/*
 * Converts TCE_INFO to and from an HSMS message body laid out as a 3-item list: CEID as U4, the
 * name as ASCII, and a list of 2-item entries, each an RP name and an RP id. Both codec methods
 * hold class_CE's mutex for the whole operation. They run a while(true) block that executes once,
 * so any failed item breaks straight to the mutex release and the -1 return. restore_backup_data
 * copies the links from a backup record into the record that EngAPI.M_CE holds for the same ceid.
 */
using System;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_CE_lib
    {

        public static int EncodeTCE_INFO(ref DSHMSG smsg, TCE_INFO info)
        {
            int ret = 0;

            class_CE.get_mutex();

            while (true)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, 3);
                if (ret < 0)
                    break;

                //CEID
                ret = HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.ceid, 1);
                if (ret < 0)
                    break;

                //Name
                ret = HSMS.D_PutITEM_A(ref smsg, info.name);
                if (ret < 0)
                    break;

                //The number of linked ACPIDs
                ret = HSMS.D_PutITEM_L(ref smsg, info.rp_count);
                if (ret < 0)
                    break;

                // A break in this loop leaves only the loop; the break that follows then ends the
                // block with ret still negative, so the error still reaches the -1 return.
                for (int i = 0; i < info.rp_count; i++)
                {
                    // Each link is its own 2-item list with the name before the id, the same order
                    // DecodeTCE_INFO reads.
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (ret < 0)
                        break;

                    //RP Name
                    ret = HSMS.D_PutITEM_A(ref smsg, info.rpname_list[i]);
                    if (ret < 0)
                        break;

                    //RP ID
                    ret = HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.rpid_list[i], 1);
                    if (ret < 0)
                        break;
                }

                break;
            }

            class_CE.rls_mutex();

            if (ret < 0)
                return -1;

            return 0;
        }

        public static int DecodeTCE_INFO(ref DSHMSG smsg, ref TCE_INFO info)
        {
            int ret = 0;

            class_CE.get_mutex();


            while (true)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                // The returned value is the list's item count, and anything other than 3 is
                // treated as a malformed body.
                if (ret != 3)
                {
                    ret = -1;
                    break;
                }

                //CEID
                ret = HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.ceid, 1);
                if (ret < 0)
                    break;

                //Name
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.name);
                if (ret < 0)
                    break;


                //The number of linked ACPIDs
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                    break;


                // Here ret is the number of link entries; 2 gives two-element name and id arrays,
                // while 0 sets rp_count to 0 and leaves the existing arrays unchanged.
                info.rp_count = ret;

                //RP 가 없을 수도 있다.
                if (ret > 0)
                {
                    info.rpname_list = new string[ret];
                    info.rpid_list = new UInt32[ret];
                    for (int i = 0; i < info.rp_count; i++)
                    {
                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (ret < 0)
                            break;

                        //RP Name
                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.rpname_list[i]);
                        if (ret < 0)
                            break;

                        //RP ID
                        ret = HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.rpid_list[i], 1);
                        if (ret < 0)
                            break;
                    }
                }
                break;
            }

            class_CE.rls_mutex();

            // A failed read clears the partly filled record, so the caller does not get
            // half-decoded links.
            if (ret < 0)
            {
                info.clear();
                return -1;
            }


            return 0;
        }

        public static int restore_backup_data(TCE_INFO info)
        {
            if (info == null)
                return -1;

            // Returns -1 when no live record exists for info.ceid; otherwise only its link count
            // and arrays are overwritten, and its name, enabled and flag are kept.
            TCE_INFO dst_info = EngAPI.M_CE.get_TCE_INFO(info.ceid);
            if (dst_info == null)
                return -1;

            // One value serves as both the new rp_count and the array length, which keeps the two
            // equal.
            int size = dst_info.rp_count = info.rp_count;
            dst_info.rpname_list = new string[size];
            dst_info.rpid_list = new UInt32[size];

            for (int i = 0; i < size; i++)
            {
                dst_info.rpname_list[i] = info.rpname_list[i];
                dst_info.rpid_list[i] = info.rpid_list[i];
            }
            return 0;
        }
    }
}
