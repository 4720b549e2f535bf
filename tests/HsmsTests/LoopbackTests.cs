// Two engines talk HSMS over loopback through the dshdr2-64 stand-in (stubs/dshdr2.c), each in its own process
// (Node.cs) and run folder beside a copy of the shipped cnf/ (only the TCP port is moved to a free one). The
// trial registry stand-in gets a trial registered first; the plain start test runs without it.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using Xunit;

namespace HsmsTests
{
	public sealed class Peer : IDisposable
	{
		readonly Process p;

		public Peer(string root, string role, string dir, bool trial)
		{
			var si = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HsmsTests.exe") + "\" " + role)
			{ WorkingDirectory = Path.Combine(root, dir), UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true };
			si.EnvironmentVariables["MONO_IOMAP"] = "all";
			if (!trial) si.EnvironmentVariables.Remove("PRILAVEL_TRIAL_FILE");
			p = Process.Start(si);
		}

		public int Id { get { return p.Id; } }

		public bool Exited(int ms) { return p.WaitForExit(ms); }

		// the next line that answers key (the helper programs the engine starts write to the same output)
		public string Read(string key, int seconds = 60)
		{
			for (;;)
			{
				var t = p.StandardOutput.ReadLineAsync();
				if (!t.Wait(seconds * 1000) || t.Result == null) return null;
				if (t.Result.StartsWith(key + " ")) return t.Result.TrimEnd();
			}
		}

		public string Ask(string cmd)
		{
			p.StandardInput.WriteLine(cmd);
			return Read(cmd.Split(' ')[0]);
		}

		public void Dispose()
		{
			try { p.StandardInput.WriteLine("quit"); } catch (IOException) { }
			if (!p.WaitForExit(20000)) p.Kill();
		}
	}

	public sealed class Engines : IDisposable
	{
		[DllImport("PrilavelRegDll-64.dll")] static extern int PRILAVEL_TestRegisterTrial(int index, int days_ago);
		[DllImport("PrilavelRegDll-64.dll")] static extern void PRILAVEL_TestClearTrial();

		public readonly string Root = Path.Combine(Path.GetTempPath(), "hsmstests-" + Process.GetCurrentProcess().Id);
		public readonly Peer Eq, Host;
		public readonly string EqComm, HostComm;

		public Engines()
		{
			string repo = AppDomain.CurrentDomain.BaseDirectory;
			while (!File.Exists(Path.Combine(repo, "cnf", "comm_EQ.def"))) repo = Path.GetDirectoryName(repo);
			Layout(Path.Combine(repo, "cnf"), Root, "eq", "host", "plain");
			Assert.Equal(0, PRILAVEL_TestRegisterTrial(12, 0));
			Eq = new Peer(Root, "eq", "eq", true);
			Assert.Equal("start 0", Eq.Read("start"));
			Host = new Peer(Root, "host", "host", true);
			Assert.Equal("start 0", Host.Read("start"));
			EqComm = Eq.Read("comm");
			HostComm = Host.Read("comm");
		}

		// a run tree: cnf/ copied from cnf with the TCP port moved to a free one, and folders with the helper programs
		public static void Layout(string cnf, string root, params string[] dirs)
		{
			var l = new TcpListener(IPAddress.Loopback, 0);
			l.Start();
			int port = ((IPEndPoint)l.LocalEndpoint).Port;
			l.Stop();
			Directory.CreateDirectory(Path.Combine(root, "cnf"));
			foreach (var f in Directory.GetFiles(cnf))
				File.WriteAllText(Path.Combine(root, "cnf", Path.GetFileName(f)), Regex.Replace(File.ReadAllText(f), @"(?m)^PORT\s*=.*$", "PORT = " + port));
			foreach (var d in dirs)
			{
				Directory.CreateDirectory(Path.Combine(root, d));
				foreach (var f in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "Prilavel*.exe")) File.Copy(f, Path.Combine(root, d, Path.GetFileName(f)), true);
			}
		}

		public void Dispose()
		{
			Host.Dispose();
			Eq.Dispose();
			PRILAVEL_TestClearTrial();
			try { Directory.Delete(Root, true); } catch (Exception) { }
		}
	}

	public class LoopbackTests : IClassFixture<Engines>
	{
		readonly Engines e;

		public LoopbackTests(Engines e) { this.e = e; }

		[Fact]
		public void PlainStartRefusesAtTheTrialCheck()
		{
			using (var plain = new Peer(e.Root, "eq", "plain", false))
				Assert.Equal("start -1  !!! This is Trial type progrm, period is expired", plain.Read("start"));
			using (var taken = new Peer(e.Root, "eq", "plain", true))	// the fixture's equipment holds the port: the driver start fails
			{
				Assert.Equal("start -1  !!! setup_driver error : dshdr2 : port start errot", taken.Read("start"));
				Assert.True(taken.Exited(20000));	// the threads started before the driver are stopped
			}
		}

		// J03: each side's enable callback arrives once; a Cancel with no peer reports a failure
		[Fact]
		public void S1F13BringsBothSidesToCommunicating()
		{
			Assert.Equal("comm 5", e.EqComm);
			Assert.Equal("comm 5", e.HostComm);
			Assert.Equal("enabled 0 comm 5", e.Eq.Ask("enabled"));
			Assert.Equal("enabled 0 comm 5", e.Host.Ask("enabled"));
			string lone = Path.Combine(e.Root, "lone");
			Engines.Layout(Path.Combine(e.Root, "cnf"), lone, "run");
			using (var eq = new Peer(lone, "eq restore", "run", true))
			{
				Assert.Equal("start 0", eq.Read("start"));
				Assert.Equal("disable 1 0 comm 0", eq.Ask("disable"));	// a Disable during the run ends it and reports
				Assert.Equal("enabled -1 comm 0", eq.Ask("enabled cancel"));
			}
		}

		[Fact]
		public void S1F3ReturnsTheDefinedSvValues()
		{
			Assert.Equal("s1f3 0 1 5", e.Host.Ask("s1f3 8200 8193"));
		}

		[Fact]
		public void ChangedEcReachesTheHostThroughS2F13()
		{
			Assert.Equal("ec 0", e.Eq.Ask("ec 4 1234"));
			Assert.Equal("s2f13 0 1234", e.Host.Ask("s2f13 4"));
		}

		[Fact]
		public void S2F31MovesTheEquipmentClock()
		{
			Assert.Equal("s2f31 0 0", e.Host.Ask("s2f31 2030010203040500"));
			var t = DateTime.ParseExact(e.Eq.Ask("clock").Substring(6), "yyyyMMddHHmmss", null);
			Assert.InRange(t, new DateTime(2030, 1, 2, 3, 4, 5), new DateTime(2030, 1, 2, 3, 5, 5));
		}

		[Fact]
		public void UnansweredRequestEndsThroughT3()
		{
			Process.Start("kill", "-STOP " + e.Eq.Id).WaitForExit();
			var sw = Stopwatch.StartNew();
			try { Assert.Equal("s1f3 -14", e.Host.Ask("s1f3 8200")); }
			finally { Process.Start("kill", "-CONT " + e.Eq.Id).WaitForExit(); }
			Assert.InRange(sw.Elapsed.TotalSeconds, 9, 30);
		}

		// J77-J80: each request the equipment engine answers, decoded by the host-role classes
		[Fact]
		public void StatusAndVariableQueriesAreAnswered()
		{
			Assert.Equal("limit 0", e.Eq.Ask("limit"));
			Assert.Equal("j77 s1f2=DEMO01,REV001 s1f12=CommState s2f16=0 s2f14=77 s2f30=LCNOM,44,1,0, s2f40=0 s2f48=0,8250,(null),(null),100/10 s2f46=0,1,1:2", e.Host.Ask("j77"));
		}

		[Fact]
		public void EventReportSetupAndRequestsAreAnswered()
		{
			Assert.Equal("j78 s2f34=0 s2f36=0 s2f38=0 s6f16=15600,1:0 s6f20=7,0 s6f20=1,5 s6f24=0", e.Host.Ask("j78"));
		}

		[Fact]
		public void S2F35WithAnS2F36CallbackIsSentAndAnswered()
		{
			Assert.Equal("s2f35cb 0 0 0", e.Host.Ask("s2f35cb"));
			// with the demos' U2 choice the report ids go in the RPID format (U2) the equipment reads them in, not the CEID's U4
			Assert.Equal("fmt 42", e.Eq.Ask("fmt 2"));
			Assert.Equal("fmt 42", e.Host.Ask("fmt 2"));
			try { Assert.Equal("s2f35cb 0 0 0", e.Host.Ask("s2f35cb")); }
			finally { e.Eq.Ask("fmt 4"); e.Host.Ask("fmt 4"); }
		}

		[Fact]
		public void AlarmManagementIsAnswered()
		{
			Assert.Equal("j79 s5f4=0 s5f6=1:1:4:Demo alarm s5f8=1:1:4:Demo alarm s5f6=1,2 s5f4=0 s5f8=0 s5f4=1", e.Host.Ask("j79"));
		}

		[Fact]
		public void ProcessProgramRecipeAndJobQueriesAreAnswered()
		{
			Assert.Equal("data 0", e.Eq.Ask("data"));
			Assert.Equal("data 0", e.Host.Ask("data"));	// the host's senders of S7F25/S15F7/S15F9 look the id up in its own tables first
			Assert.Equal("j80 s7f20=PP1 s7f18=0 s7f20=0 s7f4=0 s7f26=FPP1,M1 s7f30=0 s15f2=0 s15f8=256 s15f10=0,-1 s15f18=0,B1 s16f20=PRJ1 s16f22=255 s16f6=True s16f18=True", e.Host.Ask("j80"));
		}

		// J66: a port action the equipment's engine answers is answered with S3F26
		[Fact]
		public void PortActionIsAnsweredWithS3F26()
		{
			Assert.Equal("s3f25 0 S3F26 0 0", e.Host.Ask("s3f25"));
		}

		// J36/J71: a program parameter too large for the equipment's decode buffer is refused (S7F24 ack 1); both engines go on
		[Fact]
		public void OversizedFormattedProgramIsRefusedAndBothGoOn()
		{
			Assert.Equal("s7f23 0 1", e.Host.Ask("s7f23"));
			Assert.Equal("s1f3 0 1", e.Host.Ask("s1f3 8200"));
			Assert.Equal("s7f23e 0 0 0 2 X", e.Host.Ask("s7f23e"));	// an empty parameter is stored and sent back with the one after it
		}

		// a spool reset refused under restricted spooling names the refused pair and keeps the table the equipment had
		[Fact]
		public void RefusedSpoolResetKeepsTheSpoolTable()
		{
			Assert.Equal("spool 1", e.Eq.Ask("spool 1"));
			Assert.Equal("s2f43 0 0", e.Host.Ask("s2f43 6 11"));
			Assert.Equal("s2f43 0 1 S1F1 1", e.Host.Ask("s2f43 5 1 1 1"));
			Assert.Equal("spool 0 S6F11", e.Eq.Ask("spool 0"));
			Assert.Equal("s2f43 0 0", e.Host.Ask("s2f43"));	// spooling off again
		}

		// J82: the equipment's tables (an EC value, an FPP, a recipe) are written under the configured backup path and read back at the next start
		[Fact]
		public void BackupIsWrittenAndRestoredAtTheNextStart()
		{
			string bk = Path.Combine(e.Root, "bk");
			Engines.Layout(Path.Combine(e.Root, "cnf"), bk, "run");
			using (var eq = new Peer(bk, "eq restore", "run", true))
			{
				Assert.Equal("start 0", eq.Read("start"));
				Assert.Equal("data 0", eq.Ask("data"));
				Assert.Equal("rcp 0", eq.Ask("rcp P1 V1"));
				Assert.Equal("bk 0", eq.Ask("bk 4321"));
			}
			Assert.NotEmpty(Directory.GetFiles(Path.Combine(bk, "backup")));
			using (var eq = new Peer(bk, "eq restore", "run", true))
			{
				Assert.Equal("start 0", eq.Read("start"));
				Assert.Equal("get 4321 M1 B1", eq.Ask("get"));
				Assert.Equal("para P1=V1", eq.Ask("para"));	// a recipe parameter keeps its format through the backup
			}
		}
	}
}
