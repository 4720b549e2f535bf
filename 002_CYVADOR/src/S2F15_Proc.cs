/*
 * Handles S2F15 by writing each requested value into the engine's equipment constant table, then
 * answers S2F16 with ack 0 or 1. Each id must exist and its format must match the stored format.
 * The first id that fails stops the loop, but values written before it stay written.
 */
using System;

namespace CYVADOR
{
    public class S2F15_Proc
    {
        public static int S2F15_r_proc ( ref DSHMSG smsg, int trid )
        {
            int m_ack = 0, ret = 0;
            DSHMSG rsp;
            TV_INFO info;

            TVID_VAL_LIST reqlist = new TVID_VAL_LIST();

            rsp = new DSHMSG();

            ret = class_S2F15.DecodeS2F15 ( ref smsg, ref reqlist );

            if ( ret == 0 )
            {
                for ( int i = 0; i < reqlist.count; i++ )
                {
                    info = EngAPI.M_EC.get_TV_INFO ( reqlist.list[i].id );

                    if ( info == null )
                    {
                        m_ack = 1;
                        break;
                    }
                    else
                    {
                        if ( info.format != reqlist.list[i].format )
                        {
                            m_ack = 1;
                            break;
                        }
                        else
                        {
                            // The old native value is freed, and the new value is converted into
                            // the stored format in memory allocated for it. set then stores the
                            // updated record; if set fails, the ack becomes 1 but the loop goes
                            // on.
                            if ( info.value != IntPtr.Zero ) DSH_Malloc.FreeMemory ( info.value );
                            info.value = class_data_lib.PtrToFormatData ( reqlist.list[i].value, info.format, reqlist.list[i].size, (int)DSH_Malloc.EXMALLOC_RESULT.S2F15_PROC );
                            ret = EngAPI.M_EC.set ( info.vid, info );
                            if ( ret < 0 ) m_ack = 1;
                        }
                    }
                }
            }
            else m_ack = 1;

            class_S2F15.EncodeS2F16 ( ref rsp, m_ack );

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            reqlist.Dispose();

            return ret;
        }
    }

}
