/*
 * Reloads CE entries when the F_CE restore flag is set, but only if the backup matches the live
 * M_CE table exactly. The entry count must equal the live ID count, and each decoded ceid must
 * equal the live ID at the same position. Matching entries are restored through
 * class_CE_lib.restore_backup_data when flag is nonzero. The result is 0 when the flag is off, no
 * file exists or every entry succeeds, and -1 otherwise.
 */
using System;
using HSMSdotnet;

namespace CYVADOR
{
    class class_restore_CE
    { 
        public static int BUFF_SIZE = 512 * 128;
        public static int restore_info(int flag)
        {
            if (class_backup.get_restore_flag(class_backup.F_CE) == 0) return 0;
            int rtn = 0;
            int ce_count = 0;
            IntPtr buff_ptr = IntPtr.Zero;
            buff_ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 7060);
            DSHMSG smsg = new DSHMSG();
            smsg.buffer = buff_ptr;
            while (true)
            {
                string fname = class_backup.get_effective_backup_file(class_backup.BE_CE);
                if (fname == "")
                {
                    rtn = 0;
                    break;
                }
                rtn = class_restore_lib.read_backup_file(fname, ref smsg);
                if (rtn < 0) break;
                HSMS.D_InitItemGet(ref smsg);

                int id_count = class_restore_lib.get_id_count(ref smsg);
                if (id_count < 0)
                {
                    rtn = -1;
                    break;
                }

                ce_count = EngAPI.M_CE.get_id_count();
                // Example: with 3 live entries, a backup holding 2 entries is rejected before any
                // entry is decoded.
                if (id_count !=ce_count)
                {
                    rtn = -1;
                    break;
                }

                uint[] ce_id = new uint[ce_count];
                EngAPI.M_CE.get_id_list(ce_id, ce_count);
                for (int i = 0; i < ce_count; i++)
                {
                    var info  = new TCE_INFO();
                    rtn = class_CE_lib.DecodeTCE_INFO(ref smsg,ref info);
                    if (rtn < 0) break;
                    // Order matters as well: live IDs {100, 200} accept a backup of 100 then 200
                    // but reject 200 then 100. When flag is nonzero, entries before a mismatch
                    // have already been restored.
                    if (info.ceid != ce_id[i])
                    {
                        rtn = -1;
                        break;
                    }
                    if (flag!=0)
                       rtn = class_CE_lib.restore_backup_data(info);
                    info.Dispose();
                    if (rtn < 0) break;
                }
                break;
            }
            PRILAVEL_Malloc.FreeMemory(buff_ptr);
            if (rtn < 0) return -1;
            return rtn;
        }
    }
}
