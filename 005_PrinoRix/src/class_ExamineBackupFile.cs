/*
 * Runs one backup check chosen by x and writes the outcome to the log of the given formMain. Index
 * 0 checks the whole backup set under a fixed folder and logs its own result line, adding the
 * error text when the result is negative. Indexes 1 to 11 each call one category check on
 * CYVADOR.EngAPI and pass the result to disp_check_result, which labels it with bkup_file_name.
 * Any other x runs no check and logs a result of 0.
 */
namespace PrinoRix
{
    class class_ExamineBackupFile
    {
        public static void ExamineBackupFile(formMain fm, int x, string bkup_file_name)
        {
            // The buffer is passed by ref so each check can fill it with error text; only case 0
            // logs it, and only when the result is negative.
            string error = "                                  ";
            string path = @"\CyvaDor5\backup0";
            int ret = 0;
            int er = 0;

            switch(x)
            {
            case 0:
                ret = CYVADOR.EngAPI.check_backup_all(path, ref er, ref  error);
                fm.OutLog(" Backup File Check Result = " + ret.ToString());
                if (ret < 0)
                {
                    fm.OutLog("   error backup file = " + error);
                }
                break;
            case 1:
                ret = CYVADOR.EngAPI.check_backup_EC (ref  error);
                break;
            case 2:
                ret = CYVADOR.EngAPI.check_backup_SV (ref  error);
                break;
            case 3:
                ret = CYVADOR.EngAPI.check_backup_DV (ref  error);
                break;
            case 4:
                ret = CYVADOR.EngAPI.check_backup_RP (ref  error);
                break;
            case 5:
                ret = CYVADOR.EngAPI.check_backup_CE (ref  error);
                break;
            case 6:
                ret = CYVADOR.EngAPI.check_backup_PP (ref  error);
                break;
            case 7:
                ret = CYVADOR.EngAPI.check_backup_RCP(ref  error);
                break;
            case 8:
                ret = CYVADOR.EngAPI.check_backup_CAR(ref  error);
                break;
            case 9:
                ret = CYVADOR.EngAPI.check_backup_SUBST(ref  error);
                break;
            case 10:
                ret = CYVADOR.EngAPI.check_backup_PRJ(ref  error);
                break;
            case 11:
                ret = CYVADOR.EngAPI.check_backup_CJ (ref  error);
                break;
            }

            // Case 0 has already logged its result, so only the single-category checks, and any
            // unmatched x, go through disp_check_result.
            if (x != 0)
            {
                disp_check_result(fm, x, ret, bkup_file_name);
            }
        }

        /// <summary>
        /// Writes a blank line, then a line naming bkup_file_name with the numeric result.
        /// </summary>
        private static void disp_check_result(formMain fm, int x, int ei, string bkup_file_name)
        {
            fm.OutLog("");
            fm.OutLog("  check_backup_" + bkup_file_name + "  : result = " + ei.ToString());
        }
    }
}
