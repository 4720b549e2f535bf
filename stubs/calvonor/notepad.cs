// Stand-in for the external text editor (notepad.exe) that 003_CalvoNor FormVConf opens as
//     notepad "<file>"
// with the definition file it names: shows that file's text in a window (nothing is saved).
using System;
using System.IO;
using System.Windows.Forms;

class notepad
{
	[STAThread]
	static void Main(string[] args)
	{
		string file = args.Length > 0 ? args[0] : "";
		TextBox t = new TextBox();
		t.Multiline = true;
		t.ReadOnly = true;
		t.ScrollBars = ScrollBars.Both;
		t.WordWrap = false;
		t.Dock = DockStyle.Fill;
		t.Text = File.Exists(file) ? File.ReadAllText(file).Replace("\r\n", "\n").Replace("\n", "\r\n") : "";
		Form f = new Form();
		f.Text = file + (File.Exists(file) ? "" : " (not found)");
		f.Width = 640;
		f.Height = 480;
		f.Controls.Add(t);
		Application.Run(f);
	}
}
