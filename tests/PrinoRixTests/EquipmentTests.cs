// This process's demo is the equipment, the peer demo the host.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using Xunit;

namespace PrinoRixTests
{
	/// <summary>
	/// Tests the equipment demo, which runs in this process as ui, while the host demo runs as a
	/// second process in d.Remote. xUnit builds the EquipmentDemos fixture once for the class, so
	/// every test shares one run tree, one engine and one host. Tests therefore set engine state
	/// back when they finish, for example by resizing arrays to 1, deleting carriers or resetting
	/// cbBlock. Each step reads the log length with Mark first and then waits for a regex from that
	/// point, so output from earlier steps cannot satisfy a later wait. Some checks skip the log
	/// and read the engine's tables directly through CYVADOR.
	/// </summary>
	public class EquipmentTests : IClassFixture<EquipmentDemos>
	{
		readonly EquipmentDemos d;
		readonly Ui ui;

		public EquipmentTests(EquipmentDemos d) { this.d = d; ui = d.Local; }

		/// <summary>
		/// Clicks a main-window button and requires its form to open while that button turns
		/// disabled, which shows that a form can be open only once per button.
		/// </summary>
		void Open(string button, string form)
		{
			ui.Click("formMain", button);
			Assert.True(ui.IsOpen(form));
			Assert.False(ui.Enabled("formMain", button));
		}

		/// <summary>
		/// Closes the form with its own quit button, which defaults to btnQuit; callers pass
		/// btnCancel or btnReturn for forms that use those. The main-window button must be enabled
		/// again afterwards.
		/// </summary>
		void Quit(string button, string form, string quit = "btnQuit")
		{
			ui.Click(form, quit);
			Assert.False(ui.IsOpen(form));
			Assert.True(ui.Enabled("formMain", button));
		}

		[Fact]
		public void StartConnectsBothRoles()       // J01 J03 J04 J07
		{
			// Polls the lamp colours for up to 10 s each, because the link may still be coming up
			// when this test runs first.
			Assert.True(Ui.Wait(() => ui.Color("formMain", "lampGEMconnection") == Color.Lime, 10));
			Assert.True(Ui.Wait(() => ui.Color("formMain", "lampHSMS") == Color.Lime, 10));
			Assert.False(ui.Enabled("formMain", "btnStart"));
			// The host's own log must show that its enable run ended with status 0.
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
			// The regex needs "set OK" to appear before DEMO02, so DEMO02 must come from the read
			// that follows the set.
			Assert.True(ui.WaitLog("set OK(.|\n)*DEMO02", m));
			Quit("btnEc", "formEC");
			// Each entry is "button suffix:form name", split on ':'.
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
			// Find with an empty control name yields the form itself, which is cast to Form here.
			var dgv = (Form)ui.Find("formDgv", "");
			var view = (ToolStripMenuItem)ui.On(() => ((MenuStrip)dgv.Controls["menuMain"]).Items["menuView"]);
			var menu = ui.On(() => view.DropDownItems["menuTimerInterval"]);
			// BeginInvoke lets the menu click open the timer dialog without blocking this thread.
			// The test then polls until formTimerValue exists.
			dgv.BeginInvoke((Action)menu.PerformClick);
			Assert.True(Ui.Wait(() => ui.IsOpen("formTimerValue"), 10));
			ui.Pick("formTimerValue", "cbInterval", 4);
			ui.Click("formTimerValue", "btnOK");
			ui.On(() => { dgv.Close(); return 0; });
			Assert.True(ui.Enabled("formSV", "btnShowDgv"));
			// Closing the table view saves the timer setting to timer_sv.txt; after picking index
			// 4, its second line must read "5".
			Assert.Equal("5", File.ReadAllLines(Path.Combine(ui.Dir, "timer_sv.txt"))[1]);
			Quit("btnSv", "formSV");
			// Each entry is "button suffix:form:action button:expected log text". Regex.Escape
			// makes the text match literally.
			foreach (var f in new[] { "Limit:formLIMIT:btnGetVLimt:ojb_info.get", "Ce:formCE:btnGetContent:TCE_CONTENT Class",
				"Rp:formRP:btnGetContent:TRP_CONTENT Class", "Al:formAL:btnName:name = ", "Spool:formSPOOL:btnSet:req_class.set" })
			{
				var p = f.Split(':');
				m = ui.Mark();
				Open("btn" + p[0], p[1]);
				ui.Click(p[1], p[2]);
				Assert.True(ui.WaitLog(Regex.Escape(p[3]), m), p[1]);
				// Only forms that have a table-view button go through Table.
				if (ui.Find(p[1], "btnShowDgv") != null) Table(p[1], p[0].ToLower());
				Quit("btn" + p[0], p[1]);
			}
			m = ui.Mark();
			Open("btnCe", "formCE");                   // J23: a CE's content holds its report's values
			var ce = (ComboBox)ui.Find("formCE", "cbId");
			// IndexOf gives -1 when the name is missing, which leaves nothing selected, so the
			// following log wait fails.
			ui.On(() => ce.SelectedIndex = ce.Items.IndexOf("CE_ReadyToLoad"));
			ui.Click("formCE", "btnGetContent");
			Assert.True(ui.WaitLog(@"RP_LoadPort\n.*v count = 7\n", m));
			Quit("btnCe", "formCE");
			Open("btnAl", "formAL");                   // J28: 無効 is kept, then 有効 again
			// Picks index 0 and then 1, each set and then read back. The regex requires an OFF
			// reading before an ON reading.
			foreach (var i in new[] { 0, 1 }) { ui.Pick("formAL", "cbOnOff", i); ui.Click("formAL", "btnSetEnable"); ui.Click("formAL", "btnGetEnabled"); }
			Assert.True(ui.WaitLog(@"aled get \(on/off\) -----\n.*OFF(.|\n)*aled get \(on/off\) -----\n.*ON", m));
			Quit("btnAl", "formAL");
		}
	
		[Fact]
		public void ArraysAndLists()               // J14 J15 J17: array and list buttons, read back from the engine
		{
			// Each entry is "button suffix:form:variable name:VID". The VID is used to resize the
			// variable back to 1 afterwards.
			foreach (var f in new[] { "Ec:formEC:OBJ:7", "Sv:formSV:SV_LoadportID:8200", "V:formV:SV_LoadportTransferStatus:8199" })
			{                                       // U2, U1, U1: set in the variable's own format
				var p = f.Split(':');
				int m = ui.Mark();
				Open("btn" + p[0], p[1]);
				var cb = (ComboBox)ui.Find(p[1], "cbId");
				if (p[0] == "Ec")                  // an A value (MDLN) is not resized: it stays A[6]
				{
					ui.On(() => cb.SelectedIndex = cb.Items.IndexOf("MDLN"));
					ui.Click(p[1], "btnChangeSize");
					Assert.True(ui.WaitLog(@"resize_array\(\) error", m));
					// Reads VID 1 straight from the engine: after the refused resize its asize is
					// still 6.
					var a = new CYVADOR.TV_INFO();
					CYVADOR.class_V.get(1, ref a);
					Assert.Equal(6, a.asize);
				}
				ui.On(() => cb.SelectedIndex = cb.Items.IndexOf(p[2]));
				ui.Type(p[1], "txtVal", "7");
				// The order matters: set the scalar 7, resize to 100, read, write the array, read
				// again.
				foreach (var b in new[] { "btnSetVal", "btnChangeSize", "btnGetArrayVal", "btnSetArrayVal", "btnGetArrayVal" }) ui.Click(p[1], b);
				// The first read must be 7 followed by 99 zeros, which is 100 elements. The second
				// must be 5, 6, then 97 more values, then 104, which is again 100 elements.
				Assert.True(ui.WaitLog(@"value = 7(, 0){99}, [\s\S]*set OK[\s\S]*value = 5, 6, (\d+, ){97}104, ", m), p[1]);
				// Resizing back to 1 keeps the variable scalar for the other tests.
				CYVADOR.class_V.resize_V_array(uint.Parse(p[3]), 1);
				if (p[0] != "Ec")                  // the list SV: resized to 8, 3 set one by one twice (the same slots), then all 3 at once
				{
					ui.On(() => cb.SelectedIndex = cb.Items.IndexOf("SV_LinkList"));
					ui.Click(p[1], "btnVidListSize");
					ui.Type(p[1], "txtVidCount", "3");
					ui.Click(p[1], "btnSetListOne");
					ui.Click(p[1], "btnSetListOne");
					string one = Links();
					ui.Click(p[1], "btnSetListAll");
					Assert.True(ui.WaitLog(@"resize_L_VidList\(\) OK[\s\S]*set_L_VidList\(\) OK[\s\S]*set_(L_VidList|V_Linklist_all)\(\) OK", m), p[1]);
					// For Sv the expected IDs are 20000,20001,20002; otherwise they are
					// 20007,20006,20005. After the two single sets the list size is 8, and after
					// the all-at-once set it is 3.
					string ids = string.Join(",", Enumerable.Range(0, 3).Select(i => 20000 + (p[0] == "Sv" ? i : 7 - i)));
					Assert.Equal("8:" + ids + " 3:" + ids, one + " " + Links());
				}
				Quit("btn" + p[0], p[1]);
			}
			// formDV's 配列値設定 writes the DV's array (DV_Count, U4, resized to 100) in the engine
			Open("btnDv", "formDV");
			var dv = (ComboBox)ui.Find("formDV", "cbId");
			ui.On(() => dv.SelectedIndex = dv.Items.IndexOf("DV_Count"));
			ui.Click("formDV", "btnChangeSize");
			ui.Click("formDV", "btnSetArrayVal");
			var v = new CYVADOR.TV_INFO();
			CYVADOR.class_V.get(2001, ref v);
			// Offset 396 is 99 × 4, the last U4 of 100. So the array must run from 5 to 104.
			Assert.Equal("100 5 104", v.asize + " " + System.Runtime.InteropServices.Marshal.ReadInt32(v.value) + " " + System.Runtime.InteropServices.Marshal.ReadInt32(v.value, 396));
			CYVADOR.class_V.resize_V_array(2001, 1);
			Quit("btnDv", "formDV");
		}

		/// <summary>
		/// Reads VID 8254 from the engine as "link size:first link_v_count linked VIDs".
		/// </summary>
		static string Links()
		{
			var v = new CYVADOR.TV_INFO();
			CYVADOR.class_V.get(8254, ref v);
			return v.link_v_size + ":" + string.Join(",", v.link_vid_list.Take(v.link_v_count));
		}

		// The table view of form: refreshed, its timer on (saved at close), the CE table exported as HTML (J19).
		void Table(string form, string kind)
		{
			ui.Click(form, "btnShowDgv");
			var dgv = (Form)ui.Find("formDgv", "");
			var menu = (MenuStrip)ui.On(() => dgv.Controls["menuMain"]);
			var view = (ToolStripMenuItem)ui.On(() => menu.Items["menuView"]);
			// Refreshes the table and turns its timer on; "mrenuRefresh" is the item's name as the
			// form defines it.
			ui.On(() => { view.DropDownItems["mrenuRefresh"].PerformClick(); view.DropDownItems["menuTimerOn"].PerformClick(); return 0; });
			Assert.True(ui.On(() => ((DataGridView)dgv.Controls["dgv"]).Rows.Count) > 0, form);
			string html = Path.Combine(ui.Dir, "CE_info.html");
			if (kind == "ce")
			{
				// The HTML export shows a modal dialog, so it is started with BeginInvoke and the
				// test waits for any modal form to appear.
				dgv.BeginInvoke((Action)ui.On(() => menu.Items["menuHtml"]).PerformClick);
				Assert.True(Ui.Wait(() => ui.On(() => Application.OpenForms.Cast<Form>().Any(f => f.Modal)), 10));
				ui.On(() =>
				{
					var f = Application.OpenForms.Cast<Form>().First(x => x.Modal);
					var all = new List<Control> { f };
					// Collects every nested control by appending children while walking the
					// growing list by index.
					for (int i = 0; i < all.Count; i++) all.AddRange(all[i].Controls.Cast<Control>());
					// Points the dialog's file box, identified by its "_info.html" text, at the
					// test path and confirms through the dialog's AcceptButton.
					all.OfType<ComboBox>().First(c => c.Text.EndsWith("_info.html")).Text = html;
					((Button)f.AcceptButton).PerformClick();
					return 0;
				});
				// Waits until the exported file holds at least one table cell.
				Assert.True(Ui.Wait(() => File.Exists(html) && File.ReadAllText(html).Contains("<td>"), 10));
			}
			ui.On(() => { dgv.Close(); return 0; });
			// The timer state is saved at close: the first line of timer_<kind>.txt must be "ON".
			Assert.Equal("ON", File.ReadAllLines(Path.Combine(ui.Dir, "timer_" + kind + ".txt"))[0]);
			Assert.True(ui.Enabled(form, "btnShowDgv"), form);
		}

		// Allocates id in form (the ID dialog), stores the screen values, reads them back.
		void AllocSetGet(string button, string form, string id, string got, string set = "btnSetInfo", string get = "btnGetInfo")
		{
			int m = ui.Mark();
			Open(button, form);
			ui.Click(form, "btnAlloc");
			// Answer fills in the ID dialog that btnAlloc opened.
			ui.Answer(id);
			if (form == "formTRACE") ui.Click(form, "btnAddSvid");
			if (form == "formPRJ") { ui.Pick(form, "cbMF", 1); ui.Type(form, "txtMidCount", "2"); }    // J40: MF 14 with its MIDs
			ui.Click(form, set);
			ui.Click(form, get);
			// The log must show, in order, the allocation, a set with ei=0 and then the
			// form-specific text in got.
			Assert.True(ui.WaitLog(@"alloc_id\(\) ei = \d+(.|\n)*set\(\)  ei=0(.|\n)*" + got, m), form);
			if (form == "formCJ")      // J42: a second CJ set in the same form holds only its own 11 attributes
			{
				ui.Click(form, "btnAlloc");
				ui.Answer(id + "B");
				ui.Click(form, set);
				Assert.True(ui.WaitLog(@"objid      = " + id + @"B\n.*state      = \d+\n.*attr_count = 11\s", m));
			}
			if (form == "formSUBST")   // an ID with no stored record keeps none of SUBST_T1's fields
			{
				ui.Type(form, "cbId", id + "B");
				ui.Click(form, get);
				ui.Click(form, "btnGetLotId");
				Assert.True(ui.WaitLog(@"B not found\n.*obj_info.lot_id\(get\) = \n", m, 10));
			}
			if (form == "formPRJ")     // no CEID selected or 26 MIDs are refused; a job of 30 carriers (more than 25 exist) is set
			{
				ui.Pick(form, "cbCeid", -1);
				ui.Click(form, set);
				ui.Type(form, "txtMidCount", "26");
				// Allocates 30 carriers inside the demo so that a job with 30 carriers can be set;
				// the summed results are ignored.
				ui.On(() => Enumerable.Range(0, 30).Sum(i => CYVADOR.EngAPI.M_CAR.allocate_id("CAR_M" + i)));
				ui.Click(form, "btnGetList");      // the CEID and carrier lists read again, the first CEID selected
				ui.Click(form, set);
				ui.Pick(form, "cbMF", 0);
				ui.Type(form, "txtCarCount", "30");
				ui.Click(form, set);
				// The three outcomes must appear in the order they were tried: missing CEID,
				// missing MIDs, then the stored job with 30 carriers.
				Assert.True(ui.WaitLog(@"!! ceid not set\n(.|\n)*!! mid not set\n(.|\n)*prjid          = " + id + @"\n.*\n.*\n.*carid_count    = 30\n", m));
				// Deletes the 30 carriers so later tests do not see them.
				ui.On(() => { foreach (var i in Enumerable.Range(0, 30)) CYVADOR.EngAPI.M_CAR.delete("CAR_M" + i); return 0; });
			}
			// Marks the host's log before the trace is enabled, so that only new S6F1 messages
			// count.
			int r = d.Remote.Mark();
			if (form == "formTRACE") ui.Click(form, "btnEnable");     // J21: the engine sends the samples, host J73
			// For any form other than formTRACE this is simply true. For the trace it allows up to
			// 60 s for the host to receive the samples.
			Assert.True(form != "formTRACE" || ui.WaitLog("trace enable\\(\\) ei = 0", m) && d.Remote.WaitLog("S6F1 : Trace Data", r, 60));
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
			AllocSetGet("btnPrj", "formPRJ", "PRJ_T1", @"get\(\) ei=0(.|\n)*mid_count      = 2");
			AllocSetGet("btnCj", "formCJ", "CJ_T1", @"get\(\) ei=0(.|\n)*count   = 1\n.*0\. status ");     // MtrlOutByStatus
			AllocSetGet("btnFpp", "formFPP", "FPP_T1", "get\\(\\) ei=0");
			AllocSetGet("btnTrace", "formTRACE", "9", "get\\(\\) ei = 0", "btnSet", "btnGet");
		}
	
		[Fact]
		public void ReportsReachTheHost()          // J05 J25 J29 J34 J36 J50 J51, host J72 J74 J75 J76
		{
			// One host mark serves every host-side wait in this test.
			int r = d.Remote.Mark();
			Open("btnCe", "formCE");
			ui.Click("formCE", "btnNEvent");
			Assert.True(d.Remote.WaitLog("TCE_CONTENT", r));
			ui.Type("formCE", "txtLimit", "2");          // J25 continuous send, stops itself at the limit
			ui.Click("formCE", "btnContS6F11");
			// With a limit of 2, continuous sending stops by itself, and the button shows its
			// start label again. The counter must read 2.
			Assert.True(Ui.Wait(() => ui.Text("formCE", "btnContS6F11") == "連続送信開始", 30), "S6F11 limit");
			Assert.Equal("2", ui.Text("formCE", "txtS6F11Count"));
			var ce = (ComboBox)ui.Find("formCE", "cbId");    // ID固定 on the last CEID keeps sending that CE
			int last = ui.On(() => ce.Items.Count - 1);
			ui.Pick("formCE", "cbId", last);
			ui.Pick("formCE", "cbFixed", 1);
			ui.Click("formCE", "btnContS6F11");
			Assert.True(Ui.Wait(() => ui.Text("formCE", "btnContS6F11") == "連続送信開始", 30), "S6F11 fixed");
			// With the fixed-ID option, the selection stays on the last CEID instead of moving on.
			Assert.Equal(last, ui.On(() => ce.SelectedIndex));
			Quit("btnCe", "formCE");
			Open("btnAl", "formAL");
			ui.Pick("formAL", "cbAlFlag", 0);           // J29: a clear reaches the host as one
			ui.Click("formAL", "btnNAlarm");
			Assert.True(d.Remote.WaitLog("S5F1 : Alarm Report(.|\n)*on_off= 0", r));
			ui.Pick("formAL", "cbAlFlag", 1);
			ui.Click("formAL", "btnContS5F1");           // J29 continuous send until stopped
			// Waits for at least two alarm sends, then clicks again to stop; the button must show
			// its start label again.
			Assert.True(Ui.Wait(() => int.TryParse(ui.Text("formAL", "txtS5F1Count"), out int n) && n >= 2, 30), "S5F1 count");
			ui.Click("formAL", "btnContS5F1");
			Assert.Equal("連続送信開始", ui.Text("formAL", "btnContS5F1"));
			Quit("btnAl", "formAL");
			int s = ui.Mark();
			Open("btnMsgSend", "formSendReq");           // J51: S6F11 repeat, S5F1, S1F65 (callback mode)
			ui.Click("formSendReq", "button1");
			// Counts the replies with ackc6 = 0 after mark s; at least 3 show the repeated send.
			Assert.True(Ui.Wait(() => Regex.Matches(ui.Log().Substring(s), "ackc6 = 0").Count >= 3, 30), "S6F11 repeat");   // cnf holds its RPTID 15792
			ui.Click("formSendReq", "button2");
			Assert.True(ui.Enabled("formSendReq", "button1"));
			ui.Click("formSendReq", "btnMsgSend");
			Assert.True(ui.WaitLog("ackc5 = 0", s), "S5F1");
			ui.Click("formSendReq", "btnS1F65");
			Assert.True(ui.WaitLog("s1f66 Item-1 = 0D", s), "S1F65");
			Quit("btnMsgSend", "formSendReq");
			// Left at index 1 for the sends below and set back to 0 at the end of the test,
			// because other tests share this form.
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
			Assert.True(d.Remote.WaitLog(@"S7F27 : Process Program Send(.|\n)*ppid    = PP_E1\s(.|\n)*S7F29 : Process Program Verification", r));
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
			foreach (var b in new[] { "btnFreeTrid", "btnGetMemBusyCount", "btnEng5Info", "btnHSMSMon", "btnCkBackup", "btnGC", "btnToPtr64" })
				ui.Click("formMain", b);
			// All seven buttons' outputs must appear in the log in click order.
			Assert.True(ui.WaitLog("free MGR_TAB(.|\n)*malloc mem busy count(.|\n)*pass_app_list(.|\n)*logmon2.exeを起動しました(.|\n)*Backup File Check Result", m));
			Open("btnAck", "formAckSet");               // J10, host J49 J50 J43: the chosen ACKs are answered
			foreach (var c in new[] { "cbS3F27:1", "cbS10F3:2", "cbS16F27:0" }) ui.Pick("formAckSet", c.Split(':')[0], int.Parse(c.Split(':')[1]));
			ui.Click("formAckSet", "btnSet");
			int r = d.Remote.Mark();
			// The host drives its own forms through these commands, and each one must be answered
			// "ok".
			foreach (var c in new[] { "click formMain btnPort", "click formPort btnAddAllPort", "click formPort btnSendA", "click formPort btnQuit",
				"click formMain btnTermMsg", "click formS10F1 btnSendS10F3", "click formS10F1 btnCancel",
				"click formMain btnCj", "click formCJ btnAlloc", "answer CJ_A1", "click formCJ btnS16F27", "click formCJ btnQuit" })
				d.Remote.Do(c);
			foreach (var a in new[] { "caack    = 1", "ackc10     = 2", "acka      = false" }) Assert.True(d.Remote.WaitLog(a, r), a);
			// Sets the ACKs back to their defaults; ack_list.txt must exist once the form is
			// closed.
			ui.Click("formAckSet", "btnDefault");
			Quit("btnAck", "formAckSet");
			Assert.True(File.Exists(Path.Combine(ui.Dir, "ack_list.txt")));
			Open("btnRestore", "formRestore");
			ui.Click("formRestore", "btnOK");
			Quit("btnRestore", "formRestore", "btnReturn");
			Assert.True(ui.Enabled("formMain", "btnV"));
			Open("btnS9FxBtn", "form_S9Fx");
			foreach (var b in new[] { "btnEnable", "btnGetStatus", "btnMonStart", "btnMonStop", "btnDiisable" }) ui.Click("form_S9Fx", b);
			Assert.True(ui.WaitLog("polling enabled(.|\n)*poll on/off : = on(.|\n)*polling disabled", m));
			Assert.True(ui.Enabled("form_S9Fx", "btnMonStart"));
			ui.On(() => { ((Form)ui.Find("form_S9Fx", "")).Close(); return 0; });
			Assert.True(ui.Enabled("formMain", "btnS9FxBtn"));
			// Resetting the log file and confirming must leave the log shorter than the mark taken
			// at the start of this test.
			ui.Click("formLog", "btnResetFile");
			ui.Confirm("btnOk");
			Assert.True(ui.Log().Length < m);
		}
	}
}
