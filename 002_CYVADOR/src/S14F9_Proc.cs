/*
 * Stores the entry decoded from an S14F9 request in EngAPI.M_CJ under its cjid, inserting or
 * overwriting, and answers with S14F10. When decoding fails or the store is rejected, objack
 * becomes 1 and a one-entry error list is built, with code 1 and the cjid as text. Otherwise the
 * reply carries no error list. cj is cleared after the reply is sent.
 */
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;

namespace CYVADOR
{
    public class S14F9_Proc
    {
        public static int S14F9_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG smsg1 = default(DSHMSG);

            TCJ_INFO cj = new TCJ_INFO();
            TOBJ_S14_ERR_INFO objack = new TOBJ_S14_ERR_INFO();
            int err = 0;

            err = class_S14F9.DecodeS14F9(ref smsg, ref cj);
            if (err < 0)
            {
                objack.objack = 1;  // it means error

                objack.err_list.err_count = 1;
                // The array length is taken from err_count, so the two stay equal; here that is
                // one slot, filled at index 0.
                objack.err_list.err_list = new TERR_INFO[(int)objack.err_list.err_count];

                objack.err_list.err_list[0].errcode = 1;    // prejob_id illegal

                #region cj_id 담아줌
                objack.err_list.err_list[0].errtext = cj.cjid;
                #endregion
            }
            else
            {


                // insert or over write (if file exist)
                err = EngAPI.M_CJ.set(cj.cjid, cj);
                if (err < -1)
                {
                    objack.objack = 1; // it means error

                    objack.err_list.err_count = 1;
                    objack.err_list.err_list = new TERR_INFO[(int)objack.err_list.err_count];

                    objack.err_list.err_list[0].errcode = 1;    // cj_id illegal

                    #region cj_id 담아줌
                    objack.err_list.err_list[0].errtext = cj.cjid;
                    #endregion
                }
            }

            class_S14F9.EncodeS14F10(ref smsg1, objack);
            err = EngAPI.SendResponse(ref smsg1, (uint)trid);

            cj.clear();
            return err;
        }



    }
}
