/*
 * Saves every CAR record in EngAPI.M_CAR to a backup file. Under class_CAR's mutex, backup_info
 * builds one HSMS message: a 2-item list holding a timestamp string and a list of the encoded
 * records. After releasing the mutex, it shifts the older backup files and writes the message as
 * file index 0. It frees the message at the end in every case.
 */
using System;


namespace CYVADOR
{
    class class_backup_CAR
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            DSHMSG smsg = new DSHMSG();

            int id_count;
            int ret = 0;


            class_CAR.get_mutex();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_CAR, class_backup.F_CAR, 0, BUFF_SIZE);


            DateTime currentTime = DateTime.Now;

            // This format gives 16 digits down to hundredths of a second; for example, 14:30:05.47
            // ends in 14300547.
            string now = currentTime.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, now);

            HSMS.D_PutITEM_L(ref smsg, id_count = EngAPI.M_CAR.get_id_count());

            // Walks the sparse slot array and skips empty slots, decrementing id_count once for
            // each record encoded.
            for (int i = 0; i < EngAPI.M_CAR.max_count && id_count >=0 ; i++)
            {
                if (EngAPI.M_CAR.carid_list[i] == null)
                    continue;

                string carid = EngAPI.M_CAR.carid_list[i];
                TCAR_INFO info = EngAPI.M_CAR.get_TCAR_INFO(carid);


                ret = do_backup_car(ref smsg, info);
                if (ret < 0)
                    break;

                id_count--;
            }

            class_CAR.rls_mutex();

            // The backups are rotated and written only when every record encoded; after a failure
            // the existing files are left as they were.
            if (ret >= 0)
            {
                //첫째, 백업 파일을 shift 한다.
                class_backup.shift_backup_file(class_backup.BE_CAR);

                //백업 파일명을 얻는다. (*.000)
                string filename = class_backup.get_backup_file_name(class_backup.BE_CAR, 0);

                //백업 파일을 저장한다.
                class_backup.write_backup_file(filename, ref smsg);


                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        public static int do_backup_car(ref DSHMSG smsg, TCAR_INFO info)
        {
            return class_CAR_lib.EncodeTCAR_INFO(ref smsg, info);
        }
    }
}
