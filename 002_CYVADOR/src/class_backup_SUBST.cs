/*
 * Saves every substrate record in EngAPI.M_SUBST to a backup file. Under class_SUBST's mutex it
 * builds one HSMS message holding a timestamp and a list of records encoded by
 * class_SUBST_lib.EncodeSubst. When every record encodes, it rotates the older backup files and
 * writes the message as file index 0. It frees the message at the end in every case.
 */
using System;

namespace CYVADOR
{
    class class_backup_SUBST
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            DSHMSG smsg = new DSHMSG();

            int id_count;
            int ret = 0;


            class_SUBST.get_mutex();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_SUBST, class_backup.F_SUBST, 0, BUFF_SIZE);


            DateTime currentTime = DateTime.Now;

            string now = currentTime.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, now);

            HSMS.D_PutITEM_L(ref smsg, id_count = EngAPI.M_SUBST.get_id_count());

            // Walks the sparse substid slot array and skips null slots; id_count drops by one for
            // each record encoded.
            for (int i = 0; i < EngAPI.M_SUBST.max_count && id_count >=0 ; i++)
            {
                if (EngAPI.M_SUBST.substid_list[i] == null)
                    continue;

                string substid = EngAPI.M_SUBST.substid_list[i];
                TSUBST_INFO info = EngAPI.M_SUBST.get_TSUBST_INFO(substid);


                ret = do_backup_subst(ref smsg, info);
                if (ret < 0)
                    break;

                id_count--;
            }

            class_SUBST.rls_mutex();

            // A failed encode skips the rotation and the write, which keeps the earlier backups.
            if (ret >= 0)
            {
                //첫째, 백업 파일을 shift 한다.
                class_backup.shift_backup_file(class_backup.BE_SUBST);

                //백업 파일명을 얻는다. (*.000)
                string filename = class_backup.get_backup_file_name(class_backup.BE_SUBST, 0);

                //백업 파일을 저장한다.
                class_backup.write_backup_file(filename, ref smsg);


                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        /// <summary>
        /// Hands the record to class_SUBST_lib.EncodeSubst, and a negative result stops the loop in
        /// backup_info.
        /// </summary>
        public static int do_backup_subst(ref DSHMSG smsg, TSUBST_INFO info)
        {
            return class_SUBST_lib.EncodeSubst(ref smsg, info);
        }
    }
}
