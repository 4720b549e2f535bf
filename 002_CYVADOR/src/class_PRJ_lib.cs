/*
 * Converts process job records (TPRJ_INFO) to and from an HSMS message body and restores a
 * backed-up job into EngAPI.M_PRJ. Job fields are encoded and decoded by class_S16F11.EncodePrj
 * and DecodePrj. The two sides have different outer layouts: encoding writes only the six-item
 * list, while decoding expects a three-item list holding index and state as U4 and then that
 * six-item list. Any negative step makes the result -1.
 */
namespace CYVADOR
{
    public class class_PRJ_lib
    {
        public static int EncodeTPRJ_INFO(ref DSHMSG smsg, TPRJ_INFO info)
        {
            int r = 0;
            while (true)
            {
                // Only the six-item list header is written here; EncodePrj supplies its items, and
                // index and state are not written.
                r = HSMS.D_PutITEM_L(ref smsg, 6);
                if (r < 0)
                {
                    break;
                }
                r =  class_S16F11.EncodePrj(ref smsg, info);
                break;

            }
            if (r < 0)
            {
                return -1;
            }
            return 0;
        }

        public static int DecodeTPRJ_INFO(ref DSHMSG smsg, ref TPRJ_INFO info)
        {
            int r = 0;
            while (true)
            {
                // Layout expected: L[3] { U4 index, U4 state, L[6] job fields }.
                r = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.index, 1);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_GetITEM_LX(ref smsg, 6);
                if (r < 0)
                {
                    break;
                }

                r = class_S16F11.DecodePrj(ref smsg, ref info);
                break;
            }
            if (r < 0)
            {
                return -1;
            }
            return 0;
        }

        //バックアップデータをリストアする
        public static int restore_backup_data(TPRJ_INFO info)
        {
            int ret = 0;
            // An existing job is cleared before set stores the backup under the same prjid; a
            // missing one is stored directly. In both paths, a negative set result gives -1.
            TPRJ_INFO i_info = EngAPI.M_PRJ.get_TPRJ_INFO(info.prjid);
            if(i_info != null)
            { 
                // 初期登録した場合は nullが返ってくる
                i_info.clear();
                ret = EngAPI.M_PRJ.set(info.prjid, info);

            }else
            {
                ret = EngAPI.M_PRJ.set(info.prjid, info);
            }

            if(ret < 0) return -1;
            return 0;
        }
    }
}
