using System;
using System.Runtime.InteropServices;
using CYVADOR;
using Xunit;

namespace EngineTests
{
    // Replies the engine encodes are decoded by the other side's engine (items through the driver stand-in).
    [Collection("engine")]
    public class MessageCodingTests
    {
        [Fact]
        public void AcceptedSpoolReplyDecodes()
        {
            DSHMSG m = new DSHMSG();
            TSPOOL_ERR_INFO sent = new TSPOOL_ERR_INFO();
            sent.rsack = 0;
            class_S2F43.EncodeS2F44(ref m, sent);
            TSPOOL_ERR_INFO got = new TSPOOL_ERR_INFO();
            got.rsack = 5;
            Assert.Equal(0, class_S2F43.DecodeS2F44(ref m, ref got));
            Assert.Equal(0, got.rsack);
            // the reply to a spooled-data request (S6F23) decodes as well
            DSHMSG r = new DSHMSG();
            class_S6F23.EncodeS6F24(ref r, 1);
            int rsda = 0;
            Assert.Equal(0, class_S6F23.DecodeS6F24(ref r, ref rsda));
            Assert.Equal(1, rsda);
        }

        // J45/J65: the host's spool reset names the streams and functions added to it
        [Fact]
        public void SpoolResetNamesTheAddedStreams()
        {
            TSPOOL_INFO sent = new TSPOOL_INFO();
            sent.add_spool_SF(6, 11);
            sent.add_spool_SF(5, 1);
            DSHMSG m = new DSHMSG();
            Assert.Equal(0, class_S2F43.EncodeS2F43(ref m, sent));
            TSPOOL_INFO got = new TSPOOL_INFO();
            Assert.Equal(0, class_S2F43.DecodeS2F43(ref m, ref got));
            Assert.Equal("2 S5F1 S6F11", got.s_count + " S" + got.stre_list[0].stream + "F" + got.stre_list[0].func_list[0] + " S" + got.stre_list[1].stream + "F" + got.stre_list[1].func_list[0]);
        }

        [Fact]
        public void RejectedSpoolReplyNamesTheStreamAndFunction()
        {
            DSHMSG m = new DSHMSG();
            TSPOOL_ERR_INFO sent = new TSPOOL_ERR_INFO(1);
            sent.add_err(7, 3);
            sent.set_strack(7, 2);
            class_S2F43.EncodeS2F44(ref m, sent);
            TSPOOL_ERR_INFO got = new TSPOOL_ERR_INFO();
            Assert.Equal(0, class_S2F43.DecodeS2F44(ref m, ref got));
            Assert.Equal("1 1 7 2 3", got.rsack + " " + got.err_count + " " + got.stre_list[0].stream + " " + got.stre_list[0].strack + " " + got.stre_list[0].func_list[0]);
        }

        // a recipe reply's U4 attribute keeps its element count, as an S15F13 attribute does
        [Fact]
        public void RecipeReplyAttributeKeepsItsElementCount()
        {
            IntPtr p = Marshal.AllocHGlobal(8);
            Marshal.WriteInt32(p, 7); Marshal.WriteInt32(p, 4, 9);
            TRCP_S15F18_INFO sent = new TRCP_S15F18_INFO("BODY", 0);
            sent.q_count = 1;
            sent.g_secnm = new TRCP_SECNM("GEN");
            sent.g_secnm.add_attr("TEMP", HSMS.ICODE_U4, 2, p);
            Marshal.FreeHGlobal(p);
            DSHMSG m = new DSHMSG();
            Assert.Equal(0, class_S15F17.EncodeS15F18(ref m, sent));
            TRCP_S15F18_INFO got = new TRCP_S15F18_INFO();
            Assert.Equal(0, class_S15F17.DecodeS15F18(ref m, ref got));
            TRCP_ATTR a = got.g_secnm.attr_list[0];
            Assert.Equal("2 9", a.asize + " " + (a.asize == 2 ? Marshal.ReadInt32(a.attrdata, 4) : 0));
        }

        // decoded twice: the second time compiled, over freed blocks of the value's size left unzeroed (as a running program leaves them)
        static void DecodeOverUsedMemory(int size, System.Func<int> decode)
        {
            var ff = new byte[size];
            for (int i = 0; i < size; i++) ff[i] = 0xFF;
            for (int k = 0; k < 2; k++)
            {
                var p = new System.IntPtr[64];
                for (int i = 0; i < p.Length; i++) Marshal.Copy(ff, 0, p[i] = Marshal.AllocCoTaskMem(size), size);
                foreach (var x in p) Marshal.FreeCoTaskMem(x);
                Assert.Equal(0, decode());
            }
        }

        // J73: an A value of trace data ends with its item (the C# demo reads it up to its zero byte)
        [Fact]
        public void TraceDataTextEndsWithItsItem()
        {
            EngAPI.Create_Var();
            EngAPI.M_TRACE.set("1", new TTRACE_INFO { trid = "1", svid_count = 1, svid_list = new uint[] { 8200 } });
            DSHMSG m = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref m, 6, 1, 1, 256);
            int smpln = 1;
            HSMS.D_PutITEM_L(ref m, 4); HSMS.D_PutITEM_A(ref m, "1"); HSMS.D_PutItem(ref m, 42, ref smpln, 1);
            HSMS.D_PutITEM_A(ref m, "2030010203040500"); HSMS.D_PutITEM_L(ref m, 1); HSMS.D_PutITEM_A(ref m, "2030010203040500");
            TTRACE_DATA d = new TTRACE_DATA();
            DecodeOverUsedMemory(17, () => class_S6F1.DecodeS6F1(ref m, ref d));
            Assert.Equal("2030010203040500", Marshal.PtrToStringAnsi(d.sv_list[0].sv));
            TTRACE_DATA c = null;                                   // 52.76: a copy of the trace data, and an SV set and added to it, keep the SV id and all its text
            TTRACE_DATA.copy(ref c, d);
            TTRACE_SV s = new TTRACE_SV();
            s.set(8200, d.sv_list[0].format, d.sv_list[0].sv, d.sv_list[0].asize);
            c.add_sv(s);
            Assert.Equal("8200 2030010203040500 2030010203040500", c.sv_list[1].svid + " " + Marshal.PtrToStringAnsi(c.sv_list[0].sv) + " " + Marshal.PtrToStringAnsi(c.sv_list[1].sv));
        }

        // J16/J77: an A value is read within its length (the VB demo shows it through the engine)
        [Fact]
        public void EcTextValueIsReadWithinItsLength()
        {
            DSHMSG m = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref m, 2, 14, 0, 64);
            HSMS.D_PutITEM_L(ref m, 1); HSMS.D_PutITEM_A(ref m, "DEMO-EQUIPMENT-MODEL");
            TV_VALUE_LIST v = new TV_VALUE_LIST();
            DecodeOverUsedMemory(21, () => class_S2F13.DecodeS2F14(ref m, ref v));
            Assert.Equal("DEMO-EQUIPMENT-MODEL", class_data_lib.ptr_to_string_by_format(v.list[0].value, HSMS.ICODE_A, v.list[0].size));
            HSMS.D_InitItemGet(ref m); HSMS.D_GetITEM_L(ref m);     // 50.68: read into the caller's text buffer, the item reaches it
            var sb = new System.Text.StringBuilder(32);
            Assert.Equal(20, HSMS.D_GetItem(ref m, HSMS.ICODE_A, sb, 32));
            Assert.Equal("DEMO-EQUIPMENT-MODEL", sb.ToString());
        }

        // an S2F16 decode gives the caller the equipment's ack
        [Fact]
        public void RefusedEcChangeReplyGivesItsAck()
        {
            DSHMSG m = new DSHMSG();
            class_S2F15.EncodeS2F16(ref m, 2);
            int ack = 0;
            Assert.True(class_S2F15.DecodeS2F16(ref m, ref ack) >= 0);
            Assert.Equal(2, ack);
        }

        // J48/J66: a carrier action's slot map arrives with its slot count
        [Fact]
        public void CarrierActionSlotMapKeepsItsCount()
        {
            class_CACT_TAB.init_cact_action_tab();
            class_CACT_TAB.init_cact_attrid_tab();
            TCACT_INFO sent = new TCACT_INFO(0, "CAR1", 1);
            TCACT_ATTR a = new TCACT_ATTR(7, 25);
            a.slot_map.count = 25;
            a.slot_map.slot_list = new int[25];
            sent.add_attr(a);
            DSHMSG m = new DSHMSG();
            Assert.Equal(0, class_S3F17.EncodeS3F17(ref m, sent));
            TCACT_INFO got = new TCACT_INFO();
            Assert.Equal(0, class_S3F17.DecodeS3F17(ref m, ref got));
            Assert.Equal("SlotMap 25", got.attr_list[0].attrid + " " + got.attr_list[0].slot_map.count);
            Assert.Equal(25, sent.attr_list[0].slot_count);     // 50.55: add_attr's copy keeps the slot count
        }

        // 50.67: a limit error's limit ID and ack go in S2F46 as its decoder reads them, and a decoded reply encodes again
        [Fact]
        public void LimitErrorReplyKeepsItsLimitIdAndAck()
        {
            TLIMIT_ERR_INFO e = new TLIMIT_ERR_INFO { vid = 5, lvack = 4 };
            e.add_err(3, 2);
            TLIMIT_ERR_LIST sent = new TLIMIT_ERR_LIST(1), got = new TLIMIT_ERR_LIST();
            sent.add_list(e);
            DSHMSG m = new DSHMSG();
            Assert.Equal(0, class_S2F45.EncodeS2F46(ref m, sent));
            Assert.Equal(0, class_S2F45.DecodeS2F46(ref m, ref got));
            Assert.Equal(0, class_S2F45.EncodeS2F46(ref m, got));
            Assert.Equal(0, class_S2F45.DecodeS2F46(ref m, ref got));
            TLIMIT_ERR_INFO g = got.limit_list[0];
            Assert.Equal("1 5 4 1 3 2", got.vlaack + " " + g.vid + " " + g.lvack + " " + g.lmt_count + " " + g.limit_id[0] + " " + g.limitack[0]);
        }

        // J46: a list-valued remote command parameter keeps its name
        [Fact]
        public void RemoteCommandListParameterKeepsItsName()
        {
            TRCMD_INFO sent = new TRCMD_INFO("PP-SELECT");
            sent.add_para("PPNAME", "P1");
            sent.add_para("LIST1", 0, 2, System.IntPtr.Zero);
            sent.add_link_data("A12345");
            sent.add_link_data("X12345");
            DSHMSG m = new DSHMSG();
            Assert.Equal(0, class_S2F41.EncodeS2F41(ref m, sent));
            TRCMD_INFO got = new TRCMD_INFO();
            Assert.Equal(0, class_S2F41.DecodeS2F41(ref m, ref got));
            Assert.Equal("2 LIST1", got.count + " " + got.list[1].name);
        }

        [Fact]
        public void RejectedRemoteCommandReplyNamesTheParameter()
        {
            DSHMSG m = new DSHMSG();
            TRCMD_ERR_INFO sent = new TRCMD_ERR_INFO(3);
            sent.add_err("PPID", 2);
            class_S2F41.EncodeS2F42(ref m, sent);
            TRCMD_ERR_INFO got = new TRCMD_ERR_INFO();
            Assert.Equal(0, class_S2F41.DecodeS2F42(ref m, ref got));
            Assert.Equal("3 1 PPID 2", got.hc_ack + " " + got.err_count + " " + got.err_list[0].cp_name + " " + got.err_list[0].cp_ack);
        }
    }
}
