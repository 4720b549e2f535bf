/*
 * Dumps process-job structures to DshLog: full job details, dequeued job ids, single and multiple
 * job error replies, job states, and job commands with their parameters. Every method has the same
 * shape: a header, the scalar fields, then numbered entries for each counted list, bounded by the
 * count field printed just before it. The using aliases let disp_class_PRJ take class_prj_info,
 * which is CYVADOR.TPRJ_INFO.
 */
using PrinoRix;
using class_prj_info   = CYVADOR.TPRJ_INFO;
using class_prj_deq    = CYVADOR.TPRJ_DEQ_INFO;
using class_prj_err    = CYVADOR.TPRJ_ERR_INFO;
using class_mprj_err   = CYVADOR.TMPRJ_ERR_INFO;
using class_prj_state_list = CYVADOR.TPRJ_STATE_LIST;
using class_prj_cmd = CYVADOR.TPRJ_CMD_INFO;



namespace PrinoRix
{
    class disp_prj_info
    {
        private static void OutLog( string str)
        {
            DshLog.log(str + "\n");
        }

        #region disp_class_PRJ
        /// <summary>
        /// Prints three independent lists, each bounded by its own count: carrier ids from
        /// car_list, entries of mid_list, and pause event ids from pause_ceid_list. The recipe id
        /// is read from the nested rcp_info, not from the job itself.
        /// </summary>
        public static void disp_class_PRJ( class_prj_info info)
        {
            OutLog( "----- class_PRJ Class Information -----");
            OutLog( "    prjid          = " + info.prjid);
            OutLog( "    state          = " + info.state.ToString());
            OutLog( "    mf             = " + info.mf.ToString());
            OutLog( "    carid_count    = " + info.car_count.ToString());
            for( int i=0; i<info.car_count; i++)
            {
                OutLog( "       " + i.ToString() + ". " + info.car_list[i].carid);
            }
            OutLog( "    mid_count      = " + info.mid_count.ToString());
            for( int i=0; i<info.mid_count; i++)
            {
                OutLog( "       " + i.ToString() + ". " + info.mid_list[i]);
            }

            OutLog( "    prrecipemethod = " + info.prrecipemethod.ToString());
            OutLog( "    rcpid          = " + info.rcp_info.rcpid);
            OutLog( "    prprocessstart = " + info.prprocessstart.ToString());
            OutLog( "    ceid_count     = " + info.ceid_count.ToString());
            for( int i=0; i<info.ceid_count; i++)
            {
                OutLog( "       " + i.ToString() + ". " + info.pause_ceid_list[i].ToString());
            }

            OutLog( "");

        }
        #endregion disp_class_PRJ

        #region disp_TPRJ_DEQ_INFO.cs
        public static void disp_TPRJ_DEQ_INFO( CYVADOR.TPRJ_DEQ_INFO info)
        {
            OutLog( "----- TPRJ_DEQ_INFO Class Information -----");
            OutLog( "    id count = " + info.prj_count.ToString());
            for( int i=0; i<info.prj_count; i++)
            {
                OutLog( "      " + i.ToString() + ". " + info.prj_list[i]);
            }
            OutLog( "");
        }
        #endregion disp_TPRJ_DEQ_INFO.cs

        #region disp_TPRJ_ERR_INFO.cs

        /// <summary>
        /// func is the stream 16 function number put into the header, so func 6 gives "S16F6", and
        /// only that function also prints prjid. acka is written as the literal true or false.
        /// </summary>
        public static void disp_TPRJ_ERR_INFO( int func, CYVADOR.TPRJ_ERR_INFO info)
        {
            OutLog( "----- TPRJ_ERR_INFO Class - S16F" + func.ToString() + " -----");
            if( func == 6)
            {
                OutLog( "    prjobid   = " + info.prjid);
            }
            if( info.acka) OutLog( "    acka      = true");
            else OutLog( "    acka      = false");

            // When err_count is zero, only the count line is printed before the closing blank
            // line.
            int count = info.err_count;
            OutLog( "    err_count = " + count.ToString());
            if( count > 0)
            {
                for( int i=0; i<count; i++)
                {
                    OutLog( "      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                    OutLog( "         errtext = " + info.err_list[i].errtext);
                }
            }

            OutLog( "");

        }
        #endregion disp_TPRJ_ERR_INFO.cs


        #region disp_TMPRJ_ERR_INFO.cs

        /// <summary>
        /// Prints the affected job ids first, then acka, then the errors. The errors sit one level
        /// deeper than in TPRJ_ERR_INFO and are reached through info.err_list.err_list, while their
        /// count is read from info.err_count.
        /// </summary>
        public static void disp_TMPRJ_ERR_INFO( int func, CYVADOR.TMPRJ_ERR_INFO info)
        {
            int count;

            OutLog( "----- TMPRJ_ERR_INFO Class - S16F" + func.ToString() + " -----");

            count = info.prj_count;
            OutLog( "    prj_count = " + count.ToString());

            for( int i=0; i<count; i++)
            {
                OutLog( "      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
            }

            if( info.acka) OutLog( "    acka      = true");
            else OutLog( "    acka      = false");

            count = info.err_count;
            OutLog( "    err_count = " + count.ToString());

            for( int i=0; i<count; i++)
            {
                OutLog( "      " + i.ToString() + ". errcode = " + info.err_list.err_list[i].errcode.ToString());
                OutLog( "         errtext = " + info.err_list.err_list[i].errtext);
            }
            OutLog( "");

        }
        #endregion disp_TMPRJ_ERR_INFO.cs

        #region disp_TPRJ_STATE_LIST.cs

        /// <summary>
        /// Each entry of prj_state_list supplies both the job id and its state; count bounds the
        /// loop.
        /// </summary>
        public static void disp_TPRJ_STATE_LIST( CYVADOR.TPRJ_STATE_LIST info)
        {
            int count;

            OutLog( "----- TPRJ_STATE_LIST Class -----");

            count = info.count;
            OutLog( "   count      = " + count.ToString());

            for( int i=0; i<count; i++)
            {
                OutLog( "      " + i.ToString() + ".prjid   = " + info.prj_state_list[i].prjid);
                OutLog( "        state   = " + info.prj_state_list[i].state.ToString());
            }
            OutLog( "");

        }
        #endregion disp_TPRJ_STATE_LIST.cs

        #region disp_TPRJ_CMD_INFO.cs

        /// <summary>
        /// Prints the job id and command, then each command parameter. Each parameter carries its
        /// own value format and element count, and both are passed to ptr_to_string_by_format, so
        /// values of different types can appear in one list.
        /// </summary>
        public static void disp_TPRJ_CMD_INFO( CYVADOR.TPRJ_CMD_INFO info)
        {
            OutLog( "----- TPRJ_CMD_INFO Class -----");
            OutLog( "    prjobid  = " + info.prjid);
            OutLog( "    command  = " + info.cmd);
            OutLog( "    cp count = " + info.count.ToString());

            for( int i=0; i<info.count; i++)
            {
                OutLog( "      " + i.ToString() + ". cpname = " + info.list[i].cpname);
                string str = class_dsh_lib.ptr_to_string_by_format(info.list[i].cpval, info.list[i].cpval_fmt, info.list[i].cpval_size);
                OutLog( "         cpval  = " + str);
            }
            OutLog( "");

        }
        #endregion disp_TPRJ_CMD_INFO.cs

    }
}
