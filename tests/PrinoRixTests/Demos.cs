// A run tree like start.sh's: cnf/ (the shipped files, HSMS port moved to a free one), logmon2/, and
// one working folder per demo holding the helper programs the engine starts. /CyvaDor5 (where the host
// reads \CyvaDor5\cnf\JobSche.txt) is linked to it when missing. A trial is registered first, so the
// demos start behind the licence check. Local is this process's demo, Remote the peer demo.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using Xunit;

namespace PrinoRixTests
{
	public abstract class Demos : IDisposable
	{
		[DllImport("PrilavelRegDll-64.dll")] static extern int PRILAVEL_TestRegisterTrial(int index, int days_ago);
		[DllImport("PrilavelRegDll-64.dll")] static extern void PRILAVEL_TestClearTrial();

		public static readonly string Bin = Path.GetDirectoryName(typeof(Demos).Assembly.Location);
		public readonly string Root;
		public Ui Local;
		public PeerDemo Remote;
		bool linked;

		public static string MakeTree(string name)
		{
			string repo = Bin, root = Path.Combine(Path.GetTempPath(), "prinorixtests-" + Process.GetCurrentProcess().Id + "-" + name);
			while (!File.Exists(Path.Combine(repo, "cnf", "comm_EQ.def"))) repo = Path.GetDirectoryName(repo);
			var l = new TcpListener(IPAddress.Loopback, 0);
			l.Start();
			int port = ((IPEndPoint)l.LocalEndpoint).Port;
			l.Stop();
			Directory.CreateDirectory(Path.Combine(root, "cnf"));
			// T3 at E37's 45 s: under Mono the log window's rebuild (its last 2500 lines, each 500 lines) holds the UI thread,
			// and with it every handler that logs, for 10-20 s, past the shipped 10 s
			foreach (var f in Directory.GetFiles(Path.Combine(repo, "cnf")))
				File.WriteAllText(Path.Combine(root, "cnf", Path.GetFileName(f)), Regex.Replace(Regex.Replace(File.ReadAllText(f), @"(?m)^PORT\s*=.*$", "PORT = " + port), @"(?m)^T3\s*=.*$", "T3        = 45"));
			Directory.CreateDirectory(Path.Combine(root, "logmon2"));
			foreach (var f in Directory.GetFiles(Path.Combine(Bin, "logmon2"))) File.Copy(f, Path.Combine(root, "logmon2", Path.GetFileName(f)));
			foreach (var d in new[] { "eq", "host" })
			{
				Directory.CreateDirectory(Path.Combine(root, d));
				foreach (var f in Directory.GetFiles(Bin, "*.exe").Where(x => !Path.GetFileName(x).StartsWith("PrinoRix")))
					File.Copy(f, Path.Combine(root, d, Path.GetFileName(f)), true);
			}
			return root;
		}

		protected Demos(int local_side)
		{
			Root = MakeTree(GetType().Name);
			if (!Directory.Exists("/CyvaDor5"))
				try { Process.Start("ln", "-s " + Root + " /CyvaDor5").WaitForExit(); linked = true; } catch (Exception) { }
			Assert.Equal(0, PRILAVEL_TestRegisterTrial(12, 0));
			string local_dir = local_side == 0 ? "host" : "eq", remote_dir = local_side == 0 ? "eq" : "host";
			// the equipment listens, so it starts first
			if (local_side == 1) Local = StartLocal(local_dir, local_side);
			Remote = new PeerDemo(Path.Combine(Root, remote_dir), remote_dir);
			if (local_side == 0) File.AppendAllText(Path.Combine(Root, "cnf", "eqinfo.fil"), "DV: NAME0000000BDV_HostOnlyID  0001869FFORM0000002CSIZE00000001NOMI000000010\r\n");   // the host alone holds DV 99999: the equipment read the file before
			if (local_side == 0) Local = StartLocal(local_dir, local_side);
			Assert.True(Local.WaitLog(@"enable callback\(\) end_status = 0", 0, 60), "communication not established");
		}

		Ui StartLocal(string d, int side)
		{
			var u = new Ui(Path.Combine(Root, d));
			u.Start(side);
			Assert.True(u.WaitLog("Engine Started successfully", 0, 60));
			return u;
		}

		public void Dispose()
		{
			Remote.Dispose();
			Local.Close();
			PRILAVEL_TestClearTrial();
			if (linked) File.Delete("/CyvaDor5");
			try { Directory.Delete(Root, true); } catch (Exception) { }
		}
	}

	public class EquipmentDemos : Demos { public EquipmentDemos() : base(1) { } }
	public class HostDemos : Demos { public HostDemos() : base(0) { } }

	// The peer demo (Peer in Ui.cs) in a second process, driven line by line.
	public sealed class PeerDemo : IDisposable
	{
		public readonly string Dir;
		readonly Process p;

		public PeerDemo(string dir, string role)
		{
			Dir = dir;
			var si = new ProcessStartInfo("mono", "\"" + Path.Combine(Demos.Bin, "PrinoRixTests.exe") + "\" " + role)
			{ WorkingDirectory = dir, UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true };
			si.EnvironmentVariables["MONO_IOMAP"] = "all";
			p = Process.Start(si);
			p.ErrorDataReceived += (o, e) => { if (e.Data != null) File.AppendAllText(Path.Combine(dir, "peer.err"), e.Data + "\n"); };
			p.BeginErrorReadLine();
			Assert.Equal("ok", Answer());
		}

		string Answer()
		{
			for (;;)
			{
				var t = p.StandardOutput.ReadLineAsync();
				if (!t.Wait(90000) || t.Result == null) return null;
				if (t.Result == "ok" || t.Result.StartsWith("err ")) return t.Result;
			}
		}

		public void Do(string cmd)
		{
			p.StandardInput.WriteLine(cmd);
			Assert.Equal("ok", Answer());
		}

		public int Mark() { return Ui.ReadLog(Dir).Length; }

		public bool WaitLog(string pattern, int from = 0, int seconds = 30)
		{
			return Ui.Wait(() => { string l = Ui.ReadLog(Dir); return Regex.IsMatch(l.Substring(Math.Min(from, l.Length)), pattern); }, seconds);
		}

		public void Dispose()
		{
			try { p.StandardInput.WriteLine("quit"); } catch (IOException) { }
			if (!p.WaitForExit(30000)) p.Kill();
		}
	}
}
