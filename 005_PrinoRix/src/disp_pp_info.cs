/*
 * Prints process-program structures to DshLog: a program's ppid and body, an inquiry's ppid and
 * length, a list of ppids, and a per-ppid list of errors. Each method writes a header and its
 * fields, and every method except disp_TPP_INFO ends with a closing blank line.
 */
using PrinoRix;


namespace PrinoRix
{
    class disp_pp_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// disp_class_PP and disp_TPP_INFO print the same TPP_INFO fields. This one indents by four
        /// spaces instead of three and adds a trailing blank line.
        /// </summary>
        public static void disp_class_PP( CYVADOR.TPP_INFO info)
        {
            OutLog( "----- class_PP Class Infromation -----");
            OutLog( "    ppid    = " + info.ppid);
            OutLog( "    ppbody  = " + info.ppbody);
            OutLog( "");

        }

        public static void disp_TPPINQ_INFO( CYVADOR.TPPINQ_INFO info)
        {
            OutLog( "----- TPPINQ_INFO Class Information -----");
            OutLog( "    ppid   = " + info.ppid);
            OutLog( "    length = " + info.length.ToString());
            OutLog( "");

        }

        public static void disp_DshStrList( CYVADOR.TPPID_LIST info)
        {
            OutLog( "----- DshStrList Class Infromation -----");
            OutLog( "    count   = " + info.count.ToString());
            for( int i=0; i<info.count; i++)
            {
                OutLog( "      " + i.ToString() + ". " + info.ppid_list[i]);
            }
            OutLog( "");
        }

        /// <summary>
        /// ackc7a, seqnum and errw7 are read from the same err_list entry, one block per error up
        /// to err_count.
        /// </summary>
        public static void disp_TPP_PVS_LIST( CYVADOR.TPP_PVS_LIST list)
        {
            OutLog( "----- DshPSVList Class Infromation -----");
            OutLog( "    ppid    = " + list.ppid);
            OutLog( "    count   = " + list.err_count.ToString());
            for( int i=0; i<list.err_count; i++)
            {
                OutLog( "      " + i.ToString() + ". ackc7a = " + list.err_list[i].ackc7a.ToString());
                OutLog( "         seqnum = " + list.err_list[i].seqnum.ToString());
                OutLog( "         errw7  = " + list.err_list[i].errw7);
            }
            OutLog( "");
        }

        public static void disp_TPP_INFO( CYVADOR.TPP_INFO info)
        {
            OutLog( "----- PP Information -----");
            OutLog( "   ppid   = " + info.ppid);
            OutLog( "   ppbody = " + info.ppbody);
        }

    }
}
