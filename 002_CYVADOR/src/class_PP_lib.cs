/*
 * Converts process program records (TPP_INFO) to and from an HSMS message body and restores a
 * backed-up record into EngAPI.M_PP. The encoder writes a list of three items: ppid and ppbody as
 * ASCII and state as a single U4. The decoder reads the same layout in the same order. Both stop
 * at the first negative library result and return -1, otherwise 0.
 */
namespace CYVADOR
{
    public class class_PP_lib
    {
        public static int EncodeTPP_INFO(ref DSHMSG smsg, TPP_INFO info)
        {
            int r = 0;
            // The while(true) loop runs once and serves as a block that any failing step can leave
            // with break, reaching the shared error return.
            while (true)
            {
                r = HSMS.D_PutITEM_L(ref smsg, 3);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_PutITEM_A(ref smsg, info.ppid);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_PutITEM_A(ref smsg,  info.ppbody);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
                break;
            }
            if (r < 0) return -1;
            return 0;
        }

        public static int DecodeTPP_INFO(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int r = 0;
            while (true)
            {
                r = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (r < 0)
                {
                    break;
                }
                // ppid is reset to an empty string before the read so that a stale id is not kept
                // if the read fails.
                info.ppid = "";
                r = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);
                if (r < 0)
                {
                    break;
                }
                r = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);
                if (r < 0)
                {
                    break;
                }

                r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
                break;
            }
            if (r < 0) return -1;
            return 0;
        }


        //バックアップデータをリストアする
        public static int restore_backup_data(TPP_INFO info)
        {
            // An existing record is updated in place with ppid, body and state. A new one is
            // registered with set, and a negative set result gives -1.
            TPP_INFO i_info =  EngAPI.M_PP.get_TPP_INFO(info.ppid);

            if(i_info != null)
            { 
                i_info.ppid = info.ppid;
                i_info.ppbody = info.ppbody;
                i_info.state = info.state;
            }
            else
            {
                //初期登録
                int ret = EngAPI.M_PP.set(info.ppid, info);
                if(ret < 0 ) return -1;

            }





            return 0;
        }
    }
}
