/*
 * Encodes and decodes a project record inside an HSMS message and restores a record into the
 * project store. Both codec methods stop at the first negative result from the HSMS or
 * class_S16F11 helpers and report any failure as -1.
 */
namespace CYVADOR
{
    public class class_PRJ_lib
    {
//====================================================================================
	    public static int EncodeTPRJ_INFO(ref DSHMSG smsg, TPRJ_INFO info)
	    {
            int		 err = 0;

            err = HSMS.D_PutITEM_L(ref smsg, 6);
            if(err >= 0)
            {
                err = class_S16F11.EncodePrj(ref smsg, info);
            }

            if(err < 0) return -1;
            return 0;
	    }

	    public static int DecodeTPRJ_INFO(ref DSHMSG smsg, ref TPRJ_INFO info)
	    {
            int		 err = 0;

            // Expected layout: a 3-item list holding index and state as U4 values, followed by a
            // 6-item list whose contents class_S16F11.DecodePrj reads into info.
            err = HSMS.D_GetITEM_LX(ref smsg, 3);
            if(err >= 0)
            {
                err = HSMS.D_GetItem(ref smsg, (int)D_FORMAT.TYPE_UINT4, ref info.index, 1);
                if(err >= 0)
                {
                    err = HSMS.D_GetItem(ref smsg, (int)D_FORMAT.TYPE_UINT4, ref info.state, 1);
                    if(err >= 0)
                    {
                        err = HSMS.D_GetITEM_LX(ref smsg, 6);
                        if(err >= 0)
                        {
                            err = class_S16F11.DecodePrj(ref smsg, ref info);
                        }
                    }
                }
            }

            if(err < 0) return -1;
            return 0;
        }

//-------------------------------------------------------------------
        public static int restore_backup_data(TPRJ_INFO info)
        {
            int     err;
            TPRJ_INFO   dst_info;

            dst_info = EngAPI.M_PRJ.get_TPRJ_INFO(info.prjid);
            // An existing record is cleared before set; in both branches the record is stored
            // under info.prjid.
            if(dst_info != null)
            {
                dst_info.clear();
                err = EngAPI.M_PRJ.set(info.prjid, info);
            }
            else
            {
                err = EngAPI.M_PRJ.set(info.prjid, info);
            }

            if(err < 0) return -1;
            return 0;
        }
    }

}
