/*
 * When the SV restore flag is set, loads the effective SV backup file into a 64 KB tracked buffer
 * and restores each status variable through restore_V.get_v_info. With a nonzero flag the records
 * are applied. The buffer is freed on every path after allocation; an empty path gives 0 and any
 * failure gives -1.
 */
using System;

namespace CYVADOR
{
	class class_restore_SV
    {
		public static int BUFF_SIZE = 1024 * 64;

		public static int restore_info( int flag)
		{
			if (class_backup.get_restore_flag( class_backup.F_SV) == 0){
				return 0;
			}

			int ei = 0;

			{
				IntPtr buff = DSH_Malloc.AllocMem(BUFF_SIZE, 7050);
				DSHMSG smsg;
				smsg = new DSHMSG();
				smsg.buffer = buff;
				
				do {
					string path;
					path = class_backup.get_effective_backup_file(class_backup.BE_SV);

					if (path == ""){
						ei = 0;
						break;
					}

					ei = class_restore_lib.read_backup_file(path, ref smsg);
					if (ei < 0){
						break;
					}
					HSMS.D_InitItemGet(ref smsg);
					int count =  class_restore_lib.get_id_count(ref smsg);
					if (count < 0){
						ei = -1;
						break;
					}

					if (count != EngAPI.M_SV.get_id_count()){
						// load file is fail.
						ei = -1;
						break;
					}

					uint[] id_list = new uint[count];
					EngAPI.M_SV.get_id_list(id_list, count);

					// Records are read in M_SV's id order, and get_v_info rejects a record whose
					// stored id differs.
					int j;
					for (j=0; j<count; j++){
						ei = restore_V.get_v_info(ref smsg, id_list[j] ,flag);
						if (ei < 0){
							break;
						}
					}
				} while(false);
				
				DSH_Malloc.FreeMemory(buff);

				if (ei <0){
					return -1;
				}

				return (ei);
			}	
		}
	}
}
