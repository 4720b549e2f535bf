/*
 * Saves every control-job record in EngAPI.M_CJ to a backup file under class_CJ's mutex. The
 * layout is a timestamp plus a list of jobs, each an 8-item list: index, state, the objspec flag
 * and text, the objtype flag and text, and cjid, followed by the attributes from
 * class_OBJ_lib.EncodeObjAttr. This is the layout class_CJ_lib.DecodeTCJ_INFO reads. When encoding
 * succeeds, the older files are shifted and the message is written as file index 0.
 */
using System;

namespace CYVADOR
{
    class class_backup_CJ
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            DSHMSG smsg = new DSHMSG();

            int id_count;
            int ret = 0;


            class_CJ.get_mutex();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_CJ, class_backup.F_CJ, 0, BUFF_SIZE);


            DateTime currentTime = DateTime.Now;

            string now = currentTime.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, now);

            HSMS.D_PutITEM_L(ref smsg, id_count = EngAPI.M_CJ.get_id_count());

            // Walks the sparse cjid slot array and skips empty slots, counting id_count down once
            // for each job written.
            for (int i = 0; i < EngAPI.M_CJ.max_count && id_count >=0 ; i++)
            {
                if (EngAPI.M_CJ.cjid_list[i] == null)
                    continue;

                string cjid = EngAPI.M_CJ.cjid_list[i];
                TCJ_INFO info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

                // Only the result of EncodeObjAttr decides whether the loop stops.
                HSMS.D_PutITEM_L(ref smsg, 8);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.index, 1);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.state, 1);

                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.objspec_flag, 1);
                HSMS.D_PutITEM_A(ref smsg, info.objspec);

                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.objtype_flag, 1);
                HSMS.D_PutITEM_A(ref smsg, info.objtype);
                // The cjid comes from the slot list rather than from info, and it is written after
                // objtype and before the attributes.
                HSMS.D_PutITEM_A(ref smsg, cjid);

                ret = class_OBJ_lib.EncodeObjAttr(ref smsg, info);
                if (ret < 0)
                    break;

                id_count--;
            }

            class_CJ.rls_mutex();

            // BE_CJ selects the control job backup set, just as BE_CAR selects carriers and
            // BE_SUBST substrates.
            if (ret >= 0)
            {
                //첫째, 백업 파일을 shift 한다.
                class_backup.shift_backup_file(class_backup.BE_CJ);

                //백업 파일명을 얻는다. (*.000)
                string filename = class_backup.get_backup_file_name(class_backup.BE_CJ, 0);

                //백업 파일을 저장한다.
                class_backup.write_backup_file(filename, ref smsg);


                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            // The message is freed on both paths, after the file write that uses it.
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
 
    }
}
