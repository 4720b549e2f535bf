/*
 * Encodes and decodes the S16F19 job state request, which has no body, and its S16F20 reply. The
 * reply is a list of count entries, each an L2{ prjid text, U1 state }. The encoder writes only
 * the first list.count entries of prj_state_list, so the array may be longer than count. Both
 * directions use a single-pass while(true) loop whose breaks lead to one error exit.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S16F19
    {
        static int BUFF_SIZE = 4096;

        #region Encode S16F20
        public static int EncodeS16F20(ref DSHMSG smsg, TPRJ_STATE_LIST list)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 20, 0, (ushort)BUFF_SIZE);

            int err = 0;

            while (true)
            {
                if ((err = HSMS.D_PutITEM_L(ref smsg, list.count)) < 0)
                    break;

                for (int i = 0; i < list.count; i++)
                {
                    if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                        break;
                    if ((err = HSMS.D_PutITEM_A(ref smsg, list.prj_state_list[i].prjid)) < 0)
                        break;
                    if ((err = HSMS.D_PutItem(ref smsg, MSGFMT.UnsignedInteger1, ref list.prj_state_list[i].state, 1)) < 0)
                        break;
                }
                break;
            }

            if (err < 0)
            {
                // On failure, the message buffer is freed before -1 is returned, so the caller
                // must not send smsg.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
            
        }
        #endregion

        #region Encode S16F19
        public static int EncodeS16F19(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 19, 1, 0);
            return 0;
        }
        #endregion

        #region Decode S16F20
        public static int DecodeS16F20(ref DSHMSG smsg, ref TPRJ_STATE_LIST list)
        {
            int err = 0;

            // The list is cleared both before parsing and after a failed parse. The caller
            // therefore never sees leftovers from an earlier call or a half-filled list.
            list.clear();
            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                if ((err = HSMS.D_GetITEM_L(ref smsg)) < 0)
                    break;
                list.count = err;
                list.prj_state_list = new TPRJ_STATE[err];
                for (int i = 0; i < list.count; i++)
                {
                    list.prj_state_list[i] = new TPRJ_STATE();
                    if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                        break;
                    if ((err = HSMS.D_GetITEM_A(ref smsg, ref list.prj_state_list[i].prjid)) < 0)
                        break;
                    if ((err = HSMS.D_GetItem(ref smsg, MSGFMT.UnsignedInteger1, ref list.prj_state_list[i].state, 1)) < 0)
                        break;
                }
                break;
            }
            if (err < 0)
            {
                list.clear();
                return -1;
            }
            return 0;
        }
        #endregion




    }
}
