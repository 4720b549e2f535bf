// This process's demo is the host, the peer demo the equipment. Sends wait for the reply (cbBlock 1),
// so "SxFy send_wait() ei = 0" in the host's log means the equipment answered.
using System;
using System.Text.RegularExpressions;
using Xunit;

namespace PrinoRixTests
{
	public class HostTests : IClassFixture<HostDemos>
	{
		readonly HostDemos d;
		readonly Ui ui;

		public HostTests(HostDemos d) { this.d = d; ui = d.Local; ui.Pick("formMain", "cbBlock", 1); }

		// Opens form with button, clicks each of clicks ("ctrl=text" types text), expects every message of sent
		// answered (an entry with a space is the log pattern itself).
		void Send(string button, string form, string[] clicks, params string[] sent)
		{
			int m = ui.Mark();
			ui.Click("formMain", button);
			foreach (var c in clicks) if (c.Contains("=")) ui.Type(form, c.Split('=')[0], c.Split('=')[1]); else ui.Click(form, c);
			foreach (var s in sent) Assert.True(ui.WaitLog(s.Contains(" ") ? s : s + @" send_wait\(\) ei ?= ?0", m), form + " " + s);
			ui.Click(form, form == "formS10F1" ? "btnCancel" : "btnQuit");
			Assert.True(ui.Enabled("formMain", button));
		}

		// Starts form's repeat (start: its timer sends msg), waits for two answers, stops it.
		void Repeat(string button, string form, string pre, string msg, string start = "btnEnable", string stop = "btnDisable")
		{
			int m = ui.Mark();
			ui.Click("formMain", button);
			if (pre != null) ui.Click(form, pre);
			ui.Click(form, start);
			Assert.True(Ui.Wait(() => Regex.Matches(ui.Log().Substring(m), msg + @" send_wait\(\) ei = 0").Count >= 2, 30), form);
			ui.Click(form, stop);
			Assert.True(ui.Enabled(form, start));
			ui.Click(form, "btnQuit");
		}

		// Starts form's repeat after set, for a send that gets no answer (logged, if given): the repeat goes on.
		void RepeatUnanswered(string button, string form, Action set, string logged)
		{
			int m = ui.Mark();
			ui.Click("formMain", button);
			set();
			ui.Click(form, "btnEnable");
			Assert.True(Ui.Wait(() => int.TryParse(ui.Text(form, "txtCount"), out var n) && n >= 3, 10) && ui.WaitLog(logged ?? "", m), form + " " + logged);
			ui.Click(form, "btnDisable");
			ui.Click(form, "btnQuit");
		}

		[Fact]
		public void EngineAnswersVariableAndEventRequests()    // J16 J17 J20 J22 J24 J30 J33 J45, eq J62 J77 J78 J79 J80
		{
			Send("btnEc", "formEC", new[] { "btnAdd", "btnS2F13", "btnS2F15", "btnS2F29" }, "S2F13", "S2F15", "S2F29");
			Repeat("btnEc", "formEC", "btnAdd", "S2F13");
			Send("btnEc", "formEC", new[] { "btnReset", "btnS2F13" }, @"S2F13 send_wait\(\) ei = 0\n.*\n.*vid count = 6\n");     // J16: an empty list asks for every EC
			RepeatUnanswered("btnEc", "formEC", () => ui.Pick("formEC", "cbSelMsg", 1), "!! no ID setting");   // S2F15 with no ID
			int c = ui.Mark();                          // S2F13 refused while communication is disabled
			ui.Pick("formMain", "cbBlock", 0);
			ui.Click("formMain", "btnDisable");
			RepeatUnanswered("btnEc", "formEC", () => ui.Pick("formEC", "cbSelMsg", 0), @"send_S2F13\(\) ei = -1");
			ui.Click("formMain", "btnEnable");
			Assert.True(ui.WaitLog(@"enable callback\(\) end_status = 0", c, 60));
			ui.Pick("formMain", "cbBlock", 1);
			Send("btnSv", "formSV", new[] { "btnAdd", "btnS1f3", "btnS1F11" }, "S1F3", "S1F11");
			Repeat("btnSv", "formSV", "btnAdd", "S1F3", "btnCont", "btnCont");
			int m = ui.Mark();                          // J17: the list SV alone, then every SV (an empty list)
			ui.Click("formMain", "btnSv");
			ui.Pick("formSV", "cbId", 28);
			foreach (var b in new[] { "btnReset", "btnAdd", "btnS1f3", "btnReset", "btnS1f3", "btnQuit" }) ui.Click("formSV", b);
			Assert.True(ui.WaitLog(@"vid count = 1\n(.*\n){4}.* 0\. vid = 0 (.|\n)*vid count = \d+(.|\n)*size   = 2\n.*\n.* 0\. vid = 0 ", m));
			Send("btnCe", "formCE", new[] { "btnS2F37", "btnS6F15" }, "S2F37", "S6F15");
			Send("btnAl", "formAL", new[] { "btnS5F5" }, "S5F5");
			Send("btnPp", "formPP", new[] { "btnSendS7F19" }, "S7F19");
			Send("btnLimit", "formLIMIT", new[] { "btnAdd", "btnS2F47" }, "S2F47");
		}

		[Fact]
		public void LimitsAreDefinedOnTheEquipment()   // J20 S2F45, eq J63
		{
			int m = ui.Mark(), r = d.Remote.Mark();
			ui.Click("formMain", "btnLimit");
			foreach (var v in new[] { 2, 4 })           // ANIM and LCNOM (U4), one limit row made at run time
			{
				ui.Pick("formLIMIT", "cbId", v);
				ui.Pick("formLIMIT", "cbCount", 1);
				foreach (var t in new[] { "txtId1=1", "txtLow1=" + v * 10, "txtUpp1=" + v * 20 }) ui.Type("formLIMIT", t.Split('=')[0], t.Split('=')[1]);
				ui.Click("formLIMIT", "btnSetVLimit");
			}
			ui.Click("formLIMIT", "btnReset");
			foreach (var v in new[] { 2, 4 }) { ui.Pick("formLIMIT", "cbId", v); ui.Click("formLIMIT", "btnAdd"); }
			foreach (var b in new[] { "btnS2F45", "btnQuit" }) ui.Click("formLIMIT", b);
			Assert.True(ui.WaitLog(@"obj_info.set\(\) ei = 0(.|\n)*S2F45 send_wait\(\) ei = 0(.|\n)*vlaack   = 0", m));
			Assert.True(d.Remote.WaitLog(@"s2f45 : Define Variable Limit Attribute(.|\n)*vlaack   = 0", r));
			r = d.Remote.Mark();
			foreach (var c in new[] { "click formMain btnLimit", "pick formLIMIT cbId 2", "click formLIMIT btnGetVLimt", "pick formLIMIT cbId 4", "click formLIMIT btnGetVLimt", "click formLIMIT btnQuit" })
				d.Remote.Do(c);                         // both VIDs hold their own limits on the equipment
			Assert.True(d.Remote.WaitLog(@"upperdb  = 40\n.*lowerdb  = 20(.|\n)*upperdb  = 80\n.*lowerdb  = 40", r));
			m = ui.Mark(); r = d.Remote.Mark();       // a VID without limits (Clock) stops the S2F45; a reopened window sends what its list shows
			ui.Click("formMain", "btnLimit");
			foreach (var v in new[] { 4, 6 }) { ui.Pick("formLIMIT", "cbId", v); ui.Click("formLIMIT", "btnAdd"); }
			ui.Click("formLIMIT", "btnS2F45");
			Assert.True(ui.WaitLog("!! vid = Clock has no limit definition", m));
			ui.Click("formLIMIT", "btnQuit");
			ui.Click("formMain", "btnLimit");
			ui.Pick("formLIMIT", "cbId", 4);
			foreach (var b in new[] { "btnAdd", "btnS2F45", "btnQuit" }) ui.Click("formLIMIT", b);
			Assert.True(ui.WaitLog(@"S2F45 send_wait\(\) ei = 0", m) && d.Remote.WaitLog(@"vid count  = 1\s", r));
			Assert.DoesNotMatch(@"vid count  = [^1]", Ui.ReadLog(d.Remote.Dir).Substring(r));
		}

		[Fact]
		public void DemoAnswersHostCommands()                  // J46 J47 J48 J49 J50, eq J64 J66 J67
		{
			int r = d.Remote.Mark();
			ui.Click("formMain", "btnCar");              // S2F41 names a carrier the host knows
			ui.Click("formCAR", "btnAlloc");
			ui.Answer("CAR_H1");
			ui.Click("formCAR", "btnSetInfo");
			ui.Click("formCAR", "btnQuit");
			Send("btnS2F41", "formS2F41", new[] { "btnSend" }, "S2F41");
			Send("btnS3F17", "formS3F17", new[] { "btnSetAll", "btnSend" }, "S3F17");
			Repeat("btnS3F17", "formS3F17", "btnSetAll", "S3F17", "btnCont", "btnCont");
			Send("btnPort", "formPort", new[] { "btnAdd", "btnSetAll", "btnSend", "btnAddAllPort", "btnSendA", "btnGAdd", "btnGSetAll", "btnGSend" }, "S3F25", "S3F27", "S3F23",
				@"para count = 3\s(.|\n)*S3F25(.|\n)*para count = 3\s(.|\n)*S3F23");     // 全設定 starts the list anew
			Send("btnTermMsg", "formS10F1", new[] { "btnSendS10F3" }, "S10F3");
			Assert.True(d.Remote.WaitLog("S2F41(.|\n)*S3F17(.|\n)*S3F25(.|\n)*S3F27(.|\n)*S3F23", r));
		}
	
		[Fact]
		public void WorkProcessRunsACarrier()      // J52-J60, eq J53 J54 J55 J66 J68 J69 J70, J74
		{
			Assert.Contains("JobList setup end", ui.Log());
			int m = ui.Mark(), r = d.Remote.Mark();
			d.Remote.Do("click formMain btnWpStart");
			ui.Click("formMain", "btnWpStart");
			Assert.True(ui.IsOpen("formMonitor"));
			Assert.True(d.Remote.WaitLog("s6f11 ceid=15861", r, 180));
			Assert.Matches(@"v value= RCP_01(.|\n)*v value= PJ_01(.|\n)*v value= CJ_01", ui.Log().Substring(m));    // eq's RP_Job carries the host's ids
			ui.Click("formMonitor", "btnOffline");
			ui.Click("formMonitor", "btnOnline");
			Assert.True(d.Remote.WaitLog("S1F15 : Offline Request(.|\n)*S1F17", r));
			ui.Click("formMain", "btnState");
			Assert.True(ui.WaitLog(@"send_s1f15 callback\(\) end_status = 0(.|\n)*s1f17_send callback  end_status = 0(.|\n)*load    state", m));
			foreach (var b in new[] { "btnManual", "btnAuto", "btnReset" }) ui.Click("formMonitor", b);     // J59, eq J66
			Assert.True(Ui.Wait(() => Regex.Matches(ui.Log().Substring(m), "send_s3f27 callback end_status = 0").Count == 2, 30));
			Assert.Equal("AUTO", ui.Text("formMonitor", "txtAcc"));
			Assert.Equal("", ui.Text("formMonitor", "txtAlarm"));
			d.Remote.Do("click formMain btnLoadStop");
			d.Remote.Do("click formMain btnWpStop");
			int s = d.Remote.Mark();                    // the stop returns once the workers have ended: no event of theirs comes after it
			ui.Click("formMain", "btnWpStop");
			Assert.True(ui.Enabled("formMain", "btnWpStart"));
			Assert.False(d.Remote.WaitLog("s6f11 ceid", s, 2));
			ui.On(() => { ((System.Windows.Forms.Form)ui.Find("formMonitor", "")).Close(); return 0; });   // ﾓﾆﾀｰ画面 opens it again
			ui.Click("formMain", "btnMonitor");
			Assert.True(ui.IsOpen("formMonitor"));
			Assert.False(ui.Enabled("formMain", "btnMonitor"));
			foreach (var c in new[] { "click formMain btnAck", "pick formAckSet cbS15F13 1", "click formAckSet btnSet", "click formAckSet btnQuit", "click formMain btnWpStart" })
				d.Remote.Do(c);                         // J70: a refused S15F13 ends the host's run with its rmack
			m = ui.Mark();
			ui.Click("formMain", "btnWpStart");
			Assert.True(ui.WaitLog(@"!! S15F13 rmack = 1
", m, 60));
			foreach (var c in new[] { "click formMain btnAck", "click formAckSet btnDefault", "click formAckSet btnQuit", "click formMain btnLoadStop", "click formMain btnWpStop" })
				d.Remote.Do(c);
			ui.Click("formMain", "btnWpStop");
			foreach (var c in new[] { "click formMain btnAck", "pick formAckSet cbS16F11 0", "click formAckSet btnSet", "click formAckSet btnQuit", "click formMain btnWpStart" })
				d.Remote.Do(c);                         // a refused S16F11 leaves the equipment waiting for its job: an S16F15 then brings it
			m = ui.Mark(); r = d.Remote.Mark();
			ui.Click("formMain", "btnWpStart");
			Assert.True(ui.WaitLog("!! S16F11 acka error", m, 60));
			Alloc("btnPrj", "formPRJ", "PRJ_H5");
			Send("btnPrj", "formPRJ", new[] { "btnS16F15" }, "S16F15");
			Assert.True(d.Remote.WaitLog(@"S16F15 : Multi PRJob Create(.|\n)*s6f11 ceid=15801", r));
			foreach (var c in new[] { "click formMain btnAck", "click formAckSet btnDefault", "click formAckSet btnQuit", "click formMain btnLoadStop", "click formMain btnWpStop" })
				d.Remote.Do(c);
			ui.Click("formMain", "btnWpStop");
			foreach (var c in new[] { "click formMain btnAck", "pick formAckSet cbS14F9 1", "click formAckSet btnSet", "click formAckSet btnQuit", "click formMain btnWpStart" })
				d.Remote.Do(c);                         // a refused S14F9 ends the host's run before its control job is ready
			m = ui.Mark();
			ui.Click("formMain", "btnWpStart");
			Assert.True(ui.WaitLog("S14F9 objack error", m, 60));
			Assert.False(Ui.Wait(() => ui.Text("formMonitor", "txtNote").Contains("Control Job Ready"), 2));
			foreach (var c in new[] { "click formMain btnAck", "click formAckSet btnDefault", "click formAckSet btnQuit", "click formMain btnLoadStop", "click formMain btnWpStop" })
				d.Remote.Do(c);
			ui.Click("formMain", "btnWpStop");
		}
	
		[Fact]
		public void HostFormsSendTheirRequests()   // J06 J32 J47 J50 J51, eq J61 J64 J67 J71
		{
			int m = ui.Mark(), r = d.Remote.Mark();
			ui.Click("formMain", "btnMsgSend");
			ui.Click("formSendReq", "btnS1F1");
			ui.Click("formSendReq", "btnS2F17");
			ui.Click("formSendReq", "btnS1F13");
			ui.Click("formSendReq", "btnS2F31");
			Assert.True(ui.WaitLog("Mdln    = DEMO01(.|\n)*DateTime = (.|\n)*S1F13 send OK(.|\n)*S2F32 ack = 0", m));
			ui.Click("formSendReq", "btnQuit");
			Assert.True(ui.Enabled("formMain", "btnMsgSend"));
			ui.Click("formMain", "btnPp");
			ui.Click("formPP", "btnAlloc");
			ui.Answer("PP_H1");
			ui.Type("formPP", "txtPpbody", "BODY_H1");
			ui.Click("formPP", "btnSetInfo");
			ui.Click("formPP", "btnQuit");
			Send("btnPp", "formPP", new[] { "btnSendS7F1", "btnSendS7F3" }, "S7F1", "S7F3");
			// the demo's S7F5 handler answers the PPID it decoded with a 10000-character test body, more than the
			// host's 1024-byte buffer holds (refused); length = L,2 (2) + A PP_H1 (2+5) + A body (3+10000)
			Send("btnMsgSend", "formSendReq", new[] { "btnS7F5" }, @"S7F5 SendRequest_wait\(\) ei=0(.|\n)*APP S7F6 rcvd\n.*length=10012 (.|\n)*!! Message format error");
			var t0 = DateTime.Now;
			Send("btnPp", "formPP", new[] { "btnSendS7F5" }, @"ppbody = 1{10000}");
			Assert.True(DateTime.Now - t0 < TimeSpan.FromSeconds(15), "the log window took " + (DateTime.Now - t0));   // 10,000 characters in one line
			Send("btnPp", "formPP", new[] { "btnGetInfo" }, @"ppid   = PP_H1\n.*ppbody = BODY_H1");     // the table's PP outlives the wait-mode form
			Send("btnPp", "formPP", new[] { "cbId=PP_NONE", "btnSendS7F5" }, @"S7F5 send_wait\(\) ei = -1");     // a PPID the host lacks: nothing sent, the form still closes
			Send("btnS2F49", "formS2F49", new[] { "btnCmdSet", "btnCpName", "btnCpName", "btnCpName", "btnCpName", "btnSend" }, "S2F49");
			Send("btnTermMsg", "formS10F1", new[] { "btnAdd", "btnSendS10F5" }, "S10F5");
			Assert.True(d.Remote.WaitLog("S7F1 : Process Program Inquire(.|\n)*S7F3(.|\n)*S2F49(.|\n)*para count = [2-9](.|\n)*S10F5", r));
		}
	
		[Fact]
		public void TraceAndReportSetup()          // J22 J27, eq J62 J78 J81, host J73
		{
			int m = ui.Mark(), r = d.Remote.Mark();
			ui.Click("formMain", "btnTrace");
			ui.Click("formTRACE", "btn3IDSet");
			ui.Click("formTRACE", "btnGet");
			ui.Click("formTRACE", "btnS2F23");
			Assert.True(ui.WaitLog(@"send_S2F23 Callback\(\) end_status = 0(.|\n)*S6F1 : Trace Data", m, 60));
			Assert.True(d.Remote.WaitLog("S2F23 : Trace Condition Received", r));
			foreach (var b in new[] { "btn_AllSet", "btnSet", "btnReset", "btnAddSvid", "btnSet", "btn_AllSet" }) ui.Click("formTRACE", b);   // All Set traces every SV listed; after a Set of one SV All Set still lists every SV
			Assert.Matches(@"# of SVID = (\d+)\n(.|\n)*svid_count   = \1\n(.|\n)*svid_count   = 1\n(.|\n)*# of SVID = \1\n", ui.Log().Substring(m));
			var ids = (System.Windows.Forms.ComboBox)ui.Find("formTRACE", "cbId");     // the last id deleted, Get takes the one now last
			ui.Pick("formTRACE", "cbId", ui.On(() => ids.Items.Count) - 1);
			foreach (var b in new[] { "btnDel", "btnGet", "btnGetList" }) ui.Click("formTRACE", b);
			Assert.Matches(@"trace_class.delete\(\)\n(.|\n)*trace_class.get\(\) ei = 0", ui.Log().Substring(m));
			Assert.Equal(0, ui.On(() => ids.SelectedIndex));    // Get List selects the first id again
			int l = ui.Mark();                           // a TOTSMP that is no number is refused, one padded with spaces is taken
			string tot = ui.Text("formTRACE", "txtTotSmp");
			ui.Type("formTRACE", "txtTotSmp", "x");
			ui.Click("formTRACE", "btnSet");
			Assert.Contains(" !!-1  ", ui.Log().Substring(l));
			ui.Type("formTRACE", "txtTotSmp", " " + tot + " ");
			ui.Pick("formTRACE", "cbSvId", 28);          // a trace of the list SV (SV_LinkList): its two items under its size
			foreach (var b in new[] { "btnReset", "btnAddSvid", "btnSet", "btnS2F23" }) ui.Click("formTRACE", b);
			Assert.True(ui.WaitLog(@"svid = 8254  SV_LinkList\s+\S+ \S+\s+L-size = 2\s+\S+ \S+\s+sval = \S+\s+\S+ \S+\s+sval = ", l, 60));
			ui.Click("formTRACE", "btnQuit");
			ui.Click("formMain", "btnRp");
			var t = DateTime.Now;
			foreach (var v in new[] { "5000/1", "5000/0", "5200/1", "5001/1" })   // no VIDs deletes 5000 on the equipment, 5200 with the DV the equipment lacks is refused, 5001 comes after its slot
			{
				t = DateTime.Now;                        // the report backup after the last one runs after the deletion
				ui.Type("formRP", "txtNewRpid", v.Split('/')[0]);
				ui.Type("formRP", "txtCount", "1");
				ui.Click("formRP", "btnNewRpid");
				ui.Type("formRP", "txtVidCount", v.Split('/')[1]);
				ui.Click("formRP", "btnInitLink");
				if (v == "5200/1") ui.Type("formRP", "cbVid", "DV_HostOnly");
				if (v.EndsWith("1")) ui.Click("formRP", "btnAddVid");
				ui.Click("formRP", "btnS2F33");
			}
			Assert.Equal(3, Regex.Matches(ui.Log().Substring(m), @"S2F33 send_wait\(\) ei = 0\s+\S+ \S+\s+drack = 0").Count);
			Assert.Matches(@"S2F33 send_wait\(\) ei = 0\s+\S+ \S+\s+drack = 1", ui.Log().Substring(m));
			ui.Click("formRP", "btnRefresh");
			ui.Click("formRP", "btnQuit");
			foreach (var f in new[] { "RP/cbId", "CE/cbRpId" })   // the new report is listed under the equipment's name
			{
				ui.Click("formMain", "btn" + f.Substring(0, 2));
				var c = (System.Windows.Forms.ComboBox)ui.Find("form" + f.Split('/')[0], f.Split('/')[1]);
				Assert.True(ui.On(() => c.Items.Contains("RP_5000")), f);
				ui.Click("form" + f.Split('/')[0], "btnQuit");
			}
			r = d.Remote.Mark();                          // the equipment lists the reports left (none left by the refused 5200) and backs them up
			foreach (var c in new[] { "click formMain btnRp", "click formRP btnGetList", "click formRP btnRefresh", "click formRP btnQuit", "click formMain btnCe", "click formCE btnRefresh", "click formCE btnQuit" })
				d.Remote.Do(c);
			Assert.True(d.Remote.WaitLog(@"no. of Report = \d+\s(.|\n)*\d\. =  5001 RP_5001", r));
			Assert.DoesNotContain("RP_5000", Ui.ReadLog(d.Remote.Dir).Substring(r));
			Assert.True(Ui.Wait(() => System.IO.File.GetLastWriteTime(System.IO.Path.Combine(d.Root, "backup", "RP_bkup0.bkp")) > t, 40), "no report backup");
		}

		// Allocates id in form (the ID dialog) and stores the form's values under it.
		void Alloc(string button, string form, string id)
		{
			ui.Click("formMain", button);
			ui.Click(form, "btnAlloc");
			ui.Answer(id);
			ui.Click(form, "btnSetInfo");
			ui.Click(form, "btnQuit");
		}

		[Fact]
		public void HostSendsJobsAndQueries()      // J24 J27 J30 J33 J36 J41 J43 J45, eq J23 J68 J69 J71 J78 J79 J80
		{
			Alloc("btnCar", "formCAR", "CAR_H2");      // a process job names a carrier and a recipe
			Alloc("btnRcp", "formRCP", "RCP_H2");
			Alloc("btnPrj", "formPRJ", "PRJ_H2");
			Send("btnPrj", "formPRJ", new[] { "btnS16F11", "btnS16F15", "btnS16F5", "btnS16F17", "btnS16F19", "btnS16F21" },
				"S16F11", "S16F15", "S16F5", "S16F17", @"S16F16 -----\n.*prj_count = 1\n.*prjid   = (\S+)\n(.|\n)*S16F18 -----\n.*prj_count = 1\n.*prjid   = \1\n.*acka      = true", "S16F19", "S16F21");
			Repeat("btnPrj", "formPRJ", null, "S16F11");
			RepeatUnanswered("btnPrj", "formPRJ", () => ui.Type("formPRJ", "cbId", "PRJ_NONE"), "prj_info.get error");   // a PRJID the host lacks
			RepeatUnanswered("btnPrj", "formPRJ", () => ui.Type("formPRJ", "cbId", ""), null);   // no PRJID
			Alloc("btnCj", "formCJ", "CJ_H2");
			Send("btnCj", "formCJ", new[] { "btnS14F9", "btnS14F11", "btnS16F27" }, "S14F9", "S14F11", @"send_S16F27 Callback\(\) end_status = 0");
			Repeat("btnCj", "formCJ", null, "S14F9", "btnCont", "btnCont");
			Alloc("btnFpp", "formFPP", "FPP_H2");
			Send("btnFpp", "formFPP", new[] { "btnS7F23", "btnS7F25", "btnSendS7F23_big" },     // big: refused, the sends below answered
				@"s7f23 Callback\(\) end_status = 0", @"s7f25_send callback\(\) end_status = 0", "ackc7 = 1");
			int f = ui.Mark();                         // a wait-mode S7F25 leaves the table's own program as it was
			ui.Click("formMain", "btnFpp");
			ui.Pick("formFPP", "cbBlock", 1);
			foreach (var b in new[] { "btnS7F25", "btnGetInfo", "btnQuit" }) ui.Click("formFPP", b);
			Assert.True(ui.WaitLog(@"S7F25 send_wait\(block mode\) ei=0(.|\n)*fpp_class.get\(\) ei=0\s+\S+ \S+ -----.*\s+\S+ \S+\s+id         = FPP_H2\s", f));
			ui.Pick("formMain", "cbBlock", 0);         // a send-all answered through the callback leaves the host's links (CE 3's below)
			Send("btnCe", "formCE", new[] { "btnInit", "btnS2F35AllSend" }, @"send_S2F35 Callback\(\) end_status = 0\n.*\n.*lrack   = 0");
			ui.Pick("formMain", "cbBlock", 1);
			Send("btnCe", "formCE", new[] { "btnInit", "btnInitLink", "btnAddRpid", "btnS2F35", "btnS2F35AllSend" }, @"S2F35 send_wait\(\) ei = 0(.|\n)*S2F35 send_wait\(\) ei = 0");
			int r = d.Remote.Mark();
			foreach (var c in new[] { "click formMain btnCe", "click formCE getAllRpid", "click formCE btnQuit" }) d.Remote.Do(c);
			Assert.True(d.Remote.WaitLog(@"CE_ControlState\s+\S+ \S+\s+rpcount = 1\s+\S+ \S+\s+0\.  rpid=\s+1 RP_LoadPort\s", r));   // the equipment holds the linked report's own name
			int m = ui.Mark();
			ui.Click("formMain", "btnCe");               // a CE unlinked (0 RPIDs) alone; the others keep their reports
			ui.Type("formCE", "txtRpidCount", "0");
			foreach (var b in new[] { "btnInit", "btnInitLink", "btnS2F35", "getAllRpid" }) ui.Click("formCE", b);
			ui.Pick("formCE", "cbId", 3);
			ui.Click("formCE", "getAllRpid");
			ui.Click("formCE", "btnQuit");
			Assert.True(ui.WaitLog(@"lrack = 0(.|\n)*rpcount = 0(.|\n)*rpcount = 1", m));
			Send("btnRp", "formRP", new[] { "btnS6F19" }, "S6F19");
			Send("btnSpool", "formSPOOL", new[] { "cbRsdc=転送要求", "btnS6F23" }, @"send_S6F23 Callback\(\) end_status = 0");
			Send("btnAl", "formAL", new[] { "btnS5F3" }, @"s5f3 send_wait\(\) ei = 0\n.*ackc5 = \d");
			Send("btnPp", "formPP", new[] { "btnSendS7F17" }, "S7F17");
		}
	}

	public class SpoolDemos : Demos { public SpoolDemos() : base(0) { } }

	// The spool reset on a host and equipment of its own (the equipment's handler rebuilds its table, and keeps it when it refuses the reset).
	public class SpoolTests : IClassFixture<SpoolDemos>
	{
		readonly SpoolDemos d;
		public SpoolTests(SpoolDemos d) { this.d = d; }

		[Fact]
		public void SpoolResetIsAnswered()         // J44 J45, eq J65
		{
			var ui = d.Local;
			int m = ui.Mark(), r = d.Remote.Mark();
			ui.Click("formMain", "btnSpool");
			ui.Click("formSPOOL", "btnS2F43");
			Assert.True(ui.WaitLog(@"send_S2F43 Callback\(\) end_status = 0[\s\S]+rsack   = 0\s+\S+ \S+\s+count   = 0", m));   // no pair: accepted
			Assert.True(d.Remote.WaitLog("S2F43 Reset Stream", r));
			ui.Pick("formSPOOL", "cbStream", 4);          // S5F1: the equipment refuses every pair
			ui.Click("formSPOOL", "btnAdd");
			foreach (var c in new[] { "click formMain btnSpool", "pick formSPOOL cbStream 5", "pick formSPOOL cbFunction 5", "click formSPOOL btnAdd" })
				d.Remote.Do(c);                         // the equipment's own table holds S6F11
			m = ui.Mark();
			ui.Click("formSPOOL", "btnS2F43");
			Assert.True(ui.WaitLog(@"rsack   = 1\s+\S+ \S+\s+count   = 1\s+\S+ \S+\s+stream  = S5\s+\S+ \S+\s+strack  = 1[\s\S]+?  S5F1", m));
			r = d.Remote.Mark();
			foreach (var c in new[] { "click formSPOOL btnGet", "click formSPOOL btnQuit" })
				d.Remote.Do(c);                         // the refused reset left it
			Assert.True(d.Remote.WaitLog(@"S6 - Spool info -----\s+\S+ \S+\s+f count   = 1", r));
			ui.Click("formSPOOL", "btnS6F23");           // the request type Load selects (転送要求) is accepted
			Assert.True(ui.WaitLog(@"send_S6F23 Callback\(\) end_status = 0[\s\S]+rsda  = 0", m));
			ui.Click("formSPOOL", "btnQuit");
		}
	}
}
