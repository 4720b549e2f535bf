/*
 * Restores SUBST data from the BE_SUBST backup file when restore is enabled, decoding each entry
 * with class_SUBST_lib.DecodeSubst and applying it only when flag is nonzero. A disabled restore
 * or an empty file name returns 0, and a read or decode failure returns -1.
 */
using System;
namespace CYVADOR
{
    public class class_restore_SUBST
    {
        public static int BUFF_SIZE = 0x10000;

        public static int restore_info(int flag)
        {
            if(class_backup.get_restore_flag(class_backup.BE_SUBST) == 0)
                return 0;

                      
            int r = 0;

            IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 7060);

            DSHMSG smsg = new DSHMSG();

            smsg.buffer = buff;
            string fname;
        
            /* generate real backup file name if there are two backup versions */
            fname = class_backup.get_effective_backup_file(class_backup.BE_SUBST);

            if(fname == "")
            {
                r = 0;
                goto return_here;
            }

            r = class_restore_lib.read_backup_file(fname, ref smsg);

            if(r<0)
                goto return_here;

            HSMS.D_InitItemGet(ref smsg);

            int count = class_restore_lib.get_id_count(ref smsg);

            if(count < 0)
            {
                r = -1;
                goto return_here;
            }            

            for(int i=0;i<count;i++)
            {
                TSUBST_INFO info=new TSUBST_INFO();

                r = class_SUBST_lib.DecodeSubst(ref smsg, ref info);

                if(r < 0)
                    break;


                if(flag!=0)
                {
                    r = class_SUBST_lib.restore_backup_data(info);
                }

                // A failed apply is not checked before the next decode overwrites r, so only the
                // last entry's apply result can make the method return -1.
                info.Dispose();
            }//end-of-for

        // Frees the buffer on every path.
        return_here:
            DSH_Malloc.FreeMemory(buff);

            if(r < 0)
                return -1;
            return r;
        }

    }
}
