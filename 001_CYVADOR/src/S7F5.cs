/*
 * Encodes and decodes the S7F5 request, a bare ASCII PPID, and its S7F6 reply, <L,2 PPID PPBODY>.
 * S7F5_r_proc decodes the request, fetches the program through EngAPI.M_PP.get_TPP_INFO, and
 * always replies with S7F6. Both S7F5 and S7F6 are built in the static BUFF_SIZE buffer, which
 * set_S7F5_MSG_size adjusts.
 */
using System;

namespace CYVADOR
{
    public class class_S7F5
    {
        static int BUFF_SIZE = 16384;//16k

        public static void set_S7F5_MSG_size(int buff_size)
        {
            // Sets a floor of 256 bytes. For example, a request for 100 gives 256, while 300 is
            // kept as 300.
            if (buff_size <= 256) BUFF_SIZE = 256;
            else BUFF_SIZE = buff_size;

        }
        /// <summary>
        /// Reads the PPID as the only item, not wrapped in a list.
        /// </summary>
        public static int DecodeS7F5(ref DSHMSG smsg, ref string ppid)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetITEM_A(ref smsg, ref ppid);    //PPID
            if (ret < 0) return -1;

            return 0;
        }
        //<<<	S7F6	>>>	
        //Exception Handling for S7F5:
        //If the received PPID is not found in Equipment memory, then 
        //Equipment should send S7F6 with PPID and "PPBODY Size=0".

        public static int EncodeS7F5(ref DSHMSG smsg, string ppid)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 5, 1, BUFF_SIZE);
            ret = HSMS.D_PutITEM_A(ref smsg, ppid);    //PPID
            if (ret < 0) return -1;
            return 0;
        }


        //<<<	S7F6	>>>	

        public static int EncodeS7F6(ref DSHMSG smsg, TPP_INFO info)
        {
            // The reply has to fit the whole PPBODY in BUFF_SIZE.
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 6, 0, BUFF_SIZE);
            //S7F6: <L,2 PPID PPBODY>

            HSMS.D_PutITEM_L(ref smsg, 2);    //<L,2 PPID PPBODY>
            HSMS.D_PutITEM_A(ref smsg, info.ppid);    //PPID
            HSMS.D_PutITEM_A(ref smsg, info.ppbody);    //PPBODY
            // The results of the puts are not checked, so this always returns 0.
            return 0;
        }

        public static int DecodeS7F6(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);

            // A null info is replaced, so the caller gets back a usable instance through the ref
            // parameter.
            if (info == null)
                info = new TPP_INFO();

            ret = HSMS.D_GetITEM_LX(ref smsg, 2);    //<L,2 PPID PPBODY>
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);    //PPID
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);    //PPBODY
                }
            }

            if (ret < 0) return -1;
            return 0;
        }
    }
    public class S7F5_Proc
    {
        public static int S7F5_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG omsg = new DSHMSG();
            int ret = 0;
            string tmp_ppid = "";
            TPP_INFO tpp_info = null;


            // When decoding fails, tmp_ppid stays "" and the lookup is skipped.
            ret = class_S7F5.DecodeS7F5(ref smsg, ref tmp_ppid);

            if (ret == 0)
            {
                tpp_info = EngAPI.M_PP.get_TPP_INFO(tmp_ppid);
            }
            // Covers both a failed decode and a PPID with no stored program. In either case the
            // reply echoes the PPID with an empty body.
            if (tpp_info == null)
            {
                tpp_info = new TPP_INFO();
                tpp_info.ppid = tmp_ppid;
                tpp_info.ppbody = "";
            }

            class_S7F5.EncodeS7F6(ref omsg, tpp_info);

            // Returns the result of the send.
            ret = EngAPI.SendResponse(ref omsg, (uint)trid);

            return ret;
        }
    }
}
