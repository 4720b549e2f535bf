/*
 * Loads a list of simulated jobs from a file into the static sim_job_list and passes each job to
 * the engine setup routines in class_setting. JOB_setup_job_list must run first: it counts the
 * jobs, allocates the list, fills it and logs it. JOB_set_info_on_engine then pushes every job
 * through the car, recipe, project and control-job setup steps. The JOB_get_* accessors read
 * single fields of one job by index, returning 0 on success or -1 for an index outside job_count.
 */
using System.Collections.Generic;
using System.IO;

namespace ElriVan
{
    /// <summary>
    /// Holds the size limits, message-mode codes and value types that describe one job and the
    /// whole job list.
    /// </summary>
    public class class_struct
    {
        public const int MAX_NAME_LEN = 81;
        public const int BUF_SIZE = 10000;
        public const int K_MAX_SLOT = 25;
        public const int K_MAX_PARA = 10;
        public const int K_CAPACITY = 25;

        public const int rcp_msg_mode_PP = 0;
        public const int rcp_msg_mode_FPP = 1;
        public const int rcp_msg_mode_RCP = 2;

        public const int prj_msg_mode_PRJ = 0;
        public const int prj_msg_mode_MPRJ = 1;

        public const uint CE_CJobDeleted = 0x3dd3;

        /// <summary>
        /// A recipe parameter as a name/value string pair; print_job_list skips entries whose name
        /// is null.
        /// </summary>
        public struct TTRCP_PARA
        {
            public string name;
            public string value;
        };
        public struct TTFPP_CCODE
        {
            public string ccode;
            public int para_count;
            public string[] para;
        };
        public struct TTSLOT_INFO
        {
	        public int slotid;
            public string mid;
            public string substid;
            public string location;
        };
        /// <summary>
        /// One job: the carrier, its slots, its control job, project and recipe ids, the recipe
        /// body and its parameters. The arrays are references, so copying the struct still shares
        /// slot_info, rcp_para and fpp_ccode.
        /// </summary>
        public struct TTJOB_INFO
        {
            public string carid;
            public int port;
            public string usage;
            public string location;
            public TTSLOT_INFO[] slot_info;
            public string ControlJobId;
            public string prjid;
            public string rcpid;
            public string RecipeBody;
            public int para_count;
            public int para_index;
            public TTRCP_PARA[] rcp_para;
            public int ccode_count;
            public TTFPP_CCODE[] fpp_ccode;
        };

        /// <summary>
        /// job_count is the bound every JOB_get_* accessor checks, and it is separate from
        /// dsh_job_list.sim_job_count.
        /// </summary>
        public struct TTSIM_JOB_LIST
        {
            public int job_count;
            public int job_index;
            public TTJOB_INFO[] job_list;
        };
    };

    public class dsh_job_list
    {
        /// <summary>
        /// Mutable copy with the same value, 10, as class_struct.K_MAX_PARA; the two can drift
        /// apart if this one is reassigned.
        /// </summary>
        public static int K_MAX_PARA = 10;

        /// <summary>
        /// As a static int with no initializer this starts at 0, which equals prj_msg_mode_PRJ.
        /// </summary>
        public static int prj_mode; //prj_msg_mode_PRJ

        /// <summary>
        /// A value-type struct held in a static field, so its default job_count is 0 until it is
        /// assigned.
        /// </summary>
        public static class_struct.TTSIM_JOB_LIST sim_job_list = new class_struct.TTSIM_JOB_LIST();

        public static int sim_job_count;

        public static int rcp_mode = class_struct.rcp_msg_mode_RCP; //rcp_msg_mode_PP = 0, rcp_msg_mode_FPP = 1,  rcp_msg_mode_RCP = 2
     
        /// <summary>
        /// Returns the job count read from the file, or -1 when the file holds no jobs or
        /// make_job_list fails; errstr is reset to empty first and receives any message from
        /// class_setting. Both log files are created in the working directory and overwritten on
        /// each call.
        /// </summary>
        public static int JOB_setup_job_list(string file, ref string errstr)
        {
            int rc;
            int n;

            StreamWriter log2;
            log2 = new StreamWriter("job_setXX.log");
            log2.WriteLine("fname = " + file);
            log2.Flush();
        
            StreamWriter log;
            log = new StreamWriter("setup_job_list.log");
            log.WriteLine("fname = " + file);
            log.Flush();

            errstr = "";
            // sim_job_count is set before parsing; free_job_list sets it back to 0 if make_job_list
            // fails.
            sim_job_count = n = class_setting.get_no_of_job(file, ref errstr);
            log2.WriteLine("sim_obj_count = " + sim_job_count.ToString());
            log2.Flush();

            log.WriteLine("sim_obj_count = " + sim_job_count.ToString());
            log.Flush();

            // With zero jobs nothing is allocated, and sim_job_count stays 0.
            if (n == 0)
            {
                log.Close();
                log2.Close();
                return -1;
            }

            // The list must be allocated for n jobs before make_job_list fills it.
            class_setting.alloc_job_list(n);
            log2.WriteLine("alloc_job_list end n = = " + n.ToString());
            log2.Flush();
            log.WriteLine("alloc_job_list end n = = " + n.ToString());
            log.Flush();

            rc = class_setting.make_job_list(file, ref errstr);

            log.WriteLine(" make_job_list end " + n.ToString(), n);
            log.Flush();
            log2.WriteLine("make_job_list end " + n.ToString(), n);
            log2.Flush();

            // Only a negative rc counts as failure, so a zero result is still treated as success.
            if (rc < 0)
            {
                log2.WriteLine("make_job_list error \n");
                log2.Flush();

                class_setting.free_job_list();
                n = -1;
            }
            else
            {
                print_job_list(log);

                // Reads job 0 without a check, which relies on n being at least 1 once the zero
                // case has returned.
                log2.WriteLine("carid = " + sim_job_list.job_list[0].carid);
                log2.Flush();
            }

            log.Close();
            log2.Close();

            return n;
        }

        /// <summary>
        /// Stops at the first job whose setup step returns a negative value and returns -1;
        /// otherwise it returns sim_job_count, so an empty list gives 0. Jobs before the failing
        /// one stay set up.
        /// </summary>
        public static int JOB_set_info_on_engine(int flag)
        {
            int rc = 0;
            int i;

            StreamWriter log;
            log = new StreamWriter("set_info_on_engine.log");
            log.WriteLine("sim_job_count = " + sim_job_count.ToString());
            log.Flush();

            // For each job the order is fixed as car, recipe, project, then control job, and a
            // failed step skips the remaining steps for that job.
            for (i = 0; i < sim_job_count; i++)
            {
                rc = class_setting.setup_car_info(sim_job_list.job_list[i]);
                log.WriteLine("setup_car_info() = " + rc.ToString());
                log.Flush();
                if (rc < 0)
                    break;

                rc = class_setting.setup_recipe_info(sim_job_list.job_list[i]);
                log.WriteLine("setup_recipe_info() = " + rc.ToString());
                log.Flush();
                if (rc < 0)
                    break;

                rc = class_setting.setup_prj_info(sim_job_list.job_list[i]);
                log.WriteLine("setup_prj_info() = " + rc.ToString());
                log.Flush();
                if (rc < 0)
                    break;

                rc = class_setting.setup_cj_info(sim_job_list.job_list[i]);
                log.WriteLine("setup_cj_info() = " + rc.ToString());
                log.Flush();
                if (rc < 0)
                    break;
            }
            log.Close();

            if (rc < 0)
                return -1;

            return sim_job_count;
        }

        /// <summary>
        /// The bound is sim_job_list.job_count, not sim_job_count, and on -1 the ref argument is
        /// left unchanged.
        /// </summary>
        public static int JOB_get_carid(int index, ref string id)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;

            id = sim_job_list.job_list[index].carid;

            return 0;
        }


        public static int JOB_get_rcpid(int index, ref string id)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            id = sim_job_list.job_list[index].rcpid;

            return 0;
        }


        public static int JOB_get_prjid(int index, ref string id)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            id = sim_job_list.job_list[index].prjid;

            return 0;
        }


        public static int JOB_get_cjid(int index, ref string id)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            id = sim_job_list.job_list[index].ControlJobId;

            return 0;
        }


        public static int JOB_get_rcpbody(int index, ref string data)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            data = sim_job_list.job_list[index].RecipeBody;

            return 0;
        }

        public static int JOB_get_usage(int index, ref string data)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            data = sim_job_list.job_list[index].usage;

            return 0;
        }

        public static int JOB_get_location(int index, ref string data)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;

            if (index >= sim_job_list.job_count)
                return -1;

            data = sim_job_list.job_list[index].location;
            return 0;
        }

        /// <summary>
        /// Only the job index is checked. slot_index must lie within that job's slot_info array, or
        /// the array access throws IndexOutOfRangeException.
        /// </summary>
        public static int JOB_get_slot_info(int index, int slot_index,
            ref int slotid, ref string mid, ref string substid, ref string location)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;

            slotid = sim_job_list.job_list[index].slot_info[slot_index].slotid;
            mid = sim_job_list.job_list[index].slot_info[slot_index].mid;
            substid = sim_job_list.job_list[index].slot_info[slot_index].substid;
            location = sim_job_list.job_list[index].slot_info[slot_index].location;

            return 0;
        }

        /// <summary>
        /// The value returned is the job's para_index field, which print_job_list labels p_index,
        /// not para_count. A negative result here means a bad job index.
        /// </summary>
        public static int JOB_get_rcp_para_count(int index)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;
            return sim_job_list.job_list[index].para_index;
        }

        /// <summary>
        /// As in JOB_get_slot_info, para_index is not range-checked, so it must lie within rcp_para
        /// or the access throws.
        /// </summary>
        public static int JOB_get_rcp_para(int index, int para_index,
            ref string name, ref string value)
        {
            if (index < 0 || index >= sim_job_list.job_count)
                return -1;

            name = sim_job_list.job_list[index].rcp_para[para_index].name;
            value = sim_job_list.job_list[index].rcp_para[para_index].value;

            return 0;
        }

        /// <summary>
        /// Dumps every job up to sim_job_count. For each job it writes all K_MAX_SLOT (25) slot
        /// entries, so slot_info must hold at least 25 elements. It then writes the parameters up
        /// to para_count.
        /// </summary>
        public static void print_job_list(StreamWriter fp)
        {
            int i, j;
            class_struct.TTSLOT_INFO slot_p;
            class_struct.TTRCP_PARA rcp_para_p;


            class_struct.TTJOB_INFO job_p;

            fp.WriteLine("===== Job List ====\n");

            fp.WriteLine("  count    = " + sim_job_count.ToString());
            for (i = 0; i < sim_job_count; i++)
            {
                // job_p is a copy of the struct, so changes to its scalar fields would not reach
                // the list.
                job_p = sim_job_list.job_list[i];
                fp.WriteLine("  " + (i + 1).ToString() + " - carid    = " + job_p.carid);
                fp.WriteLine("       port     = " + job_p.port.ToString());
                fp.WriteLine("       usage    = " + job_p.usage);
                fp.WriteLine("       location = " + job_p.location);
                // WriteLine adds its own line break after the embedded "\n", which leaves a blank
                // line after each header.
                fp.WriteLine("       slot-info\n");
                for (j = 0; j < class_struct.K_MAX_SLOT; j++)
                {
                    slot_p = job_p.slot_info[j];
                    fp.WriteLine("         " + j.ToString() + " slotid = " + slot_p.slotid.ToString());
                    fp.WriteLine("              " + slot_p.mid + " " + slot_p.substid + " " + slot_p.location);
                }
                fp.WriteLine("       cjid     =  " + job_p.ControlJobId);
                fp.WriteLine("       prjid    = " + job_p.prjid);
                fp.WriteLine("       rcpid    = " + job_p.rcpid);
                fp.WriteLine("       rcpbody  = " + job_p.RecipeBody);
                fp.WriteLine("       p_count  = " + job_p.para_count.ToString());
                fp.WriteLine("       p_index  = " + job_p.para_index.ToString());

                fp.WriteLine("       rcp_para\n");
                // Entries with a null name are skipped, but their index j is still counted, so the
                // numbers printed can show gaps.
                for (j = 0; j < job_p.para_count; j++)
                {
                    rcp_para_p = job_p.rcp_para[j];
                    if (rcp_para_p.name != null)
                        fp.WriteLine("        " + j.ToString() + " name = " + rcp_para_p.name + " value=" + rcp_para_p.value);
                }
            }
            fp.WriteLine("\n");
        }

    }
}
