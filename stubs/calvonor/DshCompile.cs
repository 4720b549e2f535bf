// Stand-in for DshCompile.exe, the GEM information definition compiler that 003_CalvoNor FormVConf starts as
//     DshCompile "<source.txt>" "<LOGFILE>" "<LOGFLAG>"
// It reads the definition source (the def_ec / def_sv / def_dv / def_ce / def_report / def_alarm / def_pp /
// def_fpp / def_rcp / def_trace blocks that CalvoNor class_Output_info.DshWriteEqInfo writes and cnf/EQINFO.txt
// holds) and writes <source>.fil, the fixed-width object form CYVADOR.class_vconf.load_variable reads.
// LOGFILE gets the messages; line 1 of LOGFLAG gets the result: 0 = compiled, otherwise the number of errors
// (the .fil is then left untouched).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

/// <summary>
/// Compiles a text of def_&lt;kind&gt; &lt;name&gt;{ ... } blocks holding "key: value" lines into
/// one record line per block, written to the source path with extension .fil only when no error was
/// counted. parse drops // comments outside quotes, collects each block's fields and passes the
/// block to emit at its closing brace. emit picks the record layout by kind and builds it from
/// tagged fields: texts as tag, eight hex digits of their Shift_JIS (else UTF-8) byte length, then
/// the text; numbers as tag plus eight hex or decimal digits. Errors go to a shared counter and
/// log. The log is written first, then the flag file holding the error count, renamed from a
/// finished temporary file.
/// </summary>
class DshCompile
{
	class Field { public int line; public string key, val; }
	class Def { public int line; public string kind, name; public List<Field> fields = new List<Field>(); }

	static Encoding enc;
	static List<string> log = new List<string>();
	static List<string> obj = new List<string>();
	static int errors;

	static int Main(string[] args)
	{
		if (args.Length < 3) {
			Console.Error.WriteLine("usage: DshCompile <source> <logfile> <flagfile>");
			return 2;
		}
		string src = args[0];
		try { File.Delete(args[2]); } catch (Exception) { }
		try { enc = Encoding.GetEncoding("Shift_JIS"); } catch (Exception) { enc = Encoding.UTF8; }
		string fil = Path.ChangeExtension(src, ".fil");
		log.Add("DshCompile " + src + " -> " + fil);
		if (!File.Exists(src)) {
			error(0, "source file not found");
		} else {
			obj.Add("// " + fil + " (compiled from " + src + ")");
			parse(File.ReadAllLines(src));
		}
		if (errors == 0) {
			File.WriteAllLines(fil, obj.ToArray(), new UTF8Encoding(false));
		}
		log.Add((obj.Count - 1).ToString() + " record(s), " + errors.ToString() + " error(s)");
		File.WriteAllLines(args[1], log.ToArray());
		// the flag is written whole under another name first: the caller polls for it
		File.WriteAllText(args[2] + ".tmp", errors.ToString() + "\r\n");
		File.Move(args[2] + ".tmp", args[2]);
		return errors == 0 ? 0 : 1;
	}

	static void error(int line, string msg)
	{
		errors++;
		log.Add("line " + line.ToString() + ": !! " + msg);
	}

	// "//" outside double quotes starts a comment
	static string strip_comment(string s)
	{
		bool q = false;
		for (int i = 0; i < s.Length; i++) {
			if (s[i] == '"') q = !q;
			else if (!q && s[i] == '/' && i + 1 < s.Length && s[i + 1] == '/') return s.Substring(0, i);
		}
		return s;
	}

	static void parse(string[] lines)
	{
		Def cur = null;
		for (int i = 0; i < lines.Length; i++) {
			string s = strip_comment(lines[i]).Trim();
			if (s == "") continue;
			if (cur == null) {
				int sp = s.IndexOfAny(new char[] { ' ', '\t' });
				if (!s.StartsWith("def_") || sp < 0 || !s.EndsWith("{")) {
					error(i + 1, "\"def_<kind> <name>{\" expected: " + s);
					continue;
				}
				cur = new Def();
				cur.line = i + 1;
				cur.kind = s.Substring(4, sp - 4);
				cur.name = s.Substring(sp, s.Length - sp - 1).Trim();
				if (cur.name == "") error(i + 1, "name missing");
			} else if (s == "}") {
				emit(cur);
				cur = null;
			} else {
				int c = s.IndexOf(':');
				if (c <= 0) {
					error(i + 1, "\"<item>: <value>\" expected: " + s);
					continue;
				}
				Field f = new Field();
				f.line = i + 1;
				f.key = s.Substring(0, c).Trim();
				f.val = s.Substring(c + 1).Trim();
				cur.fields.Add(f);
			}
		}
		if (cur != null) error(cur.line, "\"}\" missing for def_" + cur.kind + " " + cur.name);
	}

	// ---- field shapes of the object file
	static int blen(string s) { return enc.GetByteCount(s); }
	static string T(string key, string s) { return key + blen(s).ToString("X8") + s; }
	static string H(string key, int n) { return key + n.ToString("X8"); }
	static string D(string key, int n) { return key + n.ToString("D8"); }

	static string unq(string v)
	{
		if (v.Length >= 2 && v[0] == '"' && v[v.Length - 1] == '"') return v.Substring(1, v.Length - 2);
		return v;
	}

	static int num(Field f)
	{
		uint n;
		if (UInt32.TryParse(unq(f.val), out n) && n <= Int32.MaxValue) return (int)n;
		error(f.line, f.key + ": number expected: " + f.val);
		return 0;
	}

	static readonly string[] fmt_names = { "L", "B", "BOOL", "BOOLEAN", "A", "J", "I8", "I1", "I2", "I4", "F8", "F4", "U8", "U1", "U2", "U4" };
	static readonly int[] fmt_codes = { 0, 8, 9, 9, 16, 17, 24, 25, 26, 28, 32, 36, 40, 41, 42, 44 };

	// "U4[1]", "A[0..20]" -> format code, low and high size; "A[5],"PP001"" also gives the text after the comma
	static int format(Field f, out int lo, out int hi, out string text)
	{
		lo = hi = 0;
		text = "";
		string v = f.val;
		int comma = v.IndexOf(']') < 0 ? -1 : v.IndexOf(',', v.IndexOf(']'));
		if (comma >= 0) {
			text = unq(v.Substring(comma + 1).Trim());
			v = v.Substring(0, comma).Trim();
		}
		int b = v.IndexOf('[');
		if (b < 0 || !v.EndsWith("]")) {
			error(f.line, f.key + ": \"<format>[<size>]\" expected: " + f.val);
			return -1;
		}
		int code = Array.IndexOf(fmt_names, v.Substring(0, b).Trim().ToUpper());
		if (code < 0) {
			error(f.line, f.key + ": unknown format " + v.Substring(0, b));
			return -1;
		}
		string[] sz = v.Substring(b + 1, v.Length - b - 2).Split(new string[] { ".." }, StringSplitOptions.None);
		if (sz.Length > 2 || !Int32.TryParse(sz[0], out lo) || !Int32.TryParse(sz[sz.Length - 1], out hi) || lo < 0 || hi < lo) {
			error(f.line, f.key + ": bad size " + f.val);
			return -1;
		}
		return fmt_codes[code];
	}

	static void emit(Def d)
	{
		StringBuilder r = new StringBuilder();
		int end128 = 0;
		switch (d.kind) {
			case "ec":
			case "sv":
			case "dv":
				r.Append(d.kind.ToUpper() + ": " + T("NAME", d.name));
				emit_v(d, r);
				break;
			case "ce":
				r.Append("CE: " + T("NAME", d.name) + H("ID  ", num(need(d, "ceid"))));
				foreach (Field f in d.fields) {
					if (f.key == "ceid") continue;
					else if (f.key == "enabled") r.Append(T("ENAB", num(f).ToString()));
					else if (f.key == "rptname") r.Append(T("RPNA", name_of(f)));
					else unknown(d, f);
				}
				break;
			case "report":
				r.Append("RP: " + T("NAME", d.name) + H("ID  ", num(need(d, "rptid"))));
				foreach (Field f in d.fields) {
					if (f.key == "rptid") continue;
					else if (f.key == "vname") r.Append(T("VNAM", name_of(f)));
					else unknown(d, f);
				}
				break;
			case "alarm":
				r.Append("AL: " + T("NAME", d.name) + H("ID  ", num(need(d, "alid"))));
				foreach (Field f in d.fields) {
					if (f.key == "alid") continue;
					else if (f.key == "alcd") r.Append(T("ALCD", num(f).ToString()));
					else if (f.key == "altx") r.Append(T("ALTX", unq(f.val)));
					else if (f.key == "enabled") r.Append(T("ENAB", num(f).ToString()));
					// an empty CE name means no event is linked
					else if (f.key == "ce_on") { if (unq(f.val) != "") r.Append(T("CEON", unq(f.val))); }
					else if (f.key == "ce_off") { if (unq(f.val) != "") r.Append(T("CEOF", unq(f.val))); }
					else unknown(d, f);
				}
				break;
			case "pp":
				r.Append("PP: " + T("NAME", d.name));
				foreach (Field f in d.fields) {
					int lo, hi, fmt;
					string text;
					if (f.key == "ppid" && (fmt = format(f, out lo, out hi, out text)) >= 0) r.Append(T("ID  ", text_of(f, text)) + H("FORM", fmt));
					else if (f.key == "ppbody" && format(f, out lo, out hi, out text) >= 0) r.Append(T("PPBO", text_of(f, text)));
					else if (f.key != "ppid" && f.key != "ppbody") unknown(d, f);
					end128 = enc.GetByteCount(r.ToString());
				}
				break;
			case "fpp":
				emit_fpp(d, r, ref end128);
				break;
			case "rcp":
				emit_rcp(d, r);
				break;
			case "trace":
				emit_trace(d, r, ref end128);
				break;
			default:
				error(d.line, "unknown definition def_" + d.kind);
				return;
		}
		// the loaders read these fields only within the first 128 bytes, and a line only up to 2000 bytes
		if (end128 > 128) error(d.line, "def_" + d.kind + " " + d.name + ": id and texts must end within 128 bytes");
		if (blen(r.ToString()) > 2000) error(d.line, "def_" + d.kind + " " + d.name + ": record longer than 2000 bytes");
		if (r.ToString().EndsWith(" ")) error(d.line, "def_" + d.kind + " " + d.name + ": the last value must not end in a space");
		obj.Add(r.ToString());
	}

	static Field need(Def d, string key)
	{
		foreach (Field f in d.fields) if (f.key == key) return f;
		error(d.line, "def_" + d.kind + " " + d.name + ": " + key + " missing");
		return new Field { line = d.line, key = key, val = "0" };
	}

	static string name_of(Field f)
	{
		string s = unq(f.val);
		if (s == "") error(f.line, f.key + ": name missing");
		return s;
	}

	static string text_of(Field f, string s)
	{
		if (s == "") error(f.line, f.key + ": text missing");
		return s;
	}

	static void unknown(Def d, Field f)
	{
		error(f.line, "def_" + d.kind + ": unknown item " + f.key);
	}

	// EC / SV / DV: FORM comes before the values, VID names after the L count
	static void emit_v(Def d, StringBuilder r)
	{
		r.Append(H("ID  ", num(need(d, d.kind + "id"))));
		int lo = 0, hi = 0, fmt = -2;
		string text, nominal = "";
		List<string> vids = new List<string>();
		foreach (Field f in d.fields) {
			if (f.key == "format") fmt = format(f, out lo, out hi, out text);
			else if (f.key == "nominal") nominal = unq(f.val);
			else if (f.key == "vid") vids.Add(name_of(f));
		}
		if (fmt == -2) error(d.line, "def_" + d.kind + " " + d.name + ": format missing");
		if (fmt < 0) return;
		r.Append(H("FORM", fmt));
		if (fmt == 16 || fmt == 17) {
			// the text value's own length is the size, the upper bound stays
			int size = nominal != "" ? blen(nominal) : lo;
			r.Append(H("SIZE", size));
			if (hi != size) r.Append(H("MSIZ", hi));
		} else if (fmt != 0) {
			r.Append(H("SIZE", lo));
			if (hi != lo) r.Append(H("MSIZ", hi));
		}
		foreach (Field f in d.fields) {
			if (f.key == "units" && unq(f.val) != "") r.Append(T("UNIT", unq(f.val)));
			else if ((f.key == "min" || f.key == "max") && fmt != 0 && unq(f.val) != "") r.Append(T(f.key == "min" ? "MIN " : "MAX ", unq(f.val)));
		}
		if (fmt == 0) {
			int k = vids.Count;
			if (k == 0 && nominal != "") Int32.TryParse(nominal, out k);
			r.Append(T("NOMI", k.ToString()));
			foreach (string v in vids) r.Append(T("VID ", v));
		} else if (nominal != "") {
			r.Append(T("NOMI", nominal));
		}
		foreach (Field f in d.fields) {
			if (f.key == "limit") {
				string[] p = f.val.Split(',');
				int lid;
				if (p.Length != 3 || !Int32.TryParse(p[0].Trim(), out lid) || lid < 0) {
					error(f.line, "limit: \"<limit id>, <lower>, <upper>\" expected: " + f.val);
					continue;
				}
				r.Append(T("LMID", lid.ToString()) + T("LOWE", unq(p[1].Trim())) + T("UPPE", unq(p[2].Trim())));
			} else if (f.key == "event") {
				r.Append(T("EVNT", name_of(f)));
			} else if (f.key == "vid" && fmt != 0) {
				error(f.line, "vid: only for format L");
			} else if (f.key != d.kind + "id" && f.key != "format" && f.key != "nominal" && f.key != "vid"
					&& f.key != "units" && f.key != "min" && f.key != "max") {
				unknown(d, f);
			}
		}
	}

	// FP: the ccode count comes before the first CCOD, each CCOD's parameter count before its PPAR
	static void emit_fpp(Def d, StringBuilder r, ref int end128)
	{
		r.Append("FP: " + T("NAME", d.name));
		List<string> body = new List<string>();
		int lo, hi, fmt, npara = 0, pcou_at = -1;
		string text;
		foreach (Field f in d.fields) {
			if (f.key == "ppid") {
				if (format(f, out lo, out hi, out text) >= 0) r.Append(T("ID  ", text_of(f, text)));
			} else if (f.key == "mdln" || f.key == "softrev") {
				if (unq(f.val) != "") r.Append(T(f.key == "mdln" ? "MDLN" : "SOFT", unq(f.val)));
				end128 = blen(r.ToString());
			} else if (f.key == "ccode" || f.key == "pparam") {
				if ((fmt = format(f, out lo, out hi, out text)) < 0) continue;
				if (f.key == "ccode") {
					if (pcou_at >= 0) body[pcou_at] = H("PCOU", npara);
					body.Add(T("CCOD", text_of(f, text)) + H("FORM", fmt) + H("SIZE", blen(text)));
					body.Add("");
					pcou_at = body.Count - 1;
					npara = 0;
				} else if (pcou_at < 0) {
					error(f.line, "pparam: ccode expected before it");
				} else {
					body.Add(T("PPAR", text_of(f, text)) + H("FORM", fmt) + H("SIZE", blen(text)));
					npara++;
				}
			} else {
				unknown(d, f);
			}
		}
		if (pcou_at >= 0) body[pcou_at] = H("PCOU", npara);
		int n = 0;
		foreach (string s in body) if (s.StartsWith("CCOD")) n++;
		r.Append(H("COUN", n));
		foreach (string s in body) r.Append(s);
	}

	// RC: the parameter count comes before the first PNAM, FORM and SIZE after each PVAL
	static void emit_rcp(Def d, StringBuilder r)
	{
		r.Append("RC: " + T("NAME", d.name));
		StringBuilder pars = new StringBuilder();
		int n = 0, lo, hi, fmt;
		string text;
		foreach (Field f in d.fields) {
			if (f.key == "rcpid") r.Append(T("ID  ", name_of(f)));
			else if (f.key == "rcpbody") { if (unq(f.val) != "") r.Append(T("PPBO", unq(f.val))); }
			else if (f.key == "rcpparname") { pars.Append(T("PNAM", name_of(f))); n++; }
			else if (f.key == "rcpparval") {
				if ((fmt = format(f, out lo, out hi, out text)) >= 0) pars.Append(T("PVAL", text) + H("FORM", fmt) + H("SIZE", hi));
			} else unknown(d, f);
		}
		if (n > 0) r.Append(H("COUN", n) + pars.ToString());
	}

	// TR: the SV names are counted first; DSPE holds two decimals, the second is the period
	static void emit_trace(Def d, StringBuilder r, ref int end128)
	{
		r.Append("TR: " + T("NAME", d.name));
		List<string> svs = new List<string>();
		int lo, hi;
		string text;
		foreach (Field f in d.fields) {
			if (f.key == "trid") {
				if (format(f, out lo, out hi, out text) >= 0) r.Append(T("ID  ", text_of(f, text)));
				end128 = blen(r.ToString());
			} else if (f.key == "dsper") r.Append(D("DSPE", 0) + D("", num(f)));
			else if (f.key == "totsmp") r.Append(D("TOTS", num(f)));
			else if (f.key == "repgsz") r.Append(D("REPG", num(f)));
			else if (f.key == "svname") svs.Add(T("SVNA", name_of(f)));
			else unknown(d, f);
		}
		r.Append(D("COUN", svs.Count));
		foreach (string s in svs) r.Append(s);
	}
}
