/*
 * Encodes and decodes control-job records in HSMS messages and restores a backed-up job into
 * EngAPI.M_CJ. DecodeTCJ_INFO reads an 8-item layout: index, state, the objspec flag and text, the
 * objtype flag and text, and cjid, followed by the object attributes that class_OBJ_lib decodes.
 * EncodeTCJ_INFO opens a 6-item list and hands the attributes to class_OBJ_lib.EncodeObjAttr.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_CJ_lib
    {
        public static int EncodeTCJ_INFO(ref DSHMSG smsg, TCJ_INFO info)
        {
            int ret = 0;

            while (true)
            {
                //L,6
                ret = HSMS.D_PutITEM_L(ref smsg, 6);
                if (ret < 0)
                    break;

                ret = class_OBJ_lib.EncodeObjAttr(ref smsg, info);

                break;
            }

            if (ret < 0)
                return -1;

            return 0;
        }

        public static int DecodeTCJ_INFO(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            int ret = 0;

            while (true)
            {
                //L,8
                ret = HSMS.D_GetITEM_LX(ref smsg, 8);
                if (ret < 0)
                    break;

                //state
                ret = HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.index, 1);
                // Results are OR-ed, so any negative result makes ret negative; the check below
                // stops on that.
                ret |= HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.state, 1);

                ret |= HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.objspec_flag, 1);
                ret |= HSMS.D_GetITEM_A(ref smsg, ref info.objspec);

                ret |= HSMS.D_GetItem(ref smsg, FORMAT_TYPE.U4, ref info.objtype_flag, 1);
                ret |= HSMS.D_GetITEM_A(ref smsg, ref info.objtype);
                ret |= HSMS.D_GetITEM_A(ref smsg, ref info.cjid);

                if (ret < 0)
                    break;

                // The attributes come after the fixed fields, which is the same order
                // class_backup_CJ writes them in.
                ret = class_OBJ_lib.DecodeObject(ref smsg, ref info);
                break;
            }

            if (ret < 0)
                return -1;

            return 0;

        }

        /// <summary>
        /// Clears any live job with the same cjid and then stores the backup through
        /// EngAPI.M_CJ.set, which is called on both branches; a negative result from set becomes
        /// -1.
        /// </summary>
        public static int restore_backup_data(TCJ_INFO info)
        {
            int ret = 0;

            TCJ_INFO dst_info = EngAPI.M_CJ.get_TCJ_INFO(info.cjid);

            if(dst_info != null)
            {
                dst_info.clear();
                ret = EngAPI.M_CJ.set(info.cjid, info);
            }
            else
            {
                ret = EngAPI.M_CJ.set(info.cjid, info);
            }


            if (ret < 0)
                return -1;
            
            return 0;

        }


    }
}
