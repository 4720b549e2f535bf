using System;
using System.IO;
using CYVADOR;
using Xunit;

namespace EngineTests
{
    // The shipped definition file loaded the way the editor and the engine start load it.
    [Collection("engine")]
    public class VariableLoadTests
    {
        internal static string Cnf(string name)
        {
            for (var d = new DirectoryInfo(AppContext.BaseDirectory); d != null; d = d.Parent)
                if (File.Exists(Path.Combine(d.FullName, "cnf", name))) return Path.Combine(d.FullName, "cnf", name);
            throw new FileNotFoundException(name);
        }

        static int Load(string file, ref string err)
        {
            EngAPI.edit_mode = 1;
            EngAPI.Create_Var();
            return class_vconf.load_variable(file, ref err);
        }

        [Fact]
        public void ShippedDefinitionsLoadAndReadBack()
        {
            string err = "";
            Assert.Equal(0, Load(Cnf("eqinfo.fil"), ref err));
            string mdln = "", softrev = "";
            Assert.True(EngAPI.M_EC.get_value(1, ref mdln) >= 0);
            Assert.True(EngAPI.M_EC.get_value(2, ref softrev) >= 0);
            Assert.Equal("DEMO01", mdln.Trim());
            Assert.Equal("REV001", softrev.Trim());
            TV_INFO info = new TV_INFO();
            Assert.True(EngAPI.M_SV.get(0x2001, ref info) >= 0);
            Assert.Equal("CommStateID", info.name.Trim() + "ID");
            Assert.True(EngAPI.M_CE.get_id_count() > 0);
            Assert.True(EngAPI.M_RP.get_id_count() > 0);
            Assert.True(EngAPI.M_AL.get_id_count() > 0);
        }

        // J23: a CE's content lists its linked reports, called as the demos call it (the content object fills itself)
        [Fact]
        public void CeContentListsItsLinkedReports()
        {
            string err = "";
            Assert.Equal(0, Load(Cnf("eqinfo.fil"), ref err));
            TCE_CONTENT c = new TCE_CONTENT();
            Assert.Equal(0, c.get_content(new TCE_INFO(15600), ref c));
            Assert.Equal("1 1 7", c.rp_count + " " + c.rp_list[0].rpid + " " + c.rp_list[0].v_list.Length);
        }

        // a CE allocated with its linked report ids keeps them
        [Fact]
        public void CeAllocatedWithReportsKeepsTheirIds()
        {
            EngAPI.Create_Var();
            TCE_INFO ce = new TCE_INFO { ceid = 7, name = "CE7", rp_count = 1, rpid_list = new uint[] { 15792 }, rpname_list = new[] { "RP1" } };
            Assert.True(EngAPI.M_CE.alloc_and_set(7, ce) >= 0);
            uint[] ids = null;
            Assert.Equal(1, EngAPI.M_CE.get_rp_list(7, ref ids));
            Assert.Equal(15792u, ids[0]);
            EngAPI.M_CE.delete_all_id();                // 50.56: the emptied table takes events from index 0 again
            Assert.Equal(0, EngAPI.M_CE.allocate_id(8));
            Assert.Equal(1, EngAPI.M_CE.get_id_list(new uint[4], 4));
        }

        // 46.1: an array read asking for more elements than the variable holds is refused
        [Fact]
        public void ArrayReadPastItsElementsIsRefused()
        {
            string err = "";
            Assert.Equal(0, Load(Cnf("eqinfo.fil"), ref err));
            Assert.Equal(0, EngAPI.M_SV.resize_V_array(0x2002, 3));    // SV_ControlState, as formSV's btnSetArray
            Assert.Equal(-1, EngAPI.M_SV.get_value(0x2002, new ushort[8], 8));
        }

        // a BOOLEAN or I1 array read fills the caller's array (it wrote the array into the variable)
        [Fact]
        public void BoolAndI1ArrayReadsFillTheCallersArray()
        {
            string f = Path.GetTempFileName(), err = "";
            File.WriteAllText(f, "SV: NAME00000003SV1ID  00002000FORM00000009SIZE00000001NOMI000000011\r\n"
                + "SV: NAME00000003SV2ID  00002001FORM00000019SIZE00000001NOMI00000002-3\r\n");
            Assert.Equal(0, Load(f, ref err));
            File.Delete(f);
            bool[] b = new bool[1];
            sbyte[] c = new sbyte[1];
            Assert.Equal(0, EngAPI.M_SV.get_value(0x2000, b, 1));
            Assert.Equal(0, EngAPI.M_SV.get_value(0x2001, c, 1));
            Assert.Equal("True -3", b[0] + " " + c[0]);
        }

        // the positional pointer read gives the one element at pos (it read pos elements from the start), the write sets it
        [Fact]
        public void PointerReadAtAPositionGivesThatElement()
        {
            string err = "";
            Assert.Equal(0, Load(Cnf("eqinfo.fil"), ref err));
            Assert.Equal(0, EngAPI.M_EC.resize_V_array(7, 3));         // OBJ, U2
            Assert.Equal(0, EngAPI.M_EC.set_value(7, new ushort[] { 2, 1, 0 }, 3));
            IntPtr p = System.Runtime.InteropServices.Marshal.AllocHGlobal(8);
            int rc = EngAPI.M_EC.get_value(7, 1, p);
            short v = System.Runtime.InteropServices.Marshal.ReadInt16(p);
            System.Runtime.InteropServices.Marshal.WriteInt16(p, 9);
            int wc = EngAPI.M_EC.set_value(7, 2, p);                     // and the positional write sets that element
            ushort[] all = new ushort[3];
            EngAPI.M_EC.get_value(7, all, 3);
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p);
            Assert.Equal("0 1 0 2,1,9", rc + " " + v + " " + wc + " " + string.Join(",", all));
        }

        // J21: a deleted trace leaves the trace id list
        [Fact]
        public void DeletedTraceLeavesTheIdList()
        {
            EngAPI.Create_Var();
            EngAPI.M_TRACE.allocate_id("1");
            EngAPI.M_TRACE.allocate_id("2");
            EngAPI.M_TRACE.delete("1");
            string[] ids = new string[8];
            Assert.Equal(1, EngAPI.M_TRACE.get_id_list(ids, 8));
            Assert.Equal("2", ids[0]);
            // a slot freed once every slot is taken is handed out again
            for (int i = 3; i <= EngAPI.max_traceid + 1; i++)
                EngAPI.M_TRACE.allocate_id(i.ToString());
            EngAPI.M_TRACE.delete("3");
            Assert.True(EngAPI.M_TRACE.allocate_id("X") >= 0);
            EngAPI.M_TRACE.delete_all_id();         // and the table after delete_all_id takes a new trace
            Assert.True(EngAPI.M_TRACE.allocate_id("Y") >= 0);
        }

        // a full substrate table refuses a new id, and takes it once an id is deleted
        [Fact]
        public void DeletedSubstrateFreesItsSlot()
        {
            class_SUBST t = new class_SUBST(2);
            t.allocate_id("W1");
            t.allocate_id("W2");
            Assert.Equal(-1, t.set("W3", new TSUBST_INFO()));
            t.delete("W1");
            Assert.Equal(0, t.allocate_id("W3"));
        }

        // the engine log goes on in a numbered file once a day's file holds max_line_count lines
        [Fact]
        public void LogTurnsToANumberedFileAtItsLineLimit()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            string begin = Path.GetTempFileName();
            class_LOG log = new class_LOG();
            log.max_line_count = 2;
            log.init_log_file(dir, begin);
            for (int i = 0; i < 500 && log.strmW == null; i++) System.Threading.Thread.Sleep(10);
            for (int i = 0; i < 3; i++) log.put_log("line " + i);
            for (int i = 0; i < 500 && class_LOG.log_queue.Count > 0; i++) System.Threading.Thread.Sleep(10);
            log.stop_log();
            for (int i = 0; i < 500 && class_LOG.get_active_flag() != 0; i++) System.Threading.Thread.Sleep(10);
            Assert.Equal(2, Directory.GetFiles(dir).Length);   // the day's file and its ...1.log
            Directory.Delete(dir, true);
        }

        // J38: a carrier deleted from a full table, and the table after delete_all_id, take new carriers again
        [Fact]
        public void FreedCarrierIndexIsTakenAgain()
        {
            class_CAR cars = new class_CAR(2);
            cars.allocate_id("CAR1");
            cars.allocate_id("CAR2");
            cars.delete("CAR1");
            Assert.Equal(0, cars.allocate_id("CAR3"));
            cars.delete_all_id();
            Assert.Equal(0, cars.set("CAR4", new TCAR_INFO()));
        }

        [Fact]
        public void ReportNamingUnknownVariableFails()
        {
            string f = Path.GetTempFileName();
            File.WriteAllText(f, "SV: NAME00000003SV1ID  00002000FORM00000029SIZE00000001NOMI000000010\r\n"
                + "RP: NAME00000003RP1ID  00000001VNAM00000007UNKNOWN\r\n");
            string err = "";
            Assert.Equal(-1, Load(f, ref err));     // the link check reports to the log only
            File.Delete(f);
            // a bad variable line is not passed over by the good line after it
            f = Path.GetTempFileName();
            File.WriteAllText(f, "SV: NAME00000003SV1ID  00002000FORM00000029XXXX00000001\r\n"
                + "SV: NAME00000003SV2ID  00002001FORM00000029SIZE00000001NOMI000000010\r\n");
            Assert.Equal(-1, Load(f, ref err));
            File.Delete(f);
            // a lower limit with no limit id before it
            f = Path.GetTempFileName();
            File.WriteAllText(f, "SV: NAME00000003SV1ID  00002000FORM00000029SIZE00000001LOWE000000010\r\n");
            Assert.Equal(-1, Load(f, ref err));
            File.Delete(f);
        }

        [Fact]
        public void MissingFileIsRefused()
        {
            string err = "";
            Assert.Equal(-1, Load("/nonexistent/eqinfo.fil", ref err));
            Assert.Contains("/nonexistent/eqinfo.fil", err);
        }
    }
}
