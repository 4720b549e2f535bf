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
    }
}
