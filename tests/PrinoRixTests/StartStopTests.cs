// The demo alone (equipment role, no host): the licence gate and a missing start file.
using System.Drawing;
using System.IO;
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
			ui.Start(1);
			Assert.True(ui.WaitLog("Engine Started successfully"));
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
		public void DisableStopAndRestart()        // J01 J02 J03, J31 unknown id
		{
			var ui = d.Local;
			int m = ui.Mark();
			Ui.Wait(() => CYVADOR.class_EnableComm.get_enable_busy_flag() == 0, 10);   // the enable run is over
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
			ui.Click("formMain", "btnStop");
			m = ui.Mark();
			ui.Pick("formMain", "cbFormat", 0);
			ui.Start(1);
			Assert.True(ui.WaitLog(@"VID format    = U4(.|\n)*Engine Started successfully(.|\n)*enable callback\(\) end_status = 0", m, 60));
		}
	}
}
