// One engine per process for the loopback tests: "HsmsTests.exe eq|host" starts the equipment or host engine
// in the current folder (the shipped cnf/ copied beside it) and answers each command line read from stdin
// with one line: ec <ecid> <value> | clock | enabled [cancel] | disable | s1f3 <svid>... | s2f13 <ecid>... | s2f31 <time> | s7f23 | s7f23e | s3f25 | s2f35cb | fmt 2|4 | s2f43 <s> <f>... | spool <flag> | quit, or a group of
// host requests (j77..j80) whose replies are decoded by the host-role classes and printed as name=value.
// "eq restore" starts with the backup restored and without waiting for a host; "data", "bk", "rcp", "get", "para" and "limit" set and read tables.
using System;
using System.Linq;
using System.Threading;
using CYVADOR;

namespace HsmsTests
{
	public static class Node
	{
		public static int Main(string[] a)
		{
			bool host = a[0] == "host";
			string err = "";
			var eng = new EngAPI();
			EngAPI.control_side = host ? 0 : 1;
			if (a.Length > 1) class_backup.init_restore_flag(1);	// as the demos set them from restore.txt
			int r = eng.start(host ? @"..\cnf\host.cnf" : @"..\cnf\equip.cnf", host ? @"..\cnf\comm_h.def" : @"..\cnf\comm_EQ.def", a.Length > 1 ? 1 : 0, ref err);
			Console.WriteLine("start " + r + " " + err);
			if (r != 0) return 1;
			class_Reserved_V.set_reserved_ECID(0, 1);      // MDLN
			class_Reserved_V.set_reserved_ECID(1, 2);      // SOFTREV
			class_Reserved_V.set_reserved_SVID(1, 8193);   // communication state
			class_EnableComm.Enable((s, u) => { enabled += " " + s; return 0; }, 0);
			for (int i = 0; i < 300 && a.Length == 1 && EngAPI.GEM_comm_state != 5; i++) Thread.Sleep(100);
			Console.WriteLine("comm " + EngAPI.GEM_comm_state);
			for (string line; (line = Console.ReadLine()) != null && line != "quit"; )
				Console.WriteLine(Do(line.Split(' ')));
			eng.stop();
			return 0;
		}

		static string enabled = "", disabled = "";	// end_status of each enable, disable callback

		static string Do(string[] c)
		{
			var ids = new TVID_LIST();
			var v = new TV_VALUE_LIST();
			int rc, ack = 0;
			if (c[0] == "s2f31")
				return "s2f31 " + new class_SendS2F31().SendS2F31_wait(c[1], ref ack) + " " + ack;
			if (c[0] == "clock")
			{
				var t = new DALRODEX_INFO.DT_TIME();
				DALRODEX_INFO.GetLocalTime(ref t);
				return "clock " + new DateTime(t.year, t.month, t.day, t.hour, t.minute, t.second).ToString("yyyyMMddHHmmss");
			}
			if (c[0] == "data")
			{
				EngAPI.M_PP.allocate_id("PP1");
				EngAPI.M_PRJ.allocate_id("PRJ1");
				EngAPI.M_FPP.allocate_id("FPP1");
				EngAPI.M_FPP.set_mdln("FPP1", "M1");
				return "data " + EngAPI.M_RCP.set("RCP1", new TRCP_INFO { rcpbody = "B1" });
			}
			if (c[0] == "bk")
			{
				var bi = EngAPI.M_EC.get_TV_INFO(512);	// stored as S2F15_Proc stores a host's value
				bi.value = class_data_lib.set_value_to_ptr(int.Parse(c[1]));
				return "bk " + EngAPI.M_EC.set(512, bi);
			}
			if (c[0] == "get")
			{
				var ti = EngAPI.M_EC.get_TV_INFO(512);
				var fi = EngAPI.M_FPP.get_TFPP_INFO("FPP1");
				var ri = EngAPI.M_RCP.get_TRCP_INFO("RCP1");
				return "get " + class_data_lib.ptr_to_string_by_format(ti.value, ti.format, ti.asize) + " " + fi?.mdln + " " + ri?.rcpbody;
			}
			if (c[0] == "disable")	// a Disable while the enable run is busy ends it and reports
			{
				int busy = class_EnableComm.get_enable_busy_flag();
				class_EnableComm.Disable((s, u) => { disabled += " " + s; return 0; }, 0);
				for (int i = 0; i < 100 && disabled == ""; i++) Thread.Sleep(100);
				return "disable " + busy + disabled + " comm " + EngAPI.GEM_comm_state;
			}
			if (c[0] == "enabled")	// J03: the enable run's callbacks, after a Cancel if asked
			{
				if (c.Length > 1) class_EnableComm.CancelEnable();
				for (int i = 0; i < 100 && (enabled == "" || class_EnableComm.get_enable_busy_flag() != 0); i++) Thread.Sleep(100);
				Thread.Sleep(500);
				return "enabled" + enabled + " comm " + EngAPI.GEM_comm_state;
			}
			if (c[0] == "s7f23")	// J36/J71: a parameter larger than the equipment's 4096-byte decode buffer (formFPP btnSendS7F23_big)
			{
				class_S7F23.S7F23_MSG_size = 20064;
				var big = new TFPP_INFO { fppid = "BIG", mdln = "M1", softrev = "1", ccode_count = 1, ccode_list = new[] { new TFPP_CCODE { ccode_fmt = HSMS.ICODE_A, ccode_size = 3, ccode = class_data_lib.set_value_to_ptr("C10"), para_list = new TFPP_PARA[0] } } };
				big.ccode_list[0].add_para(new string('7', 16000));
				return "s7f23 " + new class_SendS7F23().SendS7F23_wait(big, ref ack) + " " + ack;
			}
			if (c[0] == "s7f23e")	// a formatted program whose command has an empty parameter before another, sent and read back with S7F25
			{
				var fp = new TFPP_INFO { fppid = "E1", mdln = "M1", softrev = "1", ccode_count = 1, ccode_list = new[] { new TFPP_CCODE { ccode_fmt = HSMS.ICODE_A, ccode_size = 3, ccode = class_data_lib.set_value_to_ptr("C10"), para_list = new TFPP_PARA[0] } } };
				fp.ccode_list[0].add_para("");
				fp.ccode_list[0].add_para("X");
				rc = new class_SendS7F23().SendS7F23_wait(fp, ref ack);
				EngAPI.M_FPP.allocate_id("E1");	// the host's sender of S7F25 looks the id up in its own table first
				var got = new TFPP_INFO();
				int r26 = new class_SendS7F25().SendS7F25_wait("E1", ref got);
				var cc = r26 == 0 && got.ccode_count > 0 ? got.ccode_list[0] : new TFPP_CCODE();
				return "s7f23e " + rc + " " + ack + " " + r26 + " " + cc.para_count + (cc.para_count > 1 ? " " + class_data_lib.ptr_to_string_by_format(cc.para_list[1].para, cc.para_list[1].para_fmt, cc.para_list[1].para_size) : "");
			}
			if (c[0] == "rcp")	// a recipe parameter (formRCP's parameter list)
			{
				var ri = new TRCP_INFO { rcpbody = "B1" };
				ri.add_para(c[1], c[2]);
				return "rcp " + EngAPI.M_RCP.set("RCP1", ri);
			}
			if (c[0] == "para")
			{
				var ri = EngAPI.M_RCP.get_TRCP_INFO("RCP1");
				return "para " + (ri != null && ri.para_count > 0 ? ri.attr_list[0].attrid + "=" + class_data_lib.ptr_to_string_by_format(ri.attr_list[0].attrdata, ri.attr_list[0].format, ri.attr_list[0].asize) : "-");
			}
			if (c[0] == "s3f25")	// J66: a port action the equipment's engine answers itself; the reply's S/F and caack
			{
				DSHMSG m = new DSHMSG(), r = new DSHMSG();
				class_S3F25.EncodeS3F25(ref m, new TPORT_INFO("A", 1));
				rc = SendReqSxFy.SendRequest_wait(ref m, ref r);
				var er = new TCACT_ERR_INFO();
				return "s3f25 " + rc + " S" + r.stream + "F" + r.function + " " + class_S3F25.DecodeS3F26(ref r, ref er) + " " + er.caack;
			}
			if (c[0] == "s2f35cb")	// the S2F35 sender's callback_S2F36 form: CE 999 (no report in the cnf) linked to report 1
			{
				int st = 0x55, got = 0x55;
				class_CALLBACK.callback_S2F36 cb = (s, a, u) => { got = a; st = s; return 0; };
				rc = new class_SendS2F35().SendS2F35(new TCE_LIST { count = 1, ce_list = new[] { new TCE_LINK { ceid = 999, rp_count = 1, rp_list = new uint[] { 1 } } } }, cb, 0);
				for (int i = 0; i < 100 && st == 0x55; i++) Thread.Sleep(100);
				GC.KeepAlive(cb);
				return "s2f35cb " + rc + " " + st + " " + got;
			}
			if (c[0] == "fmt")	// the ID formats the demos set at their start (class_DataFormat): "fmt 2" their U2 choice (CEID stays U4), "fmt 4" all U4
			{
				foreach (int k in new[] { HSMS_LIB.DSH_FMT_ALID, HSMS_LIB.DSH_FMT_RPID, HSMS_LIB.DSH_FMT_VID, HSMS_LIB.DSH_FMT_ECID, HSMS_LIB.DSH_FMT_SVID, HSMS_LIB.DSH_FMT_DVID, HSMS_LIB.DSH_FMT_DATAID })
					HSMS_LIB.set_data_format(k, c[1] == "2" ? HSMS.ICODE_U2 : HSMS.ICODE_U4);
				return "fmt " + HSMS_LIB.get_RPID_format();
			}
			if (c[0] == "limit")	// a limit of the equipment's own (no min/max: S2F48 sends them empty)
			{
				var li = new TLIMIT_INFO(0x203A);
				li.add_limitid(1, class_data_lib.set_value_to_ptr(100), class_data_lib.set_value_to_ptr(10));
				return "limit " + class_V.set_limit_info(0x203A, li);
			}
			if (c[0] == "spool")	// restricted spooling on or off (S2F43_Proc.SPOOL_FlAG, as a program sets it); the spool table's pairs
			{
				S2F43_Proc.SPOOL_FlAG = int.Parse(c[1]);
				string t = "spool " + S2F43_Proc.SPOOL_FlAG;
				foreach (var st in EngAPI.M_SPOOL.spool_tab.stre_list)
					for (int k = 0; st != null && k < st.f_count; k++) t += " S" + st.stream + "F" + st.func_list[k];
				return t;
			}
			if (c[0] == "s2f43")	// a spool reset of stream function pairs; the reply's ack and first refused pair
			{
				var sp = new TSPOOL_INFO();
				for (int i = 1; i + 1 < c.Length; i += 2) sp.add_spool_SF(int.Parse(c[i]), int.Parse(c[i + 1]));
				var er = new TSPOOL_ERR_INFO();
				rc = new class_SendS2F43().SendS2F43_wait(sp, ref er);
				return "s2f43 " + rc + " " + er.rsack + (er.err_count > 0 ? " S" + er.stre_list[0].stream + "F" + er.stre_list[0].func_list[0] + " " + er.stre_list[0].strack : "");
			}
			if (c[0].StartsWith("j")) return c[0] + Group(c[0]);
			ids.id_list = c.Skip(1).Select(uint.Parse).ToArray();
			ids.count = ids.id_list.Length;
			if (c[0] == "ec")
				return "ec " + EngAPI.M_EC.set_value(ids.id_list[0], new[] { ids.id_list[1] }, 1);
			rc = c[0] == "s1f3" ? new class_SendS1F3().SendS1F3_wait(ids, ref v) : new class_SendS2F13().SendS2F13_wait(ids, ref v);
			string s = c[0] + " " + rc;
			for (int i = 0; rc >= 0 && i < v.count; i++)
				s += " " + class_data_lib.ptr_to_string_by_format(v.list[i].value, v.list[i].format, v.list[i].size);
			return s;
		}

		static TVID_LIST Ids(params uint[] l) { return new TVID_LIST { id_list = l, count = l.Length }; }

		// one request of a stream/function without a host-role sender; the reply is left for the caller to decode
		static DSHMSG Raw(int s, int f, params int[] u4)
		{
			DSHMSG m = new DSHMSG(), r = new DSHMSG();
			HSMS_LIB.setup_DSHMSG(ref m, s, f, 1, u4.Length > 0 ? 64 : 0);
			if (u4.Length > 0) HSMS.D_PutITEM_L(ref m, u4.Length);
			for (int i = 0; i < u4.Length; i++) HSMS.D_PutItem(ref m, HSMS.ICODE_U4, ref u4[i], 1);
			int rc = SendReqSxFy.SendRequest_wait(ref m, ref r);
			HSMS.D_InitItemGet(ref r);
			return rc < 0 ? new DSHMSG() : r;
		}

		static string Group(string g)
		{
			int ack = 0x55, ack2 = 0x55, ack3 = 0x55;
			string s1 = "", s2 = "";
			if (g == "j77")
			{
				DSHMSG r = Raw(1, 1);
				class_S1F13.DecodeS1F13(ref r, ref s1, ref s2);
				var sv = new TSV_NAME_LIST();
				new class_SendS1F11().SendS1F11_wait(Ids(8193), ref sv);
				var ec = new TVID_VAL_LIST();
				ec.add(new TVID_VAL { id = 512, format = HSMS.ICODE_U4, size = 1, value = class_data_lib.set_value_to_ptr(77) });
				new class_SendS2F15().SendS2F15_wait(ec, ref ack);
				var v = new TV_VALUE_LIST();
				new class_SendS2F13().SendS2F13_wait(Ids(512), ref v);
				var en = new TEC_NAME_LIST();
				new class_SendS2F29().SendS2F29_wait(Ids(512), ref en);
				r = Raw(2, 39, 1, 100);
				HSMS.D_GetItem(ref r, HSMS.ICODE_B, ref ack2, 1);
				var lim = new TLIMIT_RSP_LIST();
				int rc = new class_SendS2F47().SendS2F47_wait(Ids(0x203A), ref lim);
				var lm = new TLIMIT_LIST();	// MDLN (A) takes no limits: refused, naming the VID with LVACK 2
				lm.add(new TLIMIT_INFO(1));
				var le = new TLIMIT_ERR_LIST();
				int rc45 = new class_SendS2F45().SendS2F45_wait(lm, ref le);
				var n = en.count > 0 ? en.name_list[0] : new TEC_NAME();
				var l = lim.vid_count > 0 ? lim.limit_list[0] : new TLIMIT_RSP_INFO();
				return string.Format(" s1f2={0},{1} s1f12={2} s2f16={3} s2f14={4} s2f30={5} s2f40={6} s2f48={7},{8}", s1, s2,
					sv.count > 0 ? sv.name_list[0].name : "", ack, v.count > 0 ? class_data_lib.ptr_to_string_by_format(v.list[0].value, v.list[0].format, v.list[0].size) : "",
					string.Join(",", n.name, n.format, n.asize, class_data_lib.ptr_to_string_by_format(n.nominal, n.format, n.asize), n.units ?? "?"), ack2, rc,
					string.Join(",", l.vid, class_data_lib.ptr_to_string_by_format(l.limit_min, l.format, 1), class_data_lib.ptr_to_string_by_format(l.limit_max, l.format, 1),
					l.limitid_count > 0 ? class_data_lib.ptr_to_string_by_format(l.limitid_list[0].upperdb, l.format, 1) + "/" + class_data_lib.ptr_to_string_by_format(l.limitid_list[0].lowerdb, l.format, 1) : ""))
					+ " s2f46=" + rc45 + "," + le.vlaack + (le.err_count > 0 ? "," + le.limit_list[0].vid + ":" + le.limit_list[0].lvack : "");
			}
			if (g == "j78")
			{
				var rl = new TRP_LIST { count = 1, rp_list = new[] { new TRP_LINK { rpid = 100, count = 1, vid_list = new uint[] { 8193 } } } };
				new class_SendS2F33().SendS2F33_wait(rl, ref ack);
				if (ack == 0) EngAPI.M_RP.update_v_link(rl);	// J27: the host lists the report it defined (formRP)
				new class_SendS2F35().SendS2F35_wait(new TCE_LIST { count = 1, ce_list = new[] { new TCE_LINK { ceid = 15600, rp_count = 1, rp_list = new uint[] { 1 } } } }, ref ack2);
				var ed = new TEDER_INFO { ceed = true };
				ed.add(15600);
				new class_SendS2F37().SendS2F37_wait(ed, ref ack3);
				var ce = new TCE_CONTENT();
				new class_SendS6F15().SendS6F15_wait(15600, ref ce);	// a link both sides know: the host decodes by its own
				var rp = new TRP_CONTENT();
				new class_SendS6F19().SendS6F19_wait(1, ref rp);	// the host decodes a report it has defined too
				var rp2 = new TRP_CONTENT();
				new class_SendS6F19().SendS6F19_wait(100, ref rp2);
				int rsda = 0x55;
				new class_SendS6F23().SendS6F23_wait(0, ref rsda);
				return string.Format(" s2f34={0} s2f36={1} s2f38={2} s6f16={3},{4} s6f20={5},{6} s6f20={8},{9} s6f24={7}", ack, ack2, ack3, ce.ceid,
					ce.rp_count > 0 ? ce.rp_list[0].rpid + ":" + Val(ce.rp_list[0]) : "", rp.v_count, Val(rp), rsda, rp2.v_count, Val(rp2));
			}
			if (g == "j79")
			{
				new class_SendS5F3().SendS5F3_wait(new TAL_S5F3_INFO { enabled = 128, count = 1, alid_list = new uint[] { 1 } }, ref ack);
				var al = new TAL_S5F6_LIST();
				new class_SendS5F5().SendS5F5_wait(new TAL_S5F5_INFO { count = 1, alid_list = new uint[] { 1 } }, ref al);
				DSHMSG r = Raw(5, 7);
				var en = new TAL_S5F6_LIST();
				class_S5F7.DecodeS5F7(ref r, ref en);
				var all = new TAL_S5F6_LIST();	// J30: an empty list asks for all; a repeated ALID is answered twice
				new class_SendS5F5().SendS5F5_wait(new TAL_S5F5_INFO(), ref all);
				var two = new TAL_S5F6_LIST();
				new class_SendS5F5().SendS5F5_wait(new TAL_S5F5_INFO { count = 2, alid_list = new uint[] { 1, 1 } }, ref two);
				new class_SendS5F3().SendS5F3_wait(new TAL_S5F3_INFO { enabled = 0 }, ref ack2);	// disables all
				r = Raw(5, 7);
				var off = new TAL_S5F6_LIST();
				class_S5F7.DecodeS5F7(ref r, ref off);
				r = Raw(5, 3, 1);	// not <L,2>: refused
				class_S5F3.DecodeS5F4(ref r, ref ack3);
				return string.Format(" s5f4={0} s5f6={1} s5f8={2} s5f6={3},{4} s5f4={5} s5f8={6} s5f4={7}", ack, Al(al), Al(en), all.count, two.count, ack2, Al(off), ack3);
			}
			var pp = new TPPID_LIST();
			new class_SendS7F19().SendS7F19_wait(ref pp);
			s1 = string.Join(",", (pp.ppid_list ?? new string[0]).Take(pp.count));
			new class_SendS7F17().SendS7F17_wait(new TPPID_LIST { count = 1, ppid_list = new[] { "PP1" } }, ref ack);
			new class_SendS7F19().SendS7F19_wait(ref pp);
			int ack4 = 0x55;
			new class_SendS7F17().SendS7F17_wait(new TPPID_LIST(), ref ack4);	// J33: an empty list deletes all, then a PP is stored again
			new class_SendS7F3().SendS7F3_wait("PP1", ref ack4);
			var fpp = new TFPP_INFO();
			new class_SendS7F25().SendS7F25_wait("FPP1", ref fpp);
			new class_SendS7F29().SendS7F29_wait(100, ref ack2);
			DSHMSG m = Raw(15, 1);
			class_S15F1.DecodeS15F2(ref m, ref ack3);
			var f8 = new TRCP_S15F8_INFO();
			new class_SendS15F7().SendS15F7_wait("RCP1", ref f8);
			var f10 = new TRCP_S15F10_INFO();
			new class_SendS15F9().SendS15F9_wait("RCP1", ref f10);
			var f18 = new TRCP_S15F18_INFO();
			new class_SendS15F17().SendS15F17_wait("RCP1", 2, ref f18);
			var prj = new TPRJ_STATE_LIST();
			new class_SendS16F19().SendS16F19_wait(ref prj);
			int space = 0x55;
			new class_SendS16F21().SendS16F21_wait(ref space);
			var f6 = new TPRJ_ERR_INFO();	// J69: a command on a stored process job is accepted, and so is its dequeue
			new class_SendS16F5().SendS16F5_wait(new TPRJ_CMD_INFO("PRJ1", "START"), ref f6);
			var deq = new TPRJ_DEQ_INFO();
			deq.add("PRJ1");
			var f18j = new TMPRJ_ERR_INFO();
			new class_SendS16F17().SendS16F17_wait(deq, ref f18j);
			return string.Format(" s7f20={0} s7f18={1} s7f20={2} s7f4={13} s7f26={3} s7f30={4} s15f2={5} s15f8={6} s15f10={7},{8} s15f18={9},{10} s16f20={11} s16f22={12} s16f6={14} s16f18={15}",
				s1, ack, pp.count, fpp.fppid + "," + fpp.mdln, ack2, ack3, f8.rmspace, f10.rcp_rsp?.rmack, f10.rcp_rsp?.err_count > 0 ? f10.rcp_rsp.err_list[0].errcode : -1,
				f18.rmack, f18.rcpbody, prj.count > 0 ? prj.prj_state_list[0].prjid : "", space, ack4, f6.acka, f18j.acka);
		}

		static string Val(TRP_CONTENT r)
		{
			return r.v_count > 0 ? class_data_lib.ptr_to_string_by_format(r.v_list[0].value, r.v_list[0].format, r.v_list[0].size) : "";
		}

		static string Al(TAL_S5F6_LIST l)
		{
			return l.count > 0 ? l.count + ":" + l.list[0].alid + ":" + l.list[0].alcd + ":" + l.list[0].altx.Trim() : "0";
		}
	}
}
