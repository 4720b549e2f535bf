/*
 * Tests reading a job schedule file into a static job list and handing those jobs to the engine's
 * tables. Schedule and definition files come from the first cnf folder found above the test
 * binaries, and the shipped schedule yields three jobs. Registration works only after the engine's
 * tables are created and the shipped variable definitions are loaded. A failed read leaves no jobs
 * behind.
 */
using System;
using System.IO;
using CYVADOR;
using ElriVan;
using Xunit;

namespace ElriVanTests
{
    // The job list and the engine tables are static, so all tests stay in this one class (run one after another).
    public class JobListTests
    {
        static string Cnf(string name)
        {
            // Climbs from the binaries' folder one parent at a time, and the nearest cnf folder
            // holding the file wins.
            for (var d = new DirectoryInfo(AppContext.BaseDirectory); d != null; d = d.Parent)
                if (File.Exists(Path.Combine(d.FullName, "cnf", name))) return Path.Combine(d.FullName, "cnf", name);
            // Reached once the filesystem root has no cnf/name either.
            throw new FileNotFoundException(name);
        }

        static int SetupShipped()
        {
            string err = "";
            // The error text is dropped here; callers check only the returned job count, which is
            // -1 on failure.
            return dsh_job_list.JOB_setup_job_list(Cnf("JobSche.txt"), ref err);
        }

        [Fact]
        public void ShippedScheduleHoldsOneJobPerCarrier()
        {
            Assert.Equal(3, SetupShipped());
            string carid = "", rcpid = "", name = "", value = "";
            // Job indexes start at 0, so index 2 is the third and last job; 0 means it was found.
            Assert.Equal(0, dsh_job_list.JOB_get_carid(2, ref carid));
            Assert.Equal("CARID_03", carid);
            dsh_job_list.JOB_get_rcpid(2, ref rcpid);
            Assert.Equal("RCP_03", rcpid);
            Assert.Equal(1, dsh_job_list.JOB_get_rcp_para_count(2));
            dsh_job_list.JOB_get_rcp_para(2, 0, ref name, ref value);
            // Name and value come back separately and are joined only for the comparison.
            Assert.Equal("TEMP=300", name + "=" + value);
            // Index 3 is one past the three jobs and is refused.
            Assert.Equal(-1, dsh_job_list.JOB_get_carid(3, ref carid));
        }

        [Fact]
        public void JobsRegisterOnEngineLoadedWithShippedDefinitions()
        {
            string msg = "";
            new EngAPI().init();                                        // object tables, as start does first
            EngAPI.edit_mode = 1;
            EngAPI.Create_Var();
            Assert.Equal(0, class_vconf.load_variable(Cnf("eqinfo.fil"), ref msg));
            Assert.Equal(16, EngAPI.M_EC.get_TV_INFO(1).format);        // MDLN
            Assert.Equal(16, EngAPI.M_EC.get_TV_INFO(2).format);        // SOFTREV

            Assert.Equal(3, SetupShipped());
            // Returns the number of jobs registered: all three shipped jobs.
            Assert.Equal(3, dsh_job_list.JOB_set_info_on_engine(1));

            TCAR_INFO car = new TCAR_INFO();
            Assert.True(EngAPI.M_CAR.get("CARID_02", ref car) >= 0);
            Assert.Equal("PRODUCT", car.usage);
            // The second slot of CARID_02 holds substrate W0202.
            Assert.Equal("W0202", car.slot_list[1].substid);
            TRCP_INFO rcp = new TRCP_INFO();
            Assert.True(EngAPI.M_RCP.get("RCP_02", ref rcp) >= 0);
            Assert.Equal("STEP2", rcp.rcpbody);
            TPRJ_INFO prj = new TPRJ_INFO();
            Assert.True(EngAPI.M_PRJ.get("PJ_02", ref prj) >= 0);
            Assert.Equal("RCP_02", prj.rcp_info.rcpid);
            Assert.Equal(1, prj.car_count);
            Assert.Equal("CARID_02", prj.car_list[0].carid);
            TCJ_INFO cj = new TCJ_INFO();
            Assert.True(EngAPI.M_CJ.get("CJ_02", ref cj) >= 0);
            Assert.Equal("CARID_02", cj.attr_list[1].car_input_spec_list.text_list[0]);
            Assert.Equal("PJ_02", cj.attr_list[2].curr_prjob_list.text_list[0]);
        }

        [Fact]
        public void JobIsFoundByCarrierId()
        {
            Assert.Equal(3, SetupShipped());
            // The carrier lookup gives the same zero-based index, with -1 for an unknown carrier.
            Assert.Equal(1, class_setting.JOB_src_job_index("CARID_02"));
            Assert.Equal(-1, class_setting.JOB_src_job_index("CARID_99"));
        }

        [Fact]
        public void ScheduleSyntaxErrorIsReported()
        {
            string file = Path.Combine(Path.GetTempPath(), "JobSche_err.txt");
            // The unknown key colour inside a carrier block fails the read, and the error names
            // both the block and the key.
            File.WriteAllText(file, "$START\ncarrier {\n  id CARID_01\n  colour red\n}\n$END\n");
            string err = "";
            Assert.Equal(-1, dsh_job_list.JOB_setup_job_list(file, ref err));
            Assert.Equal("carrier :  err, colour", err);
            // a job without a recipe: refused, and no half-read job is left for the host's WP start
            File.WriteAllText(file, File.ReadAllText(Cnf("JobSche.txt")).Replace("  id RCP_02", ""));
            Assert.Equal(-1, dsh_job_list.JOB_setup_job_list(file, ref err));
            Assert.Equal(" no recipe id\n", err);
            // Nothing is registered from the failed read, and even index 0 is now empty.
            Assert.Equal(0, dsh_job_list.JOB_set_info_on_engine(1));
            Assert.Equal(-1, dsh_job_list.JOB_get_carid(0, ref err));
            File.Delete(file);
        }
    }
}
