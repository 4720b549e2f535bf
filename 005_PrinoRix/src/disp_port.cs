/*
 * Dumps port, port-group, access-mode and error structures to DshLog. Each method prints a header
 * and the scalar fields, copies the list count into loops, prints one numbered block per list
 * entry, and ends with a blank line. Parameter values are unmanaged data decoded by
 * class_dsh_lib.ptr_to_string_by_format.
 */
using PrinoRix;

namespace PrinoRix
{
    class disp_port
    {
        private static void OutLog( string str)
        {
            DshLog.log(str + "\n"); 
        }

        /// <summary>
        /// Each parameter passes its own format and size to the decoder, so one list may mix value
        /// types and element counts. list must hold at least count entries.
        /// </summary>
        public static void disp_TPORT_INFO( CYVADOR.TPORT_INFO info)
        {
            OutLog( "----- TPORT_INFO Class -----");
            OutLog( "    action     = " + info.action);
            OutLog( "    port       = " + info.port.ToString());
            int loops = info.count;


            OutLog( "    para count = " + loops.ToString());
            for( int i=0; i<loops; i++)
            {
                OutLog( "      " + i.ToString() + ". para name = " + info.list[i].name);
                string val = class_dsh_lib.ptr_to_string_by_format(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog( "         para val  = " + val);
            }
            OutLog( "");

        }

        /// <summary>
        /// Same layout as disp_TPORT_INFO, with the group name in place of the port number.
        /// </summary>
        public static void disp_TPORTG_INFO( CYVADOR.TPORTG_INFO info)
        {
            OutLog( "----- TPORTG_INFO Class -----");
            OutLog( "    action     = " + info.action);
            OutLog( "    group name = " + info.name);
            int loops = info.count;

            OutLog( "    para count = " + loops.ToString());
            for( int i=0; i<loops; i++)
            {
                OutLog( "      " + i.ToString() + ". para name = " + info.list[i].name);
                string val = class_dsh_lib.ptr_to_string_by_format(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog( "         para val  = " + val);
            }
            OutLog( "");
        }

        /// <summary>
        /// Entries of list are printed directly with ToString under the label port; no per-port
        /// parameters are shown.
        /// </summary>
        public static void disp_TACCESS_INFO( CYVADOR.TACCESS_INFO info)
        {
            OutLog( "----- TACCESS_INFO Class -----");
            OutLog( "    mode       = " + info.mode);
            int loops = info.count;

            OutLog( "    port count = " + loops.ToString());
            for( int i=0; i<loops; i++)
            {
                OutLog( "      " + i.ToString() + ". port = " + info.list[i].ToString());
            }

            OutLog( "");

        }

        /// <summary>
        /// Prints caack once, then an errcode and errtext pair for each of the err_count entries.
        /// </summary>
        public static void disp_TCACT_ERR_INFO( CYVADOR.TCACT_ERR_INFO info)
        {
            OutLog( "----- TCACT_ERR_INFO Class -----");
            OutLog( "    caack    = " + info.caack.ToString());
            int loops = info.err_count;

            OutLog( "    err count= " + loops.ToString());
            for( int i=0; i<loops; i++)
            {
                OutLog( "      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                OutLog( "         errtext = " + info.err_list[i].errtext);
            }

            OutLog( "");

        }

        /// <summary>
        /// Like disp_TCACT_ERR_INFO, but each error also shows the port it refers to before its
        /// code and text.
        /// </summary>
        public static void disp_TACCESS_ERR_INFO( CYVADOR.TACCESS_ERR_INFO info)
        {
            OutLog( "----- TACCESS_ERR_INFO Class -----");
            OutLog( "    caack    = " + info.caack.ToString());
            int loops = info.err_count;

            OutLog( "    err count= " + loops.ToString());
            for( int i=0; i<loops; i++)
            {
                OutLog( "      " + i.ToString() + ". port    = " + info.err_list[i].port.ToString());
                OutLog( "         errcode = " + info.err_list[i].errcode.ToString());
                OutLog( "         errtext = " + info.err_list[i].errtext);
            }

            OutLog( "");

        }
    }
}
