/*
 * Writes a starter configuration file of key = value lines. make_default_conf_file opens the
 * writer, passes it to one of three private writers chosen by type, and then closes it. The
 * helpers therefore only append lines and never open or close the file. Each layout starts with a
 * comment line naming conf_file and then writes fixed keys with constant values.
 */
using System.IO;
using System.Windows.Forms;

namespace CalvoNor
{
    class class_default_file
    {
        /// <summary>
        /// Type 0 writes the host file, 1 the cyvador4 equipment file, and any other value falls
        /// through to the cyvador3 layout. An existing file at conf_file is overwritten.
        /// </summary>
        public static void make_default_conf_file(int type, string conf_file)
        {
            // StreamWriter(string) writes UTF-8 and throws DirectoryNotFoundException if the
            // folder does not exist.
            StreamWriter strmW = new StreamWriter(conf_file);

            switch (type)
            {
                case 0:
                    make_dshgemlib_cnf(strmW, conf_file);
                    break;

                case 1:
                    make_cyvador4_cnf(strmW, conf_file);
                    break;

                default:
                    make_cyvador3_cnf(strmW, conf_file);
                    break;
            }

            // Close flushes the buffered lines; without it the file may be left empty or cut
            // short.
            strmW.Close();
        }
        /// <summary>
        /// Host layout, the only one that writes COMM_SIDE.
        /// </summary>
        static void make_dshgemlib_cnf(StreamWriter strmW, string conf_file)
        {
            // conf_file is embedded as passed, so a full path appears in the header line.
            strmW.WriteLine("//----- " + conf_file + " - Host Config File -----------------------");
            strmW.WriteLine("LOG_PATH         = c:\\dshgemlib\\log0");
            // The \t escapes put tab characters between the key and '=' on the LOG_MODE and
            // LOG_LIFE lines, while the other lines pad with spaces.
            strmW.WriteLine("LOG_MODE \t\t = daily");
            strmW.WriteLine("LOG_LIFE\t     = 6");
            strmW.WriteLine("LOG_SIZE         = 100000");
            strmW.WriteLine("BKUP_PATH        = c:\\dshgemlib\\backup0");
            // The doubled backslashes are C# escapes; the file gets single backslashes.
            strmW.WriteLine("INFO_FILE        = c:\\dshgemlib\\cnf\\eqinfo.fil"); 
            strmW.WriteLine("INFO_BACKUP      = 1");
            // The count lines from PP_COUNT to TRACE_COUNT hold the same values in the host and
            // cyvador4 layouts.
            strmW.WriteLine("PP_COUNT         = 100");
            strmW.WriteLine("FPP_COUNT        = 64");
            strmW.WriteLine("RCP_COUNT        = 200");
            strmW.WriteLine("CAR_COUNT        = 80");
            strmW.WriteLine("CAR_CAPACITY     = 80");
            strmW.WriteLine("SUBST_COUNT      = 250");
            strmW.WriteLine("CJ_COUNT         = 32");
            strmW.WriteLine("PRJ_COUNT        = 30");
            strmW.WriteLine("TRACE_COUNT      = 28");
            strmW.WriteLine("SPOOL_PATH       = c:\\dshgemlib\\spool0");
            strmW.WriteLine("COMM_SIDE        = HOST");
            strmW.WriteLine("COMM_PORT        = 1");
            strmW.WriteLine("COMM_DEVICE      = 1");
            strmW.WriteLine("S1F13_SEND       = 2");
            strmW.WriteLine("RP_LISTV         = 1");
        }

        /// <summary>
        /// Same keys and counts as the host layout except the cyvador4 paths and no COMM_SIDE line.
        /// </summary>
        static void make_cyvador4_cnf(StreamWriter strmW, string conf_file)
        {
            // Only the header label, the folder in the paths and the missing COMM_SIDE line differ
            // from the host layout.
            strmW.WriteLine("//----- " + conf_file + " - Equipment Config File -----------------------");
            strmW.WriteLine("LOG_PATH         = c:\\cyvador4\\log");
            strmW.WriteLine("LOG_MODE \t\t = daily");
            strmW.WriteLine("LOG_LIFE\t     = 6");
            strmW.WriteLine("LOG_SIZE         = 100000");
            strmW.WriteLine("BKUP_PATH        = c:\\cyvador4\\backup");
            strmW.WriteLine("INFO_FILE        = c:\\cyvador4\\cnf\\eqinfo.fil");
            strmW.WriteLine("INFO_BACKUP      = 1");
            strmW.WriteLine("PP_COUNT         = 100");
            strmW.WriteLine("FPP_COUNT        = 64");
            strmW.WriteLine("RCP_COUNT        = 200");
            strmW.WriteLine("CAR_COUNT        = 80");
            strmW.WriteLine("CAR_CAPACITY     = 80");
            strmW.WriteLine("SUBST_COUNT      = 250");
            strmW.WriteLine("CJ_COUNT         = 32");
            strmW.WriteLine("PRJ_COUNT        = 30");
            strmW.WriteLine("TRACE_COUNT      = 28");
            strmW.WriteLine("SPOOL_PATH       = c:\\cyvador4\\spool");
            // The last four lines are identical in all three layouts.
            strmW.WriteLine("COMM_PORT        = 1");
            strmW.WriteLine("COMM_DEVICE      = 1");
            strmW.WriteLine("S1F13_SEND       = 2");
            strmW.WriteLine("RP_LISTV         = 1");
        }
        /// <summary>
        /// The cyvador3 layout adds engine, shared memory, IPC and log keys, quotes its string
        /// values, and uses CAR_CAPACITY 25 instead of 80.
        /// </summary>
        static void make_cyvador3_cnf(StreamWriter strmW, string conf_file)
        {
            strmW.WriteLine("//----- " + conf_file + " - Equipment Config File -----------------------");
            // ENG_PATH and ENG_FILE come before LOG_PATH here, so the key order differs from the
            // other two layouts.
            strmW.WriteLine("ENG_PATH         = c:\\cyvador3\\bin");
            strmW.WriteLine("ENG_FILE         = c:\\cyvador3\\bin\\CyvaDor.exe");
            strmW.WriteLine("LOG_PATH         = c:\\cyvador3\\log");
            strmW.WriteLine("LOG_MODE \t\t = daily");
            strmW.WriteLine("LOG_LIFE\t     = 6");
            strmW.WriteLine("LOG_SIZE         = 100000");
            strmW.WriteLine("BKUP_PATH        = c:\\cyvador3\\backup");
            strmW.WriteLine("INFO_FILE        = c:\\cyvador3\\cnf\\eqinfo.fil");
            strmW.WriteLine("INFO_BACKUP      = 1");
            strmW.WriteLine("PP_COUNT         = 100");
            strmW.WriteLine("FPP_COUNT        = 64");
            strmW.WriteLine("RCP_COUNT        = 200");
            strmW.WriteLine("CAR_COUNT        = 80");
            strmW.WriteLine("CAR_CAPACITY     = 25");
            strmW.WriteLine("SUBST_COUNT      = 250");
            strmW.WriteLine("CJ_COUNT         = 32");
            strmW.WriteLine("PRJ_COUNT        = 30");
            strmW.WriteLine("TRACE_COUNT      = 28");
            strmW.WriteLine("SPOOL_PATH       = c:\\cyvador3\\spool");
            // These keys use a single space before '=' instead of the column padding above.
            strmW.WriteLine("SHMFILE = \"eng3shm.shm\"");
            strmW.WriteLine("SHMNAME = \"eng3shm\"");
            strmW.WriteLine("COMMDEF = \"comm.def\"");
            // Inside the quoted value the escapes also give single backslashes, so the file
            // contains a quoted path ending in log\engapp.log.
            strmW.WriteLine("APPLOG  = \"c:\\cyvador3\\log\\engapp.log\"");
            strmW.WriteLine("APPLOG_ON = 1");
            strmW.WriteLine("ENGLOG  = \"c:\\cyvador3\\log\\eng3.log\"");
            strmW.WriteLine("ENGLOG_ON = 1");
            strmW.WriteLine("IPC_APP1 = \"eng3_to_app\"");
            strmW.WriteLine("IPC_ENG1 = \"app_to_eng3\"");
            strmW.WriteLine("IPC_TIMEOOUT = 15");
            // COMM_PORT, COMM_DEVICE, S1F13_SEND and RP_LISTV close every layout with the same
            // values: 1, 1, 2 and 1.
            strmW.WriteLine("COMM_PORT        = 1");
            strmW.WriteLine("COMM_DEVICE      = 1");
            strmW.WriteLine("S1F13_SEND       = 2");
            strmW.WriteLine("RP_LISTV         = 1");
        }

    }
}
