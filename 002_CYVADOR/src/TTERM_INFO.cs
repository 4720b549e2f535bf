/*
 * Holds a terminal message id and text; copy fills dst from src and allocates dst when it is null.
 */
namespace CYVADOR
{
    public class TTERM_INFO
    {
        public int tid;
        public string text;

        public void clear()
        {
            tid = 0;
            text = "";
        }

        public void set_msg(int tid, string msg_text)
        {
            this.tid = tid;
            text = msg_text;
        }

        /// <summary>
        /// Returns -1 and leaves dst untouched when src is null, otherwise 0.
        /// </summary>
        public static int copy(ref TTERM_INFO dst, TTERM_INFO src)
        {
            if (src == null)
                return -1;
            if (dst == null)
                dst = new TTERM_INFO();
            dst.tid = src.tid;
            dst.text = src.text;
            return 0;
        }
    }
}
