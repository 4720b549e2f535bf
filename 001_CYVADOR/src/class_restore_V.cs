/*
 * Restores the EC, SV and DV variable groups from their backup files, with one class per group
 * following the same flow. Each class reads its effective backup file into a 64 KB buffer and
 * requires the stored entry count to equal the number of ids EngAPI defines for that group now. It
 * then hands each current id, in get_id_list order, to restore_V.get_v_info, which reads that
 * entry from the message and applies it when flag is nonzero. Each returns 0 when its restore is
 * disabled or no file is named, and -1 on any failure.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Handles BE_EC and checks the file against EngAPI.M_EC.
    /// </summary>
    class class_restore_EC
    {
       public static int BUFF_SIZE = 0x10000;

        public static int restore_info(int flag)
        {
            if(class_backup.get_restore_flag(class_backup.BE_EC) == 0)
                return 0;

            int r = 0;

            int count;

            IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 7050);

            DSHMSG smsg = new DSHMSG();

            smsg.buffer = buff;
        
            string fname;
        
            /* generate real backup file name if there are two backup versions */
            fname = class_backup.get_effective_backup_file(class_backup.BE_EC);

            if(fname == "")
            {
                r = 0;
                goto return_here;
            }

            r = class_restore_lib.read_backup_file(fname, ref smsg);

            if(r < 0)
                goto return_here;

            HSMS.D_InitItemGet(ref smsg);

            int id_count = class_restore_lib.get_id_count(ref smsg);

            if(id_count < 0)
            {
                r = -1;
                goto return_here;
            }            

            // Example: a file stored with 20 entries is rejected when 21 ECs are defined now,
            // before any value is read.
            count = EngAPI.M_EC.get_id_count();

            if(count != id_count)
            {
                r = -1;
                goto return_here;
            }


            UInt32[] ec_i= new UInt32[count];
            
            // Fills ec_i with the current ids. Entry i of the file is restored as the variable
            // with id ec_i[i], so the stored order must match this list.
            EngAPI.M_EC.get_id_list(ec_i, count);         

            for(int i=0;i<count;i++)
            {

                // get_v_info consumes the next entry from smsg; the first negative result stops
                // the loop, so later ids are not processed.
                r = restore_V.get_v_info(ref smsg, ec_i[i], flag);

                if(r < 0)
                    break;
            }

        // Frees the buffer on every path, including when no file is named or the file cannot be
        // read.
        return_here:
            DSH_Malloc.FreeMemory(buff);

            if(r < 0)
                return -1;
            return r;
         }
    }

   /// <summary>
   /// Same flow as class_restore_EC, for BE_SV and checked against EngAPI.M_SV; its id array keeps
   /// the name ec_i.
   /// </summary>
   class class_restore_SV
    {
        public static int BUFF_SIZE = 0x10000;

        public static int restore_info(int flag)
        {
            if(class_backup.get_restore_flag(class_backup.BE_SV) == 0)
                return 0;

            int r = 0;

            int count;

            IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 7050);

            DSHMSG smsg = new DSHMSG();

            smsg.buffer = buff;
        
             string fname;
        
            /* generate real backup file name if there are two backup versions */
            fname = class_backup.get_effective_backup_file(class_backup.BE_SV);

            if(fname == "")
            {
                r = 0;
                goto return_here;
            }

            r = class_restore_lib.read_backup_file(fname, ref smsg);

            if(r < 0)
                goto return_here;

            HSMS.D_InitItemGet(ref smsg);

            int id_count = class_restore_lib.get_id_count(ref smsg);

            if(id_count < 0)
            {
                r = -1;
                goto return_here;
            }            

            // The stored count must equal the number of M_SV ids defined now.
            count = EngAPI.M_SV.get_id_count();

            if(count != id_count)
            {
                r = -1;
                goto return_here;
            }


            UInt32[] ec_i= new UInt32[count];
            
            EngAPI.M_SV.get_id_list(ec_i, count);         

            for(int i=0;i<count;i++)
            {

                r = restore_V.get_v_info(ref smsg, ec_i[i], flag);

                if(r < 0)
                    break;
            }

        return_here:
            DSH_Malloc.FreeMemory(buff);

            if(r < 0)
                return -1;
            return r;
         }
    }

    /// <summary>
    /// Same flow, for BE_DV and checked against EngAPI.M_DV.
    /// </summary>
    class class_restore_DV
    {
       public static int BUFF_SIZE = 0x10000;

        public static int restore_info(int flag)
        {
            if(class_backup.get_restore_flag(class_backup.BE_DV) == 0)
                return 0;

            int r = 0;

            int count;

            IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 7050);

            DSHMSG smsg = new DSHMSG();

            smsg.buffer = buff;
        
             string fname;
        
            /* generate real backup file name if there are two backup versions */
            fname = class_backup.get_effective_backup_file(class_backup.BE_DV);

            if(fname == "")
            {
                r = 0;
                goto return_here;
            }

            r = class_restore_lib.read_backup_file(fname, ref smsg);

            if(r < 0)
                goto return_here;

            HSMS.D_InitItemGet(ref smsg);

            int id_count = class_restore_lib.get_id_count(ref smsg);

            if(id_count < 0)
            {
                r = -1;
                goto return_here;
            }            

            // A mismatch with M_DV's current id count returns -1 without reading any entry.
            count = EngAPI.M_DV.get_id_count();

            if(count != id_count)
            {
                r = -1;
                goto return_here;
            }


            UInt32[] ec_i= new UInt32[count];
            
            EngAPI.M_DV.get_id_list(ec_i, count);         

            for(int i=0;i<count;i++)
            {

                r = restore_V.get_v_info(ref smsg, ec_i[i], flag);

                if(r < 0)
                    break;
            }

        return_here:
            DSH_Malloc.FreeMemory(buff);

            if(r < 0)
                return -1;
            return r;
         }
    }


}
