// The demo alone (equipment role, no host): the licence gate and a missing start file.
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Xunit;

namespace PrinoRixTests
{
	public class StartStopTests
	{
		[DllImport("PrilavelRegDll-64.dll")] static extern int PRILAVEL_TestRegisterTrial(int index, int days_ago);
		[DllImport("PrilavelRegDll-64.dll")] static extern void PRILAVEL_TestClearTrial();

		static Ui Demo(string name, bool trial)
		{
			PRILAVEL_TestClearTrial();
			if (trial) Assert.Equal(0, PRILAVEL_TestRegisterTrial(12, 0));
			return new Ui(Path.Combine(Demos.MakeTree(name), "eq"));
		}

		static void Done(Ui ui)
		{
			ui.Close();
			PRILAVEL_TestClearTrial();
			Directory.Delete(Path.GetDirectoryName(ui.Dir), true);
		}

		[Fact]
		public void StartIsRefusedWithoutTrial()         // J01 licence gate
		{
			var ui = Demo("notrial", false);
			ui.Start(1);
			Assert.True(ui.WaitLog("Engine Start Failed"));
			Assert.True(ui.Enabled("formMain", "btnStart"));
			Assert.False(ui.Enabled("formMain", "btnEc"));
			Done(ui);
		}

		[Fact]
		public void MissingStartFileIsReported()         // J01 error path
		{
			var ui = Demo("nocnf", true);
			string cnf = Path.Combine(ui.Dir, "..", "cnf", "equip.cnf"), text = File.ReadAllText(cnf);
			File.Delete(cnf);
			ui.Start(1);
			Assert.True(Ui.Wait(() => ui.On(() => Application.OpenForms.Count) > 2, 10));  // the MessageBox
			ui.On(() => { foreach (Form f in Application.OpenForms) if (f.Modal) { f.Close(); break; } return 0; });
			Assert.DoesNotContain("Engine Started", ui.Log());
			Assert.False(ui.Enabled("formMain", "btnStop"));
			File.WriteAllText(cnf, text);                 // the file put back, the start goes on
			string vf = Path.Combine(ui.Dir, "..", "cnf", "eqinfo.fil");   // with a variable file that defines no EC
			File.WriteAllLines(vf, File.ReadAllLines(vf).Where(l => !l.StartsWith("EC:")));
			ui.Start(1);
			Assert.True(ui.WaitLog("Engine Started successfully"));
			ui.Click("formMain", "btnEc");               // the EC window opens and its buttons find no ID
			foreach (var b in new[] { "btnGetVal", "btnGetList" }) ui.Click("formEC", b);
			Assert.True(ui.WaitLog("----- ECID List -----"));
			ui.Click("formMain", "btnStop");             // as host, ECIDﾘｽﾄAdd adds nothing
			int m = ui.Mark();
			ui.Start(0);
			Assert.True(ui.WaitLog("Engine Started successfully", m));
			ui.Click("formMain", "btnEc");
			ui.Click("formEC", "btnAdd");
			Assert.Equal(0, ui.On(() => ((ListBox)ui.Find("formEC", "lstId")).Items.Count));
			Done(ui);
		}
	}

	public class CommDemos : Demos { public CommDemos() : base(1) { } }

	// Equipment with a host peer: communication disabled, the engine stopped and started again.
	public class StopTests : IClassFixture<CommDemos>
	{
		readonly CommDemos d;
		public StopTests(CommDemos d) { this.d = d; }

		[Fact]
		public void DisableStopAndRestart()        // J01 J02 J03, J31 unknown id, J11 J12 J17 J23 J27 J82 backup restored at the start
		{
			var ui = d.Local;
			int m = ui.Mark();
			Ui.Wait(() => CYVADOR.class_EnableComm.get_enable_busy_flag() == 0, 10);   // the enable run is over
			foreach (var f in new[] { "Car:CAR", "Rcp:RCP", "Prj:PRJ" })   // J11 J82: a process job (the host's S16F11) and an SV resized to U2[3], restored at the next start
			{
				string form = "click form" + f.Substring(4);
				foreach (var c in new[] { "click formMain btn" + f.Remove(3), form + " btnAlloc", "answer " + f.Substring(4) + "_S", form + " btnSetInfo", form + (f[0] == 'P' ? " btnS16F11" : " btnQuit") })
					d.Remote.Do(c);
			}
			d.Remote.Do("click formPRJ btnQuit");
			int r = d.Remote.Mark();                     // J27 J82: the host defines 5000 and 5001, then, once both are backed up, deletes 5000 alone (no VIDs)
			foreach (var v in new[] { "5000 1", "5001 1", "5000 0" })
			{
				if (v == "5000 0") Assert.True(d.Remote.WaitLog(@"drack += 0(.|\n)*drack += 0", r) && Ui.Wait(() => CYVADOR.class_Report.v_change == 0, 30));   // the periodic backup (a 28 s round) wrote them
				foreach (var c in new[] { "click formMain btnRp", "type formRP txtNewRpid " + v.Remove(4), "type formRP txtCount 1", "click formRP btnNewRpid", "type formRP txtVidCount " + v.Substring(5), "click formRP btnInitLink", v.EndsWith("1") ? "click formRP btnAddVid" : "", "click formRP btnS2F33", "click formRP btnQuit" })
					if (c != "") d.Remote.Do(c);
			}
			foreach (var c in new[] { "click formMain btnCe", "click formCE btnInit", "click formCE btnInitLink", "click formCE btnAddRpid", "click formCE btnS2F35", "click formCE btnQuit" })
				d.Remote.Do(c);                          // J23 J82: the host links CE_ControlState to RP_LoadPort (S2F35, no S2F37)
			Assert.True(d.Remote.WaitLog(@"drack += 0(.|\n)*drack += 0(.|\n)*drack += 0(.|\n)*lrack += 0", r));
			Assert.True(Ui.Wait(() => CYVADOR.EngAPI.M_PRJ.get_id_count() == 1, 10));
			foreach (var b in new[] { "formMain:btnSv", "formSV:btnSetArray", "formSV:btnQuit", "formMain:btnRestore" }) ui.Click(b.Split(':')[0], b.Split(':')[1]);
			ui.On(() => ((CheckBox)ui.Find("formRestore", "ckbPRJ")).Checked = ((CheckBox)ui.Find("formRestore", "ckbSV")).Checked = ((CheckBox)ui.Find("formRestore", "ckbRP")).Checked = ((CheckBox)ui.Find("formRestore", "ckbCE")).Checked = true);
			ui.Click("formRestore", "btnOK");
			ui.Click("formRestore", "btnReturn");
			ui.Pick("formMain", "cbBackup", 1);
			ui.Click("formMain", "btnDisable");
			Assert.True(ui.WaitLog(@"disable callback\(\) end_status = 0", m));
			Assert.Equal(Color.Black, ui.Color("formMain", "lampGEMconnection"));
			Assert.True(ui.Enabled("formMain", "btnEnable"));
			ui.Click("formMain", "btnPp");
			ui.Click("formPP", "btnGetInfo");
			Assert.True(ui.WaitLog("!! no PPID", m));
			ui.Click("formMain", "btnS9FxBtn");
			ui.On(() => { ((Form)ui.Find("form_S9Fx", "")).Close(); return 0; });
			ui.Click("formMain", "btnStop");
			Assert.True(ui.WaitLog("Engine Stopped", m));
			Assert.False(ui.IsOpen("formPP"));
			Assert.True(File.Exists(Path.Combine(ui.Dir, "restore.txt")));
			Assert.Equal("1", File.ReadAllText(Path.Combine(ui.Dir, "side.txt")));
			m = ui.Mark();
			ui.Pick("formMain", "cbFormat", 1);          // U2, then U4 after a stop
			ui.Start(1);
			Assert.True(ui.WaitLog("VID format    = U2", m, 60));
			ui.Pick("formMain", "cbInfo", 10);           // J12: the PRJ backup reads back; the SV array and the job are restored
			foreach (var b in new[] { "formMain:btnCkBackup", "formMain:btnSv", "formSV:btnGetArray", "formSV:btnQuit", "formMain:btnPrj", "formPRJ:btnGetList", "formPRJ:btnQuit", "formMain:btnRp", "formRP:btnGetList", "formRP:btnQuit", "formMain:btnCe", "formCE:getAllRpid", "formCE:btnQuit" }) ui.Click(b.Split(':')[0], b.Split(':')[1]);
			Assert.True(ui.WaitLog(@"check_backup_PRJ  : result = 0(.|\n)*val = 2  1(.|\n)*0\. = PRJ_S(.|\n)*=  5001 RP_5001(.|\n)*rpcount = 1\s+\S+ \S+\s+0\.  rpid=\s+1 RP_LoadPort\s", m));
			Assert.DoesNotContain("RP_5000", ui.Log().Substring(m));
			ui.Click("formMain", "btnStop");
			m = ui.Mark();
			ui.Pick("formMain", "cbFormat", 0);
			ui.Start(1);
			Assert.True(ui.WaitLog(@"VID format    = U4(.|\n)*Engine Started successfully(.|\n)*enable callback\(\) end_status = 0", m, 60));
		}
	}
}
