/*
 * Converts recipe records to and from SECS-II message items through the HSMS helpers, and writes a
 * recipe back into the shared EngAPI.M_PP store. Encoding and decoding use the same layout: a list
 * of three items holding an ASCII ppid, an ASCII ppbody and a U4 state. Both turn any negative
 * helper result into -1.
 */
namespace CYVADOR
{
    public class class_PP_lib
    {
        static public int EncodeTPP_INFO(ref DSHMSG smsg, TPP_INFO info)
        {
            int rc = 0;

            rc = HSMS.D_PutITEM_L(ref smsg, 3);     // 先设置List的数目               

            if (rc >= 0) rc = HSMS.D_PutITEM_A(ref smsg, info.ppid);   // SecsCode: A  ;  ppid => configname(config、config表现名)
            if (rc >= 0) rc = HSMS.D_PutITEM_A(ref smsg, info.ppbody);  // SecsCode: A  ; ppbody => config file name(conf_name、文件名)              
            if (rc >= 0) rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1); // ppstate => config state (配方状态1状态－－1配方不可用，0配方可用)

            if (rc < 0) return -1;
            return 0;
        }

        static public int DecodeTPP_INFO(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int rc = 0;

            rc = HSMS.D_GetITEM_LX(ref smsg, 3);     // 先设置List的数目               

            // Each item is read only when the previous read succeeded, so a failure stops decoding
            // and leaves the remaining fields as they were.
            if (rc >= 0)
            {
                info.ppid = ""; rc = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);   // SecsCode: A  ;  ppid => configname(config、config表现名)
                if (rc >= 0)
                {
                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);  // SecsCode: A  ; ppbody => config file name(conf_name、文件名)              
                    if (rc >= 0) rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1); // ppstate => config state (配方状态1状态－－1配方不可用，0配方可用)
                }
            }

            if (rc < 0) return -1;
            return 0;
        }

        static public int restore_backup_data(TPP_INFO info)
        {
            if (info == null) return -1;

            TPP_INFO pp_info = EngAPI.M_PP.get_TPP_INFO(info.ppid);

            // An existing record is updated in place with ppid, ppbody and state only. A new id is
            // registered through M_PP.set, and a negative result from that call becomes -1.
            if (pp_info != null)
            {
                pp_info.ppid = info.ppid;
                pp_info.ppbody = info.ppbody;
                pp_info.state = info.state;
            }
            else
            {
                int rc = EngAPI.M_PP.set(info.ppid, info);
                if (rc < 0)
                    return -1;
            }

            return 0;
        }


    }
}
