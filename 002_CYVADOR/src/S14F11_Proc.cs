/*
 * Handles an S14F11 request. The decoded cjid is looked up in EngAPI.M_CJ and deleted if an entry
 * exists, and an S14F12 reply carries the outcome in objack. The reply goes out on the incoming
 * transaction id, and the method returns the send result.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S14F11_Proc
    {
        // ----------------------------------------------------------------------------
        // "S14F11" cj delete request 
        // ----------------------------------------------------------------------------
        public static int S14F11_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);
            TCJ_INFO cj = new TCJ_INFO();
            TCJ_INFO cj1;
            TOBJ_S14_ERR_INFO objack = new TOBJ_S14_ERR_INFO();
            int err = 0;

            err = class_S14F11.DecodeS14F11(ref smsg, ref cj);
            // objack is set to 1 when decoding fails and to 3 when no entry exists for cjid. It is
            // left unchanged when the delete runs.
            if (err < 0)
            {
                objack.objack = 1;
            }
            else
            {
                cj1 = EngAPI.M_CJ.get_TCJ_INFO(cj.cjid);
                if (cj1 == null)
                {
                   objack.objack = 3;
                }
                else
                {
                    // delete 
                    EngAPI.M_CJ.delete(cj.cjid);
                }
            }

            class_S14F11.EncodeS14F12(ref smsg1, objack);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            if (cj != null) cj.clear();
            return err;
        }
    }
}
