// One engine per process for the loopback tests: "HsmsTests.exe eq|host" starts the equipment or host engine
// in the current folder (the shipped cnf/ copied beside it) and answers each command line read from stdin
// with one line: ec <ecid> <value> | clock | s1f3 <svid>... | s2f13 <ecid>... | s2f31 <time> | quit.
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
			int r = eng.start(host ? @"..\cnf\host.cnf" : @"..\cnf\equip.cnf", host ? @"..\cnf\comm_h.def" : @"..\cnf\comm_EQ.def", 0, ref err);
			Console.WriteLine("start " + r + " " + err);
			if (r != 0) return 1;
			class_Reserved_V.set_reserved_ECID(0, 1);      // MDLN
			class_Reserved_V.set_reserved_ECID(1, 2);      // SOFTREV
			class_Reserved_V.set_reserved_SVID(1, 8193);   // communication state
			class_EnableComm.Enable((s, u) => 0, 0);
			for (int i = 0; i < 300 && EngAPI.GEM_comm_state != 5; i++) Thread.Sleep(100);
			Console.WriteLine("comm " + EngAPI.GEM_comm_state);
			for (string line; (line = Console.ReadLine()) != null && line != "quit"; )
				Console.WriteLine(Do(line.Split(' ')));
			eng.stop();
			return 0;
		}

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
	}
}
