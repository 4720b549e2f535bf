/*
 * Converts a report definition to and from message items, and restores saved report definitions
 * into EngAPI.M_RP. EncodeTRP_INFO and DecodeTRP_INFO write and read the layout in the comment
 * below, item by item in the same order, so a change to one must be made in the other too. Both
 * return 0 or -1 and leave a partly written or partly read message to the caller.
 */
namespace CYVADOR
{
    public class class_RP_lib
    {
        //[INFO] = <L,3
        //          1. <U4 RPTID>
        //          2. <A RPID NAME>
        //          3. <L<L<A SV Name> 
        //                <U4 SV ID>>> 
        //            >VID list
        // RPTID : unique ID
        // RPID : Report name string
        public static int EncodeTRP_INFO(ref DSHMSG smsg, TRP_INFO info)
        {
           // Each item is written only after the one before it succeeded; the first negative
           // result skips the rest and becomes -1.
           int ret = HSMS.D_PutITEM_L(ref smsg, 3);
           if (ret >= 0)
           {
              ret = HSMS.D_PutItem(ref smsg, HSMS.SML__U4, ref info.rpid, 1);
              if (ret >= 0)
              {
                 ret = HSMS.D_PutITEM_A(ref smsg, info.name);
                 if (ret >= 0)
                 {
                    ret = HSMS.D_PutITEM_L(ref smsg, info.v_count);
                    if (ret >= 0)
                    {
                       for (int n = 0; n < info.v_count; n++)
                       {
                          ret = HSMS.D_PutITEM_L(ref smsg, 2);
                          if (ret < 0) break;

                          // Each pair is written name first and ID second, the order in which
                          // DecodeTRP_INFO reads them back.
                          ret = HSMS.D_PutITEM_A(ref smsg, info.vname_list[n]);
                          if (ret < 0) break;
                          ret = HSMS.D_PutItem(ref smsg, HSMS.SML__U4, ref info.vid_list[n], 1);
                          if (ret < 0) break;
                       }//)for

                    }
                 }//)if
              }
           }//)if
           if (ret < 0)
           {
              return (-1);
           }

           return (0);
        }

        public static int DecodeTRP_INFO(ref DSHMSG smsg, ref TRP_INFO info)
        {
            // The outer list must hold exactly 3 items; any other count, or a read error, fails.
            int ret = HSMS.D_GetITEM_L(ref smsg);
            if (ret != 3)
            {
                ret = (-1);
            }
            else
            {
                //get RPTID 
                ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref info.rpid, 1);
                if (ret >= 0)
                {
                    //get RPID name
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.name);
                    if (ret >= 0)
                    {
                        ret = HSMS.D_GetITEM_L(ref smsg);
                        if (ret >= 0)
                        {
                            // The arrays are sized from the received count before any pair is
                            // read. An empty list gives zero-length arrays and success; a failure
                            // partway leaves the remaining entries null or 0.
                            info.v_count = ret;
                            info.vname_list = new string[info.v_count];
                            info.vid_list = new uint[info.v_count];
                            if (ret > 0)
                            {
                                for (int n = 0; n < info.v_count; n++)
                                {
                                    ret = HSMS.D_GetITEM_LX(ref smsg, (int)SEND_ID.SV_NAME_VID);
                                    if (ret < 0) break;

                                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.vname_list[n]);
                                    if (ret < 0) break;

                                    ret = HSMS.D_GetItem(ref smsg, HSMS.SML__U4, ref info.vid_list[n], 1);
                                    if (ret < 0) break;
                                }//)for
                            }
                        }
                    }//)if
                }//)if
            }

            if (ret < 0)
            {
                return (-1);
            }

            return 0;
        }

        /*
         * restore backup report data, setting to report/basic V
         * */
        public static int restore_backup_data(TRP_INFO info)
        {
            // Writes the backup lists onto the report that get_TRP_INFO returns for info.rpid,
            // changing only v_count and the two lists. When no report exists, registers info
            // itself through M_RP.set, and fails only if that registration fails.
            TRP_INFO ptr_info = EngAPI.M_RP.get_TRP_INFO(info.rpid);
           
            if (ptr_info != null)
            {
               int v_count = ptr_info.v_count = info.v_count;
               ptr_info.vname_list = new string[v_count];
               ptr_info.vid_list = new uint[v_count];

               for (int n = 0; n < v_count; n++)
               {
                  ptr_info.vname_list[n] = info.vname_list[n];
                  ptr_info.vid_list[n] = info.vid_list[n];
               }//)for
            }
            else
            {
               int ret = EngAPI.M_RP.set(info.rpid, info);
               if (ret < 0) return (-1);
            }

            return (0);
        }
    }
}
