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
