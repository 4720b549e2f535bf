/*
 * Runs the CalvoNor editor end to end through its real windows and checks what it saves. Each test
 * copies equip.cnf and EQINFO.txt into a fresh temp directory and makes it the current directory.
 * It registers handlers on Ui for the windows it expects, then opens formMain. Ui's timer hands
 * each new window to its handler, while Ui.Run pumps messages until the test's done flag is set.
 * Most tests go through Menu, whose job edits, saves and closes the menu; Reload then compiles the
 * saved eqinfo.txt and loads eqinfo.fil so the asserts read back the saved data. Parallel runs are
 * disabled because tests share the current directory, Application.OpenForms and EngAPI's loaded
 * data.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using CalvoNor;
using CYVADOR;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CalvoNorTests
{
    // Drives the editor's own windows: a timer hands each new window (also inside modal loops) to its handler.
    sealed class Ui : IDisposable
    {
        /// <summary>
        /// A Windows Forms timer ticks through the message queue on the UI thread, so it fires both
        /// in Run's DoEvents loop and inside any ShowDialog loop a handler opens.
        /// </summary>
        readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
        /// <summary>
        /// Forms already handed to a handler, or open when Ui was made; each form is handled at
        /// most once.
        /// </summary>
        readonly HashSet<Form> seen = new HashSet<Form>();
        /// <summary>
        /// Forms open when Ui was made; Abort leaves these alone.
        /// </summary>
        readonly HashSet<Form> initial = new HashSet<Form>();
        /// <summary>
        /// Kept in registration order and searched front to back, so the first match wins; the
        /// message-box handler added in the constructor always comes first.
        /// </summary>
        readonly List<KeyValuePair<Func<Form, bool>, Action<Form>>> handlers = new List<KeyValuePair<Func<Form, bool>, Action<Form>>>();
        /// <summary>
        /// The latest exception from a UI event or a handler; Run rethrows it.
        /// </summary>
        Exception error;
        bool disposed;
        /// <summary>
        /// Tests compare it before and after an action to count refusals; a box with no Yes button
        /// is closed instead, and still counts.
        /// </summary>
        public int boxes;           // message boxes shown (and answered)

        public Ui()
        {
            // Marking these seen keeps any handler from taking them; marking them initial keeps
            // Abort from disposing them.
            foreach (Form f in Application.OpenForms) { seen.Add(f); initial.Add(f); }
            // The box is matched by its type name rather than by a type test.
            On(f => f.GetType().Name == "MessageBoxForm", f => {     // a question is answered Yes
                boxes++;
                var yes = f.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "Yes");
                if (yes != null) yes.PerformClick(); else f.Close();
            });
            // Exceptions raised in UI event handlers land in error, so Run stops and rethrows
            // them.
            Application.ThreadException += (s, e) => error = e.Exception;
            timer.Interval = 50;
            timer.Tick += (s, e) => {
                if (disposed) return;
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) {
                    // With no match, h is the default pair and its Value is null; such a form is
                    // not marked seen, so it is checked again on every tick and a handler
                    // registered later can still take it.
                    var h = handlers.FirstOrDefault(x => x.Key(f));
                    if (seen.Contains(f) || h.Value == null) continue;
                    // Marked before queuing, so the next tick cannot queue the same form a second
                    // time.
                    seen.Add(f);
                    // run outside the tick, so the timer keeps ticking in the modal loops the handler opens
                    f.BeginInvoke((Action)(() => { try { h.Value(f); } catch (Exception ex) { error = ex; Abort(); } }));
                }
            };
            timer.Start();
        }

        // after a failure: the windows opened since the start go away, so their modal loops end
        void Abort()
        {
            // ToList copies the list first, because disposing a form removes it from OpenForms;
            // newest first, so inner modal windows close before the ones that opened them.
            foreach (Form f in Application.OpenForms.Cast<Form>().Reverse().ToList())
                if (!initial.Contains(f)) f.Dispose();
        }

        /// <summary>
        /// Handlers are appended, so one registered later loses to an earlier handler that matches
        /// the same form.
        /// </summary>
        public void On(Func<Form, bool> match, Action<Form> act) { handlers.Add(new KeyValuePair<Func<Form, bool>, Action<Form>>(match, act)); }
        /// <summary>
        /// A type test, so it also matches subclasses of T.
        /// </summary>
        public void On<T>(Action<T> act) where T : Form { On(f => f is T, f => act((T)f)); }

        /// <summary>
        /// Pumps messages every 10 ms until done() holds, an error arrives or ms elapses (30 s by
        /// default); an error takes precedence, otherwise done() is asserted once more, so a
        /// timeout fails as "timed out".
        /// </summary>
        public void Run(Func<bool> done, int ms = 30000)
        {
            var sw = Stopwatch.StartNew();
            while (!done() && error == null && sw.ElapsedMilliseconds < ms) {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            if (error != null) throw new Exception("in the UI", error);
            Assert.True(done(), "timed out");
        }

        /// <summary>
        /// The flag goes first, so a tick already queued does nothing; then every open form is
        /// closed newest first, those open at the start included, and DoEvents lets the closes run.
        /// </summary>
        public void Dispose()
        {
            disposed = true;
            timer.Dispose();
            foreach (Form f in Application.OpenForms.Cast<Form>().Reverse().ToList()) f.Close();
            Application.DoEvents();
        }
    }

    /// <summary>
    /// xUnit makes a new instance for each test, so each test gets its own directory, Ui and vconf.
    /// </summary>
    public class EditorTests : IDisposable
    {
        /// <summary>
        /// Guid "N" gives 32 hex digits with no hyphens, so each instance has a unique directory
        /// name.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "calvonor" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Saved so Dispose can restore it.
        /// </summary>
        readonly string cwd = Directory.GetCurrentDirectory();
        readonly Ui ui = new Ui();
        /// <summary>
        /// Set by Start's handler when formVConf appears; until then it is null, which the
        /// compile-error test's wait condition checks for.
        /// </summary>
        formVConf vconf;

        public EditorTests()
        {
            // EQINFO.txt is copied under the lowercase name eqinfo.txt; once dir is current,
            // relative names such as eqinfo.txt, c.flg and eqinfo.fil all resolve inside it.
            Directory.CreateDirectory(dir);
            File.Copy(Cnf("equip.cnf"), Path.Combine(dir, "equip.cnf"));
            File.Copy(Cnf("EQINFO.txt"), Path.Combine(dir, "eqinfo.txt"));
            Directory.SetCurrentDirectory(dir);
        }

        /// <summary>
        /// Windows close first; the old directory is restored before dir is deleted with everything
        /// the run wrote into it.
        /// </summary>
        public void Dispose()
        {
            ui.Dispose();
            Directory.SetCurrentDirectory(cwd);
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Walks up from the test binary's folder to the nearest ancestor that holds cnf/name; if
        /// none does, the constructor throws and the test fails before it starts.
        /// </summary>
        static string Cnf(string name)
        {
            for (var d = new DirectoryInfo(AppContext.BaseDirectory); d != null; d = d.Parent)
                if (File.Exists(Path.Combine(d.FullName, "cnf", name))) return Path.Combine(d.FullName, "cnf", name);
            throw new FileNotFoundException(name);
        }

        /// <summary>
        /// Find searches all nested controls by Name; no match leaves an empty array, and the [0]
        /// index throws.
        /// </summary>
        static T Ctl<T>(Control f, string name) where T : Control { return (T)f.Controls.Find(name, true)[0]; }
        static void Click(Control f, string name) { Ctl<Button>(f, name).PerformClick(); }
        static void Set(Control f, string name, string text) { Ctl<Control>(f, name).Text = text; }
        /// <summary>
        /// The most recently opened form of type T, e.g. the formVSet that btnEC has just opened;
        /// Last throws if there is none.
        /// </summary>
        static T Top<T>() where T : Form { return Application.OpenForms.OfType<T>().Last(); }
        // a click on a grid row (by index, or the row whose column 1 holds id), as the list windows take it
        static void ClickCell(DataGridView g, int row)
        {
            // Calls the protected OnCellClick, which raises CellClick on column 1 of the given
            // row; the row may be an empty one below the filled rows.
            typeof(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(g, new object[] { new DataGridViewCellEventArgs(1, row) });
        }
        // a click and a double-click on a column header: the grid's handlers get row -1, as .NET's grid gives them (Mono's raises none there)
        static void ClickHeader(DataGridView g)
        {
            // Reads the grid's protected Events list and looks up the click and double-click
            // handlers under DataGridView's private static keys; ?.Invoke skips a key with nothing
            // attached.
            var events = (System.ComponentModel.EventHandlerList)typeof(System.ComponentModel.Component)
                .GetProperty("Events", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(g);
            foreach (var key in new[] { "CellClickEvent", "CellDoubleClickEvent" })
                ((DataGridViewCellEventHandler)events[typeof(DataGridView).GetField(key, BindingFlags.NonPublic | BindingFlags.Static).GetValue(null)])
                    ?.Invoke(g, new DataGridViewCellEventArgs(1, -1));
        }
        /// <summary>
        /// Compares column 1 as text ("" + null gives ""); First throws when no row holds id.
        /// </summary>
        static int Row(DataGridView g, string id) { return g.Rows.Cast<DataGridViewRow>().First(r => "" + r.Cells[1].Value == id).Index; }
        static void Pick(DataGridView g, string id) { ClickCell(g, Row(g, id)); }

        // formMain opens formVConf; the cnf and the source are given there and Go is clicked
        void Start(string conf, string file, Action<formVConf> then = null)
        {
            // Registered before formMain is shown, so the tick finds a handler when formVConf
            // opens; a given then replaces the Go click.
            ui.On<formVConf>(f => {
                vconf = f;
                Set(f, "edtConf", conf);
                Set(f, "edtFile", file);
                if (then != null) then(f); else Click(f, "btnGo");
            });
            // Shown modeless; nothing happens until Run pumps messages.
            new formMain().Show();
        }

        // C04: compile, load and open the menu; job runs in the menu, which then saves and closes
        void Menu(Action<formVMenu> job)
        {
            // done is set only after job, save and close all run without throwing; an exception
            // goes to Ui.error and Abort instead.
            bool done = false;
            ui.On<formVMenu>(m => {
                job(m);
                // Writes the edited source; Reload and the alarm test read that file.
                Click(m, "btnSave");
                m.Close();
                done = true;
            });
            Start("equip.cnf", "eqinfo.txt");
            ui.Run(() => done);
        }

        // the saved source, compiled by the program's compiler and loaded again
        static void Reload()
        {
            // The compiler's path comes from the COMPILER member of a fresh formMain; its
            // arguments are the source, a log file and a flag file, and the first line of the flag
            // file must be "0", with the log shown if not.
            Process.Start(new formMain().COMPILER, "eqinfo.txt c.log c.flg").WaitForExit();
            Assert.True(File.ReadAllLines("c.flg")[0] == "0", File.ReadAllText("c.log"));
            // The variables are recreated and loaded from the new eqinfo.fil, so the M_EC, M_CE
            // and other lookups that follow see the saved edits.
            EngAPI.Create_Var();
            string err = "";
            Assert.Equal(0, class_vconf.load_variable("eqinfo.fil", ref err));
        }

        [Fact]
        public void GoCompilesLoadsAndOpensTheMenu()
        {
            string conf = null;
            Menu(m => conf = m.conf_file);
            Assert.Equal("equip.cnf", conf);
            Assert.Contains("result = 0", vconf.get_memo());
            Assert.True(File.Exists("eqinfo.fil"));
            string mdln = "";
            Assert.True(EngAPI.M_EC.get_value(1, ref mdln) >= 0);
            Assert.Equal("DEMO01", mdln.Trim());
        }

        [Fact]
        public void EditedEcIsSavedAndLoadsBack()
        {
            // Adds EC 301 of format L linking ANIM and PTNOM, and SV 9001 linked to CE_LimitEvent,
            // so the test has an L EC with two links and a loaded SV with a CE.
            File.AppendAllText("eqinfo.txt", "\ndef_ec  EC_List{\n        ecid:     301\n        format:   L[0]\n"
                + "          vid:    ANIM\n          vid:    PTNOM\n        }\ndef_sv SV_Ev{\n svid: 9001\n format: U4[1]\n event: CE_LimitEvent\n }\n");
            Menu(m => {
                Click(m, "btnEC");
                var f = Top<formVSet>();
                Click(f, "btnNew");
                Set(f, "edtID", "300");
                Set(f, "edtName", "EC_Speed");
                Click(f, "btnFormat");          // the format list sends its choice back as message 3002
                var fmt = Top<formFmt>();
                Ctl<ListBox>(fmt, "lbFmt").SelectedItem = "U4";
                Click(fmt, "btnOK");
                var def = Ctl<DataGridView>(f, "dgvDef");
                def[2, 1].Value = "1";
                // Row 5 is the nominal; after the reload EC 300's nominal reads back as "7".
                def[2, 5].Value = "7";
                // For r = 9 this sets rows 9, 10 and 11 to 9, 1 and 9; limit ids 9 and 15 are what
                // the reload expects.
                foreach (var r in new[] { 9, 15 }) { def[2, r].Value = "" + r; def[2, r + 1].Value = "1"; def[2, r + 2].Value = "9"; }  // the 2nd and 4th limit groups
                Set(f, "edtID", "1.5"); Click(f, "btnOK"); Set(f, "edtID", "300");  // a decimal ID is refused
                Click(f, "btnOK");
                // Only the accepted OK counts; the refused decimal ID left changed where it was.
                Assert.Equal(1, m.changed);
                var list = Ctl<DataGridView>(f, "dgvList");
                // The header click in between hands the grid handlers row -1; EC 4 still appears
                // exactly once after the reload.
                Pick(list, "4"); ClickHeader(list); Click(f, "btnEdit"); Click(f, "btnOK");  // a known EC: no second entry
                Pick(list, "301"); Click(f, "btnEdit");
                Assert.Equal("2", def[2, 5].Value);                             // an L EC's nominal: its link count
                var nest = Ctl<DataGridView>(f, "dgvNest");
                // formL_V is the variable picker open beside an L EC's edit.
                Ctl<ListBox>(Top<formL_V>(), "lbVar").SelectedIndex = 0;          // the picker's first EC overwrites
                ClickCell(nest, 2); Click(f, "btnReplace");                     // the empty row after the list,
                ClickCell(nest, 0); ClickHeader(nest); Click(f, "btnReplace");  // then ANIM, and PTNOM is deleted
                ClickCell(nest, 1); Click(f, "btnVDel");
                Ctl<ListBox>(Top<formL_V>(), "lbVar").SelectedIndex = 1;          // an empty row well below the list:
                ClickCell(nest, 6); Click(f, "btnReplace");                     // appended after the last entry
                // Traced: [ANIM, PTNOM], then the first variable X appended, giving [ANIM, PTNOM,
                // X], then row 0 overwritten to [X, PTNOM, X], then PTNOM deleted to [X, X], then
                // the second variable Y appended to [X, X, Y], i.e. 1 MDLN, 1 MDLN, 2 SOFTREV.
                Assert.Equal("1 MDLN 1 MDLN 2 SOFTREV", $"{nest[1, 0].Value} {nest[2, 0].Value} {nest[1, 1].Value} {nest[2, 1].Value} {nest[1, 2].Value} {nest[2, 2].Value}");
                Click(f, "btnOK");
                // After the reload EC 302 has no links.
                Click(f, "btnNew"); Set(f, "edtID", "302"); Set(f, "edtName", "EC_NewList");   // after the 3-link EC: none linked
                Click(f, "btnFormat"); Ctl<ListBox>(Top<formFmt>(), "lbFmt").SelectedItem = "L"; Click(Top<formFmt>(), "btnOK"); Click(f, "btnOK");
                // EC 301's link list does not carry over to 513 when it is made L; 513 reloads
                // with no links.
                Pick(list, "301"); Click(f, "btnEdit"); Pick(list, "513"); Click(f, "btnEdit");  // a U4 EC made L after the list
                Click(f, "btnFormat"); Ctl<ListBox>(Top<formFmt>(), "lbFmt").SelectedItem = "L"; Click(Top<formFmt>(), "btnOK"); Click(f, "btnOK");
                Pick(list, "302"); Click(f, "btnEdit"); Ctl<ListBox>(Top<formL_V>(), "lbVar").SelectedIndex = 0;
                ClickCell(nest, 1); Click(f, "btnVIns"); Click(f, "btnOK");      // 挿入 on row 1 of no links: refused
                // Deleted and then restored, 512 stays listed with its name and is still present
                // after the reload.
                Pick(list, "512"); Click(f, "btnDel"); Click(f, "btnRestore");
                Assert.Equal("LCNOM", list[2, Row(list, "512")].Value);
                // EC 7 stays deleted and is absent after the reload.
                Pick(list, "7"); Click(f, "btnDel");
                Click(m, "btnSV");                                              // a new SV with a CE linked
                var sv = Top<formVSet>();
                Click(sv, "btnNew");
                Set(sv, "edtID", "9000");
                Set(sv, "edtName", "SV_Test");
                Ctl<DataGridView>(sv, "dgvDef")[2, 0].Value = "U4";
                // Row 0 takes the format and row 18 the CE id; after the reload SV 9000's first CE
                // name is CE_LimitEvent.
                Ctl<DataGridView>(sv, "dgvDef")[2, 18].Value = "15862";
                Click(sv, "btnOK");
                // Opening and confirming the loaded SV unchanged keeps its CE.
                Pick(Ctl<DataGridView>(sv, "dgvList"), "9001"); Click(sv, "btnEdit"); Click(sv, "btnOK");   // a loaded SV's CE
            });
            Reload();
            TV_INFO v = new TV_INFO();
            Assert.Equal(0, EngAPI.M_EC.get(300, ref v));
            Assert.Equal("EC_Speed", v.name);
            Assert.Equal("7", class_data_lib.ptr_to_string_by_format(v.nominal, v.format));
            Assert.Equal(new[] { 9, 15 }, v.limit.limitid_list.Select(l => l.limit_id));
            uint[] ids = new uint[64];
            // get_id_list returns how many ids it filled, so Take keeps just those.
            var ecs = ids.Take(EngAPI.M_EC.get_id_list(ids, 64)).ToList();
            Assert.Single(ecs, x => x == 4);
            Assert.DoesNotContain(7u, ecs);
            Assert.Contains(512u, ecs);
            Assert.Equal(3, EngAPI.M_EC.get_TV_INFO(301).link_v_count);
            Assert.Equal(new uint[] { 1, 1, 2 }, EngAPI.M_EC.get_TV_INFO(301).link_vid_list.Take(3));
            Assert.Equal(0, EngAPI.M_EC.get_TV_INFO(302).link_v_count);
            Assert.Equal(0, EngAPI.M_EC.get_TV_INFO(513).link_v_count);
            Assert.Equal("CE_LimitEvent", EngAPI.M_SV.get_TV_INFO(9000).ce_name_list[0]);
            Assert.Equal("CE_LimitEvent", EngAPI.M_SV.get_TV_INFO(9001).ce_name_list[0]);
        }

        [Fact]
        public void EditedCeWithItsReportIsSavedAndLoadsBack()
        {
            string rpid = null, last = null;
            Menu(m => {
                Click(m, "btnCE");
                var f = Top<formCE>();
                Click(f, "btnNew");
                Set(f, "edtID", "16000");
                Set(f, "edtName", "CE_Test");
                var sel = Ctl<DataGridView>(f, "dgvSelRpid");
                // The first report of the pick list, which the first insert puts into the new CE's
                // empty report list.
                rpid = sel[1, 0].Value.ToString();
                Click(f, "btnRpIns");
                // The pick list has one row per report, so with five reports this is row 4.
                ClickCell(sel, EngAPI.M_RP.get_id_count() - 1);     // the last report of the pick list
                last = "" + sel[1, EngAPI.M_RP.get_id_count() - 1].Value;
                var rpt = Ctl<DataGridView>(f, "dgvRpt");
                // Row 3 is empty and lies below the list, so the report is appended; CE 16000
                // reloads as [rpid, last].
                ClickCell(rpt, 3);                                  // inserted on an empty row below: appended
                Click(f, "btnRpIns");
                Click(f, "btnOK");
                var list = Ctl<DataGridView>(f, "dgvList");
                // CE 15600 stays enabled after the reload (ceed 1).
                Pick(list, "15600"); ClickHeader(list); Click(f, "btnEdit");   // an enabled CE stays enabled
                ClickCell(rpt, 2); Pick(sel, "2"); ClickHeader(rpt); ClickHeader(sel);
                Click(f, "btnReplace");                             // after its one report, RP_Job appended
                // Traced: [1], then report 2 appended, giving [1, 2], then 15792 inserted at row
                // 0, giving [15792, 1, 2].
                ClickCell(rpt, 0); Pick(sel, "15792"); Click(f, "btnRpIns");    // and RP_LoadPortClock inserted first
                Click(f, "btnOK");
                Click(f, "btnNew"); Set(f, "edtID", "16001"); Set(f, "edtName", "CE_Test2");  // a new CE starts with no reports
                // A replace on row 0 of the empty list adds one report; CE 16001 reloads with
                // exactly one.
                ClickCell(rpt, 0); Click(f, "btnReplace"); Click(f, "btnOK");
                // CE 999 is gone after the reload.
                Pick(list, "999"); Click(f, "btnDel");
                int boxes = ui.boxes, n = EngAPI.M_CE.get_id_count();
                foreach (var bad in new[] { "abc", "-1" }) {      // a CE ID not a number: refused with a message, nothing written
                    Set(f, "edtID", bad);
                    Click(f, "btnOK");
                }
                Assert.Equal(boxes + 2, ui.boxes);
                Assert.Equal(n, EngAPI.M_CE.get_id_count());
            });
            Reload();
            uint[] list = new uint[8];
            Assert.Equal(2, EngAPI.M_CE.get_rp_list(16000, ref list));
            Assert.Equal(rpid, list[0].ToString());
            Assert.Equal(last, list[1].ToString());
            Assert.Equal(3, EngAPI.M_CE.get_rp_list(15600, ref list));
            Assert.Equal(new uint[] { 15792, 1, 2 }, list);
            Assert.Equal(1, EngAPI.M_CE.get_ceed(15600));
            Assert.Equal(1, EngAPI.M_CE.get_rp_list(16001, ref list));
            Assert.Null(EngAPI.M_CE.get_TCE_INFO(999));
        }

        [Fact]
        public void EditedReportIsSavedAndLoadsBack()
        {
            string vid = null, last = null, ins = null, app = null;
            int count = 0;
            uint[] ids = new uint[8];
            string[] names = new string[8];
            Menu(m => {
                Click(m, "btnReport");
                var f = Top<formReport>();
                // The header click with nothing picked leaves the edit on the first report.
                ClickHeader(Ctl<DataGridView>(f, "dgvList"));
                Click(f, "btnEdit");            // the first report of the list
                var vars = Ctl<DataGridView>(f, "dgvVar");
                while (vars[1, count].Value.ToString() != "") count++;
                // an empty row below the last is clicked, and the first variable of the pick list is appended
                ClickCell(vars, count + 2);
                // The variable pick list; btnDV and btnSV switch it between DVs and SVs.
                var sel = Ctl<DataGridView>(f, "dgvSelVid");
                vid = sel[1, 0].Value.ToString();
                // Header clicks between picking rows and acting must not change the target rows.
                ClickHeader(vars); ClickHeader(sel);
                Click(f, "btnReplace");
                Click(f, "btnDV");                                  // then the last DV of the pick list
                // One row per DV, so the last DV is at count - 1.
                ClickCell(sel, EngAPI.M_DV.get_id_count() - 1);
                last = "" + sel[1, EngAPI.M_DV.get_id_count() - 1].Value;
                Click(f, "btnReplace");
                // an SV row beyond the DV list clicked, then DV参照: the DV shown selected (row 0) is inserted at the first new row
                Click(f, "btnSV"); ClickCell(sel, EngAPI.M_DV.get_id_count() + 1); Click(f, "btnDV");
                // Traced from count variables: vid at count and last at count+1, then ins inserted
                // at count pushes them to count+1 and count+2, then app appended at count+3,
                // giving count+4 in all.
                ClickCell(vars, count);
                ins = "" + sel[1, 0].Value;
                Click(f, "btnVIns");
                ClickCell(vars, count + 5); ClickCell(sel, 1);      // a DV inserted on an empty row: appended too
                app = "" + sel[1, 1].Value;
                Click(f, "btnVIns");
                Click(f, "btnOK");
                // One save counted for the edit.
                Assert.Equal(1, m.changed);
                // Report 3 is created and then deleted; the reload finds no report 3.
                Click(f, "btnNew");                                 // a new report, then deleted
                Set(f, "edtID", "3");
                Set(f, "edtName", "RP_Del");
                Click(f, "btnOK");
                Pick(Ctl<DataGridView>(f, "dgvList"), "3"); Click(f, "btnDel");
                // The count of reports before the refused OKs; it must not change.
                int boxes = ui.boxes, n = EngAPI.M_RP.get_id_name_list(ids, names, 8);
                foreach (var bad in new[] { "abc", "-1" }) {      // a report ID not a number: refused with a message, nothing written
                    Set(f, "edtID", bad);
                    Click(f, "btnOK");
                }
                Assert.Equal(boxes + 2, ui.boxes);
                Assert.Equal(n, EngAPI.M_RP.get_id_name_list(ids, names, 8));
            });
            Reload();
            TRP_INFO rp = new TRP_INFO();
            // ids[0] is the first report, the one the edit opened.
            EngAPI.M_RP.get_id_name_list(ids, names, 8);
            Assert.Equal(0, EngAPI.M_RP.get(ids[0], ref rp));
            Assert.Equal(count + 4, rp.v_count);
            Assert.Equal(ins, rp.vid_list[count].ToString());
            Assert.Equal(vid, rp.vid_list[count + 1].ToString());
            Assert.Equal(last, rp.vid_list[count + 2].ToString());
            Assert.Equal(app, rp.vid_list[count + 3].ToString());
            Assert.Null(EngAPI.M_RP.get_TRP_INFO(3));
        }

        [Fact]
        public void EditedAlarmWithItsCeIsSavedAndLoadsBack()
        {
            // Registered before Menu; the CE list is matched by its " CE_LimitEvent" ending, not
            // by position.
            ui.On<formSelCE>(s => {
                var lb = Ctl<ListBox>(s, "lbCE");
                lb.SelectedIndex = lb.Items.Cast<object>().ToList().FindIndex(x => x.ToString().EndsWith(" CE_LimitEvent"));
                Click(s, "btnOK");
            });
            Menu(m => {
                Click(m, "btnAlarm");
                var f = Top<formAlarm>();
                Click(f, "btnNew");
                Set(f, "edtID", "2");
                Set(f, "edtName", "AL_Test");
                Set(f, "edtAlcd", "5");
                Set(f, "edtAltx", "Test alarm");
                // a click on the CE-on field opens the CE list (formSelCE), whose choice comes back as message 3005
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(Ctl<TextBox>(f, "edtCeon"), new object[] { EventArgs.Empty });
                // CE_LimitEvent's id, the one the CE list sent back.
                Assert.Equal("15862", Ctl<TextBox>(f, "edtCeon").Text);
                Click(f, "btnOK");
                Pick(Ctl<DataGridView>(f, "dgvList"), "2");
                ClickHeader(Ctl<DataGridView>(f, "dgvList"));
                Click(f, "btnEdit");                                // the CE ids read back as set, "none" as blank
                Assert.Equal("15862", Ctl<TextBox>(f, "edtCeon").Text);
                Assert.Equal("", Ctl<TextBox>(f, "edtCeoff").Text);
                // Alarm 1 has no CE-on set, which reads back blank; it is then deleted, and the
                // reload finds no alarm 1.
                Pick(Ctl<DataGridView>(f, "dgvList"), "1");
                Click(f, "btnEdit");
                Assert.Equal("", Ctl<TextBox>(f, "edtCeon").Text);
                Click(f, "btnDel");
                int boxes = ui.boxes;
                Set(f, "edtCeoff", "-1"); Click(f, "btnOK");        // a CE ID not a number: refused with a message, nothing written
                Set(f, "edtCeoff", ""); Set(f, "edtAlcd", "1.5"); Click(f, "btnOK");    // an ALCD not a whole number: the same
                Assert.Equal(boxes + 2, ui.boxes);
            });
            // No saved alarm writes a ce_off entry, since blank CE-off fields stay out of the
            // source.
            Assert.DoesNotContain("ce_off", File.ReadAllText("eqinfo.txt"));
            Reload();
            TAL_INFO al = new TAL_INFO();
            Assert.Equal(0, EngAPI.M_AL.get(2, ref al));
            Assert.Equal("Test alarm", al.altx.Trim());
            Assert.Equal("CE_LimitEvent", al.ceon_name);
            Assert.Null(EngAPI.M_AL.get_TAL_INFO(1));
        }

        [Fact]
        public void EditedTraceIsSavedAndLoadsBack()
        {
            string svid = null, rep = null, ins = null;
            // Adds trace TR01 with one SV named Clock, which the test deletes later.
            File.AppendAllText("eqinfo.txt", "\ndef_trace TR_One{\n trid: A[4],\"TR01\"\n dsper: \"10\"\n totsmp: \"3\"\n"
                + " repgsz: \"1\"\n svname: \"Clock\"\n }\n");
            Menu(m => {
                Click(m, "btnTrace");
                var f = Top<formTrace>();
                Click(f, "btnNew");
                Set(f, "edtID", "TR02");
                Set(f, "edtName", "Trace_Two");
                Set(f, "edtDsper", "20");
                Set(f, "edtTotSmp", "5");
                Set(f, "edtRepgsz", "1");
                var sel = Ctl<DataGridView>(f, "dgvSelVid");
                svid = sel[1, 0].Value.ToString();
                // With no variable row clicked, the first SV of the pick list becomes the trace's
                // first SVID.
                Click(f, "btnReplace");
                // 上書き and 挿入 on empty rows well below the last SVID: both appended after it
                var vars = Ctl<DataGridView>(f, "dgvVar");
                // Traced: [svid], then rep appended at row 1 from row 6, then ins appended at row
                // 2 from row 10, giving [svid, rep, ins], each name taken from column 2 of the
                // pick list.
                ClickCell(vars, 6); ClickCell(sel, 5); rep = "" + sel[1, 5].Value;
                Click(f, "btnReplace");
                ClickCell(vars, 10); ClickCell(sel, 4); ins = "" + sel[1, 4].Value;
                ClickHeader(vars); ClickHeader(sel);
                Click(f, "btnRpIns");
                Assert.Equal(new object[] { rep, "" + sel[2, 5].Value, ins, "" + sel[2, 4].Value },
                    new[] { vars[1, 1].Value, vars[2, 1].Value, vars[1, 2].Value, vars[2, 2].Value });
                int boxes = ui.boxes;
                Set(f, "edtRepgsz", "1.5"); Click(f, "btnOK");     // a repgsz not a whole number: refused with a message
                Assert.Equal(boxes + 1, ui.boxes);
                Set(f, "edtRepgsz", "1");
                Click(f, "btnOK");
                var list = Ctl<DataGridView>(f, "dgvList");
                // TR02 is deleted and then restored, so it is saved and reloads with five samples
                // and three SVIDs.
                Pick(list, "TR02"); Click(f, "btnDel"); Click(f, "btnRestore");
                Assert.Equal("Trace_Two", list[2, Row(list, "TR02")].Value);
                // TR01 stays deleted and reloads as absent.
                Pick(list, "TR01"); ClickHeader(list); Click(f, "btnDel");
            });
            Reload();
            TTRACE_INFO tr = new TTRACE_INFO();
            Assert.Equal(0, EngAPI.M_TRACE.get("TR02", ref tr));
            Assert.Equal("Trace_Two", tr.name);
            Assert.Equal(5, tr.totsmp);
            Assert.Equal(3, tr.svid_count);
            Assert.Equal(new[] { svid, rep, ins }, tr.svid_list.Select(v => v.ToString()));
            Assert.Null(EngAPI.M_TRACE.get_TTRACE_INFO("TR01"));
        }

        [Fact]
        public void EditedFppIsSavedAndLoadsBack()
        {
            File.AppendAllText("eqinfo.txt", "\ndef_fpp FPP01{\n        ppid:     A[5],\"FPP01\"\n        }\n");
            Menu(m => {
                Click(m, "btnFPP");
                var f = Top<formFPP>();
                var list = Ctl<DataGridView>(f, "dgvList");
                // The appended FPP01 is listed on row 0.
                Assert.Equal("FPP01", list[2, 0].Value);
                Click(f, "btnNew");
                Click(f, "btnOK");                                  // the placeholder id is refused, and not listed
                Assert.Equal("", list[1, 1].Value);
                Click(f, "btnNew");
                Set(f, "edtID", "FPP02");
                var def = Ctl<DataGridView>(f, "dgvDef");
                // Rows 0 to 3 take MDLN, SOFTREV, a command code and one parameter; FPP02 reloads
                // with one command code holding one parameter.
                def[2, 0].Value = "DEMO01";
                def[2, 1].Value = "REV001";
                def[2, 2].Value = "RUN";
                def[2, 3].Value = "5";
                Click(f, "btnOK");
                // After Refresh the new FPP02 is listed on row 1.
                Click(f, "btnRefresh");
                Assert.Equal("FPP02", list[2, 1].Value);
                // FPP01 is deleted; its lookup returns -1 after the reload.
                Pick(list, "FPP01"); ClickHeader(list); Click(f, "btnDel");
            });
            Reload();
            TFPP_INFO fpp = new TFPP_INFO();
            Assert.Equal(0, EngAPI.M_FPP.get("FPP02", ref fpp));
            Assert.Equal("DEMO01", fpp.mdln);
            Assert.Equal(1, fpp.ccode_count);
            Assert.Equal(1, fpp.ccode_list[0].para_count);
            Assert.Equal(-1, EngAPI.M_FPP.get("FPP01", ref fpp));
        }

        [Fact]
        public void SourceWithNoDvOrReportOpensTheReportAndCeWindows()
        {
            File.WriteAllLines("eqinfo.txt", File.ReadAllLines("eqinfo.txt").Take(15));  // EC MDLN and SOFTREV only
            Menu(m => {
                Click(m, "btnReport");
                Click(Top<formReport>(), "btnDV");
                // Both pick lists open with an empty first row, and opening them must not throw.
                Assert.Equal("", "" + Ctl<DataGridView>(Top<formReport>(), "dgvSelVid")[1, 0].Value);
                Click(m, "btnCE");
                Assert.Equal("", "" + Ctl<DataGridView>(Top<formCE>(), "dgvSelRpid")[1, 0].Value);
            });
        }

        [Fact]
        public void SourceWithAnErrorGivesTheCompilerResultAndNoMenu()
        {
            // The format X9 makes the compile fail.
            File.AppendAllText("eqinfo.txt", "\ndef_ec  EC_Bad{\n        ecid:     301\n        format:   X9[1]\n        }\n");
            Start("equip.cnf", "eqinfo.txt");
            // Waits only until the compiler result appears in the memo; no menu handler is
            // registered here.
            ui.Run(() => vconf != null && vconf.get_memo().Contains("result ="));
            Assert.Contains("result = 1", vconf.get_memo());
            Assert.Contains("unknown format X9", File.ReadAllText("DshCompile.log"));
            Assert.Empty(Application.OpenForms.OfType<formVMenu>());
        }

        [Fact]
        public void MissingCnfIsRefused()
        {
            bool done = false;
            // The test clicks Go itself, since Start's default click would not set done.
            Start("none.cnf", "eqinfo.txt", f => { Click(f, "btnGo"); done = true; });
            ui.Run(() => done);
            Assert.Equal(1, ui.boxes);
            // The refused Go writes neither a history file nor a compiler file.
            Assert.Empty(Directory.GetFiles(".", "*.his").Concat(Directory.GetFiles(".", "DshCompile.*")));
        }

        [Fact]
        public void NewFileMakesTheMissingCnf()
        {
            bool done = false;
            // New writes new.cnf and clears the file field, so the Go that follows has no variable
            // file to use.
            Start("new.cnf", "eqinfo.txt", f => { Click(f, "btnNew"); Click(f, "btnGo"); done = true; });
            ui.Run(() => done);
            Assert.Equal("", Ctl<TextBox>(vconf, "edtFile").Text);
            Assert.Contains("INFO_FILE", File.ReadAllText("new.cnf"));
            Assert.Equal(1, ui.boxes);                      // Go with no variable file: the prompt to give one
        }

        [Fact]
        public void ReopenPicksFromTheHistory()
        {
            bool done = false;
            // The history holds two cnf names; the formList handler picks the second.
            File.WriteAllLines(".\\eq_conf.his", new[] { "a.cnf", "b.cnf" });
            ui.On<formList>(l => { Ctl<ListBox>(l, "lbList").SelectedIndex = 1; Click(l, "btnOK"); });
            Start("", "eqinfo.txt", f => { Click(f, "btnReopen"); done = true; });
            ui.Run(() => done);
            // Reopen puts the picked history entry into the cnf field.
            Assert.Equal("b.cnf", Ctl<TextBox>(vconf, "edtConf").Text);
        }
    }
}
