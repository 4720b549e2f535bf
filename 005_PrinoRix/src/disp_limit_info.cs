/*
 * Writes limit-related structures to DshLog, one labeled and indented line per field.
 * disp_TLIMIT_LIST prints a count and hands each entry to disp_TLIMIT_INFO, while the error and
 * response dumps walk their own nested counted lists. Limit values sit in unmanaged memory, so
 * they are rendered through class_dsh_lib.ptr_to_string_by_format with a format code and an
 * element count of 1.
 */
using PrinoRix;
using class_limit_list   = CYVADOR.TLIMIT_LIST;
using class_limit_info   = CYVADOR.TLIMIT_INFO;
using class_limit_err      = CYVADOR.TLIMIT_ERR_LIST;
using class_limit_data   = CYVADOR.TLIMIT_RSP_LIST;
using class_limit_rsp_list = CYVADOR.TLIMIT_RSP_LIST;

namespace PrinoRix
{
    class disp_limit_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n"); 
        }

        /// <summary>
        /// Loops exactly vid_count times, so limit_list must hold at least that many entries. Each
        /// entry's block is printed by disp_TLIMIT_INFO, which ends with its own blank line.
        /// </summary>
        public static void disp_TLIMIT_LIST( CYVADOR.TLIMIT_LIST info)
        {
            OutLog( "===== TLIMIT_LIST Information =====");
            OutLog( "    vid count  = " + info.vid_count.ToString());
            for (int i = 0; i < info.vid_count; i++)
            {
                CYVADOR.TLIMIT_INFO t = info.limit_list[i];
                disp_TLIMIT_INFO( t);
            }
            OutLog( "");
        }

        public static void disp_TLIMIT_INFO( CYVADOR.TLIMIT_INFO info)
        {
            OutLog( "----- TLIMIT_INFO Class Information -----");
            OutLog( "    vid            = " + info.vid.ToString());
            OutLog( "    limitid count  = " + info.limitid_count.ToString());
            if( info.limitid_count > 0)
            {
                string str;
                for( int i=0; i<info.limitid_count; i++)
                {
                    OutLog("      " + i.ToString() + ". limit id = " + info.limitid_list[i].limit_id.ToString());
                    // Both bounds of every limit id are rendered with the single format held on
                    // the TLIMIT_INFO, so all limit ids of one vid share one data format.
                    str = class_dsh_lib.ptr_to_string_by_format(info.limitid_list[i].upperdb, info.format, 1);
                    OutLog("         upperdb  = " + str);
                    str = class_dsh_lib.ptr_to_string_by_format(info.limitid_list[i].lowerdb, info.format, 1);
                    OutLog("         lowerdb  = " + str);
                }
            }
            OutLog( "");
        }

        public static void disp_TLIMIT_ERR_LIST( CYVADOR.TLIMIT_ERR_LIST info)
        {
            OutLog( "----- TLIMIT_ERR_LIST Class Information -----");
            OutLog( "    vlaack   = " + info.vlaack.ToString());
            OutLog( "    count    = " + info.err_count.ToString());
            for( int i=0; i<info.err_count; i++)
            {
                // A TV_INFO is built from the vid only to print its name beside the number. It is
                // disposed once that vid's limit ids are printed, so one object is created and
                // released for each error entry.
                CYVADOR.TV_INFO v = new CYVADOR.TV_INFO(info.limit_list[i].vid);
                OutLog( "    " + i.ToString() + ". vid    = " + info.limit_list[i].vid.ToString() + "  "+  v.name);
                OutLog( "       lvack  = " + info.limit_list[i].lvack.ToString());
                OutLog( "       idcount= " + info.limit_list[i].lmt_count.ToString());
                // limit_id and limitack are read with the same index j, so they are parallel
                // arrays of lmt_count entries.
                for( int j=0; j<info.limit_list[i].lmt_count; j++)
                {
                    OutLog( "         " + j.ToString() + ". limitid = " + info.limit_list[i].limit_id[j].ToString());
                    OutLog( "            limitack= " + info.limit_list[i].limitack[j].ToString());
                }
                v.Dispose();
            }
        }

        public static void disp_TLIMIT_RSP_LIST( CYVADOR.TLIMIT_RSP_LIST info)
        {
            OutLog( "----- TLIMIT_RSP_LIST Class Information -----");
            OutLog( "    count    = " + info.vid_count.ToString());
            string str;
            for( int i=0; i<info.vid_count; i++)
            {
                OutLog("        " + i.ToString() + ". vid   = " + info.limit_list[i].vid.ToString());
                OutLog("           units = " + info.limit_list[i].units);
                OutLog("           limitid count  = " + info.limit_list[i].limitid_count.ToString());
                // Here the format comes from each list entry, so the max, the min and every
                // upperdb and lowerdb of one vid are decoded with that vid's own format.
                str = class_dsh_lib.ptr_to_string_by_format( info.limit_list[i].limit_max, info.limit_list[i].format, 1);
                OutLog("           limit_max      = " + str);
                str = class_dsh_lib.ptr_to_string_by_format( info.limit_list[i].limit_min, info.limit_list[i].format, 1);
                OutLog("           limit_min      = " + str);
                for( int j=0; j<info.limit_list[i].limitid_count; j++)
                {
                    OutLog("           " + j.ToString() + ". limit id = " + info.limit_list[i].limitid_list[j].limit_id.ToString());
                    str = class_dsh_lib.ptr_to_string_by_format( info.limit_list[i].limitid_list[j].upperdb, info.limit_list[i].format, 1);
                    OutLog("              upperdb  = " + str);
                    str = class_dsh_lib.ptr_to_string_by_format( info.limit_list[i].limitid_list[j].lowerdb, info.limit_list[i].format, 1);
                    OutLog("              lowerdb  = " + str);
                }
            }
        }
    }
}
