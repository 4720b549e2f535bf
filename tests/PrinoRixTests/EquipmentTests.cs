// This process's demo is the equipment, the peer demo the host.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using Xunit;

namespace PrinoRixTests
{
	public class EquipmentTests : IClassFixture<EquipmentDemos>
	{
		readonly EquipmentDemos d;
		readonly Ui ui;

		public EquipmentTests(EquipmentDemos d) { this.d = d; ui = d.Local; }

		void Open(string button, string form)
		{
			ui.Click("formMain", button);
			Assert.True(ui.IsOpen(form));
			Assert.False(ui.Enabled("formMain", button));
		}

		void Quit(string button, string form, string quit = "btnQuit")
		{
			ui.Click(form, quit);
			Assert.False(ui.IsOpen(form));
			Assert.True(ui.Enabled("formMain", button));
		}

		[Fact]
		public void StartConnectsBothRoles()       // J01 J03 J04 J07
		{
			Assert.True(Ui.Wait(() => ui.Color("formMain", "lampGEMconnection") == Color.Lime, 10));
			Assert.True(Ui.Wait(() => ui.Color("formMain", "lampHSMS") == Color.Lime, 10));
			Assert.False(ui.Enabled("formMain", "btnStart"));
			Assert.True(d.Remote.WaitLog(@"enable callback\(\) end_status = 0"));
			int m = ui.Mark();
			ui.Click("formMain", "btnSN");
			Assert.True(ui.WaitLog("S/N : ", m));
		}

		[Fact]
		public void LocalVariablesEventsAlarms()   // J14 J15 J17 J18 J19 J20 J23 J26 J28 J44
		{
			int m = ui.Mark();
			Open("btnEc", "formEC");
			ui.Click("formEC", "btnGetVal");
			Assert.True(ui.WaitLog("DEMO01", m));
			ui.Type("formEC", "txtVal", "DEMO02");
			ui.Click("formEC", "btnSetVal");
			ui.Click("formEC", "btnGetVal");
			Assert.True(ui.WaitLog("set OK(.|\n)*DEMO02", m));
			Quit("btnEc", "formEC");
			foreach (var f in new[] { "Sv:formSV", "Dv:formDV", "V:formV" })
			{
				string b = "btn" + f.Split(':')[0], form = f.Split(':')[1];
				m = ui.Mark();
				Open(b, form);
				ui.Click(form, "btnGetFormat");
				Assert.True(ui.WaitLog("fmt   = ", m));
				Quit(b, form);
			}
			Open("btnSv", "formSV");
			ui.Click("formSV", "btnShowDgv");
			Assert.False(ui.Enabled("formSV", "btnShowDgv"));
			var dgv = (Form)ui.Find("formDgv", "");
			var view = (ToolStripMenuItem)ui.On(() => ((MenuStrip)dgv.Controls["menuMain"]).Items["menuView"]);
			var menu = ui.On(() => view.DropDownItems["menuTimerInterval"]);
			dgv.BeginInvoke((Action)menu.PerformClick);
			Assert.True(Ui.Wait(() => ui.IsOpen("formTimerValue"), 10));
			ui.Pick("formTimerValue", "cbInterval", 4);
			ui.Click("formTimerValue", "btnOK");
			ui.On(() => { dgv.Close(); return 0; });
			Assert.True(ui.Enabled("formSV", "btnShowDgv"));
			Assert.Equal("5", File.ReadAllLines(Path.Combine(ui.Dir, "timer_sv.txt"))[1]);
			Quit("btnSv", "formSV");
			foreach (var f in new[] { "Limit:formLIMIT:btnGetVLimt:ojb_info.get", "Ce:formCE:btnGetContent:TCE_CONTENT Class",
				"Rp:formRP:btnGetContent:TRP_CONTENT Class", "Al:formAL:btnName:name = ", "Spool:formSPOOL:btnSet:req_class.set" })
			{
				var p = f.Split(':');
				m = ui.Mark();
				Open("btn" + p[0], p[1]);
				ui.Click(p[1], p[2]);
				Assert.True(ui.WaitLog(Regex.Escape(p[3]), m), p[1]);
				Quit("btn" + p[0], p[1]);
			}
		}
	
		// Allocates id in form (the ID dialog), stores the screen values, reads them back.
		void AllocSetGet(string button, string form, string id, string got, string set = "btnSetInfo", string get = "btnGetInfo")
		{
			int m = ui.Mark();
			Open(button, form);
			ui.Click(form, "btnAlloc");
			ui.Answer(id);
			if (form == "formTRACE") ui.Click(form, "btnAddSvid");
			ui.Click(form, set);
			ui.Click(form, get);
			Assert.True(ui.WaitLog(@"alloc_id\(\) ei = \d+(.|\n)*set\(\)  ei=0(.|\n)*" + got, m), form);
			Quit(button, form);
		}

		[Fact]
		public void LocalObjects()                 // J21 J31 J35 J37 J38 J39 J40 J42
		{
			int m = ui.Mark();
			Open("btnPp", "formPP");
			ui.Click("formPP", "btnAlloc");
			ui.Answer("PP_T1");
			ui.Type("formPP", "txtPpbody", "BODY_T1");
			ui.Click("formPP", "btnSetInfo");
			ui.Click("formPP", "btnGetInfo");
			Assert.True(ui.WaitLog(@"PP get\(\) ei = 0(.|\n)*BODY_T1", m));
			Quit("btnPp", "formPP");
			m = ui.Mark();
			Open("btnRcp", "formRCP");
			ui.Click("formRCP", "btnAlloc");
			ui.Answer("RCP_T1");
			ui.Type("formRCP", "txtRcpbody", "BODY_T1");
			ui.Click("formRCP", "btnSetInfo");
			ui.Click("formRCP", "btnGetInfo");
			Assert.True(ui.WaitLog(@"M_RCP.get\(\) ei = 0(.|\n)*BODY_T1", m));
			Quit("btnRcp", "formRCP");
			AllocSetGet("btnCar", "formCAR", "CAR_T1", "carid = CAR_T1  ei=0");
			AllocSetGet("btnSubst", "formSUBST", "SUBST_T1", "hist_count");
			AllocSetGet("btnPrj", "formPRJ", "PRJ_T1", "get\\(\\) ei=0");
			AllocSetGet("btnCj", "formCJ", "CJ_T1", "get\\(\\) ei=0");
			AllocSetGet("btnFpp", "formFPP", "FPP_T1", "get\\(\\) ei=0");
			AllocSetGet("btnTrace", "formTRACE", "9", "get\\(\\) ei = 0", "btnSet", "btnGet");
		}
	
		[Fact]
		public void ReportsReachTheHost()          // J05 J25 J29 J34 J36 J50, host J72 J74 J75 J76
		{
			int r = d.Remote.Mark();
			Open("btnCe", "formCE");
			ui.Click("formCE", "btnNEvent");
			Assert.True(d.Remote.WaitLog("TCE_CONTENT", r));
			Quit("btnCe", "formCE");
			Open("btnAl", "formAL");
			ui.Pick("formAL", "cbAlFlag", 1);
			ui.Click("formAL", "btnNAlarm");
			Assert.True(d.Remote.WaitLog("S5F1 : Alarm Report", r));
			Quit("btnAl", "formAL");
			ui.Pick("formMain", "cbBlock", 1);         // wait for the reply
			int m = ui.Mark();
			Open("btnTermMsg", "formS10F1");
			ui.Type("formS10F1", "txtMsg", "HELLO_HOST");
			ui.Click("formS10F1", "btnSendS10F1");
			Assert.True(d.Remote.WaitLog("text  = HELLO_HOST", r));
			Assert.True(ui.WaitLog(@"S10F1 send_wait\(\) ei = 0", m));
			Quit("btnTermMsg", "formS10F1", "btnCancel");
			Open("btnPp", "formPP");
			ui.Click("formPP", "btnAlloc");
			ui.Answer("PP_E1");
			ui.Click("formPP", "btnSendS7F27");
			ui.Click("formPP", "btnSendS7F29");
			Assert.True(d.Remote.WaitLog("S7F27 : Process Program Send(.|\n)*S7F29 : Process Program Verification", r));
			Assert.True(ui.WaitLog(@"S7F27 send_wait\(\) ei = 0(.|\n)*S7F29 send_wait\(\) ei = 0", m));
			Quit("btnPp", "formPP");
			Open("btnFpp", "formFPP");                 // J36, host J71 J80
			ui.Click("formFPP", "btnAlloc");
			ui.Answer("FPP_E1");
			ui.Click("formFPP", "btnSetInfo");
			ui.Click("formFPP", "btnS7F23");
			Assert.True(ui.WaitLog(@"s7f23 Callback\(\) end_status = 0", m));
			ui.Click("formFPP", "btnS7F25");
			Assert.True(ui.WaitLog(@"s7f25_send callback\(\) end_status = 0(.|\n)*id         = FPP_E1", m));
			Quit("btnFpp", "formFPP");
			ui.Pick("formMain", "cbBlock", 0);
		}
	
		[Fact]
		public void MainWindowTools()              // J06 J08 J09 J10 J11 J12 J13
		{
			int m = ui.Mark();
			foreach (var b in new[] { "btnFreeTrid", "btnGetMemBusyCount", "btnEng5Info", "btnHSMSMon", "btnCkBackup" })
				ui.Click("formMain", b);
			Assert.True(ui.WaitLog("free MGR_TAB(.|\n)*malloc mem busy count(.|\n)*pass_app_list(.|\n)*logmon2.exeを起動しました(.|\n)*Backup File Check Result", m));
			Open("btnAck", "formAckSet");
			ui.Click("formAckSet", "btnSet");
			Quit("btnAck", "formAckSet");
			Assert.True(File.Exists(Path.Combine(ui.Dir, "ack_list.txt")));
			Open("btnRestore", "formRestore");
			ui.Click("formRestore", "btnOK");
			Quit("btnRestore", "formRestore", "btnReturn");
			Assert.True(ui.Enabled("formMain", "btnV"));
			Open("btnS9FxBtn", "form_S9Fx");
			ui.Click("form_S9Fx", "btnGetStatus");
			Assert.True(ui.WaitLog("S9Fx_polling status", m));
			ui.On(() => { ((Form)ui.Find("form_S9Fx", "")).Close(); return 0; });
			Assert.True(ui.Enabled("formMain", "btnS9FxBtn"));
			ui.Click("formLog", "btnResetFile");
			ui.Confirm("btnOk");
			Assert.True(ui.Log().Length < m);
		}
	}
}
