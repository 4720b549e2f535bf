/*
 * Reloads process job entries when the F_PRJ restore flag is set. The backup file is loaded into a
 * 65536-byte unmanaged buffer and get_id_count supplies the entry count. Each TPRJ_INFO is decoded
 * in turn, restored through class_PRJ_lib.restore_backup_data only when flag is nonzero, and then
 * disposed. The result is 0 when the flag is off or the backup file is absent.
 */
using System;
using HSMSdotnet;

namespace CYVADOR
{
    /// <summary>
    /// Restores process job entries from the backup file chosen by get_effective_backup_file(BE_PRJ).
    /// </summary>
    class class_restore_PRJ
    { 
        public static int BUFF_SIZE = 512 * 128;
        public static int restore_info(int flag)
        {
            if (class_backup.get_restore_flag(class_backup.F_PRJ) == 0) return 0;
            int rtn = 0;
            IntPtr buff_ptr = IntPtr.Zero;
            buff_ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 7060);
            DSHMSG smsg = new DSHMSG();
            smsg.buffer = buff_ptr;
            while (true)
            {
                string fname = class_backup.get_effective_backup_file(class_backup.BE_PRJ);
                // An empty name means there is no backup; the result is 0, not an error.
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

                for (int i = 0; i < id_count; i++)
                {
                    var info  = new TPRJ_INFO();
                    rtn = class_PRJ_lib.DecodeTPRJ_INFO(ref smsg,ref info);
                    // A decode failure ends the loop and the result is -1.
                    if (rtn < 0) break;
                    if (flag!=0)
                       rtn = class_PRJ_lib.restore_backup_data(info);
                    info.Dispose();
                }
                break;
            }
            // Reached on every path, so the buffer is always released.
            PRILAVEL_Malloc.FreeMemory(buff_ptr);
            if (rtn < 0) return -1;
            return rtn;
        }
    }
}
