/*
 * Builds S7F19 requests, which have no body, and S7F20 replies, which are a list of ASCII ppids.
 * It also parses S7F20 back into a TPPID_LIST.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S7F19
    {
        static int BUFF_SIZE = 8192;


        /// <summary>
        /// The reply buffer is fixed at 8192 rather than read from BUFF_SIZE. The first failed ppid
        /// put ends the loop and returns -1.
        /// </summary>
        public static int EncodeS7F20(ref DSHMSG smsg, TPPID_LIST list)
        {
            int rv = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 20, 0, 8192);

            rv = HSMS.D_PutITEM_L(ref smsg, list.count);
            for (int i = 0; i < list.count; i++)
            {
                rv = HSMS.D_PutITEM_A(ref smsg, list.ppid_list[i]);
                if (rv < 0) break;
            }
            if (rv < 0) return -1;
            return 0;
        }

        public static int EncodeS7F19(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 19, 1, 0);
            return 0;
        }

        public static int DecodeS7F20(ref DSHMSG smsg, ref TPPID_LIST list)
        {
            int rv = 0;

            HSMS.D_InitItemGet(ref smsg);
            // A null list is replaced with a new TPPID_LIST, which reaches the caller through ref.
            if (list == null) list = new TPPID_LIST();
            rv = HSMS.D_GetITEM_L(ref smsg);
            if (rv >= 0)
            {
                list.count = rv;
                list.ppid_list = new string[rv];
                for (int i = 0; i < list.count; i++)
                {
                    rv = HSMS.D_GetITEM_A(ref smsg, ref list.ppid_list[i]);
                    if (rv < 0) break;
                }
            }
            if (rv < 0) return -1;
            return 0;


        }

    }
}
