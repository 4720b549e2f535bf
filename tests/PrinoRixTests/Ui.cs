// The C# demo used as a person uses it: formMain runs on its own UI thread in this process (Ui),
// or in a second process (Peer: "PrinoRixTests.exe eq|host" in the current folder, commands from
// stdin, each answered "ok" or "err text"). What the demo did is read from its log file.
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using PrinoRix;

namespace PrinoRixTests
{
	public class Ui
	{
		public readonly string Dir;
		Form main;
		Thread ui_thread;

		public Ui(string dir)
		{
			Dir = dir;
			Environment.CurrentDirectory = dir;
			var ready = new ManualResetEvent(false);
			var t = ui_thread = new Thread(() =>
			{
				// a handler that throws fails the test instead of opening an error dialog
				Application.ThreadException += (s, e) => { errors += e.Exception + "\n"; ready.Set(); };
				main = new formMain(); main.Shown += (s, e) => ready.Set(); Application.Run(main);
			});
			t.SetApartmentState(ApartmentState.STA);
			t.IsBackground = true;
			t.Start();
			if (!ready.WaitOne(60000)) throw new TimeoutException("formMain not shown");
			Check();
		}

		string errors = "";
		void Check() { if (errors != "") throw new InvalidOperationException(errors); }

		// Runs f on the UI thread; a UI thread that does not answer fails the test instead of hanging it.
		public T On<T>(Func<T> f)
		{
			if (!main.InvokeRequired) return f();
			var r = main.BeginInvoke(f);
			if (!r.AsyncWaitHandle.WaitOne(60000)) throw new TimeoutException("UI thread busy");
			return (T)main.EndInvoke(r);
		}

		public Control Find(string form, string ctrl)
		{
			return On(() => Application.OpenForms.Cast<Form>().Where(f => f.Name == form)
				.Select(f => ctrl == "" ? f : f.Controls.Find(ctrl, true).FirstOrDefault()).FirstOrDefault());
		}

		public bool IsOpen(string form) { return Find(form, "") != null; }
		public bool Enabled(string form, string ctrl) { var c = Find(form, ctrl); return On(() => c.Enabled); }
		public System.Drawing.Color Color(string form, string ctrl) { var c = Find(form, ctrl); return On(() => c.BackColor); }
		public string Text(string form, string ctrl) { var c = Find(form, ctrl); return On(() => c.Text); }

		// The click runs on the UI thread; this waits until it has been handled or has opened a
		// dialog (ShowDialog, MessageBox), which then stays usable.
		IAsyncResult pending;

		public void Click(string form, string ctrl)
		{
			var c = Find(form, ctrl) as Button;
			if (c == null) throw new ArgumentException(form + "." + ctrl + " not found");
			if (!Enabled(form, ctrl)) throw new InvalidOperationException(form + "." + ctrl + " is disabled");
			var r = pending = main.BeginInvoke((Action)(() => c.PerformClick()));
			Wait(() => r.IsCompleted || On(() => Application.OpenForms.Cast<Form>().Any(f => f.Modal)), 60);
			if (r.IsCompleted) main.EndInvoke(r);     // a handler that threw fails the test
			Check();
		}

		public void Pick(string form, string ctrl, int index) { var c = (ComboBox)Find(form, ctrl); On(() => c.SelectedIndex = index); }
		public void Type(string form, string ctrl, string s) { var c = Find(form, ctrl); On(() => c.Text = s); }

		// Answers the ID dialog (formDLG) or presses a button of the OK / Cancel dialog a click
		// opened, and waits until that click has been handled.
		public void Answer(string s)
		{
			Dialog("formDLG", () => Type("formDLG", "txtMsg", s), "btnOk");
		}

		public void Confirm(string button) { Dialog("formDlgOkCancel", () => { }, button); }

		void Dialog(string form, Action fill, string button)
		{
			var opener = pending;
			Assert(Wait(() => IsOpen(form), 10), "no " + form);
			fill();
			Click(form, button);
			Wait(() => opener.IsCompleted, 60);
		}

		static void Assert(bool b, string what) { if (!b) throw new InvalidOperationException(what); }

		public string Log() { return ReadLog(Dir); }

		public static string ReadLog(string dir)
		{
			string f = Path.Combine(dir, "Eng5AppCsDemo.log");
			if (!File.Exists(f)) return "";
			using (var r = new StreamReader(new FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
				return r.ReadToEnd();
		}

		public static bool Wait(Func<bool> cond, int seconds)
		{
			for (var t = DateTime.Now.AddSeconds(seconds); DateTime.Now < t; Thread.Sleep(100))
				if (cond()) return true;
			return cond();
		}

		// The log length now: WaitLog(pattern, from) then looks only at what came after.
		public int Mark() { return Log().Length; }

		public bool WaitLog(string pattern, int from = 0, int seconds = 30)
		{
			return Wait(() => { string l = Log(); return Regex.IsMatch(l.Substring(Math.Min(from, l.Length)), pattern); }, seconds);
		}

		// Starts the engine in the given role (0 host, 1 equipment) as the Start button does.
		public void Start(int side)
		{
			Pick("formMain", "cbSide", side);
			Click("formMain", "btnStart");
		}

		// Stops the engine, closes formMain once it allows it, and waits for the UI thread to end
		// (it holds the demo's start mutex until then).
		public void Close()
		{
			if (Enabled("formMain", "btnStop")) Click("formMain", "btnStop");
			Wait(() => Enabled("formMain", "btnStart"), 60);
			On(() => { main.Close(); return 0; });
			if (!ui_thread.Join(30000)) throw new TimeoutException("formMain not closed");
		}
	}

	public static class Peer
	{
		public static int Main(string[] args)
		{
			var ui = new Ui(Environment.CurrentDirectory);
			ui.Start(args[0] == "host" ? 0 : 1);
			Console.WriteLine("ok");
			for (string line; (line = Console.ReadLine()) != null && line != "quit"; )
			{
				string[] c = line.Split(new[] { ' ' }, 4);
				try
				{
					if (c[0] == "click") ui.Click(c[1], c[2]);
					else if (c[0] == "pick") ui.Pick(c[1], c[2], int.Parse(c[3]));
					else if (c[0] == "type") ui.Type(c[1], c[2], c.Length > 3 ? c[3] : "");
					else if (c[0] == "answer") ui.Answer(c[1]);
					Console.WriteLine("ok");
				}
				catch (Exception ex) { Console.WriteLine("err " + ex.Message); }
			}
			ui.Close();
			return 0;
		}
	}
}
