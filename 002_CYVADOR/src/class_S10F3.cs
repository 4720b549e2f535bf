/*
 * Builds and parses S10F3 messages, a binary tid followed by text inside a two-element list, and
 * their S10F4 replies, which hold a single binary ack. Decoders start with D_InitItemGet and read
 * items in wire order. Encoders set up the message header first and put items in the same order.
 * The single-pass while(true) loops let any failing step break out to one error exit that returns
 * -1.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S10F3 
    {
        static int BUFF_SIZE = 256;
        // term message 출력
        public static int DecodeS10F3(ref DSHMSG smsg, ref TTERM_INFO info)
        {
            int err = 0;

                HSMS.D_InitItemGet(ref smsg);

                while(true)
                {
                    if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                        break;
                    if ((err = HSMS.D_GetItem(ref smsg, MSGFMT.Binary, ref info.tid, 1)) < 0)
                        break;
                    if ((err = HSMS.D_GetITEM_A(ref smsg, ref info.text)) < 0)
                        break;

                    break;
                }

            if (err < 0) return -1;
            return 0;
        }

        public static int EncodeS10F4(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 4, 0, 16);
            int err = 0;
            // When the put fails, the message buffer is freed, so a caller must not send smsg
            // after a -1 return.
            if ((err = HSMS.D_PutItem(ref smsg, MSGFMT.Binary, ref ack, 1)) < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        public static int EncodeS10F3(ref DSHMSG smsg, int tid, string text)
        {
            int err = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 10, 3, 1, BUFF_SIZE);

            while(true)
            {
                if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                    break;
                if ((err = HSMS.D_PutItem(ref smsg, MSGFMT.Binary, ref tid, 1)) < 0)
                    break;
                if ((err = HSMS.D_PutITEM_A(ref smsg, text)) < 0)
                    break;

                break;
            }
            if (err < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// The decoders here do not free smsg on failure, unlike the encoders.
        /// </summary>
        public static int DecodeS10F4(ref DSHMSG smsg, ref int ack10)
        {
            int err = 0;

            HSMS.D_InitItemGet(ref smsg);
            if ((err = HSMS.D_GetItem(ref smsg, MSGFMT.Binary, ref ack10, 1)) < 0)
                return -1;

            return 0;
        }
      
    }
}
