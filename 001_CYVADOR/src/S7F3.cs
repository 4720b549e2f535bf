/*
 * Encodes and decodes S7F3, which carries a process program as <L,2 PPID PPBODY>, and its S7F4
 * acknowledge. S7F3_r_proc decodes an incoming S7F3, stores the program through EngAPI.M_PP keyed
 * by its PPID, and replies with S7F4. The acknowledge is 0 only when both the decode and the store
 * succeed.
 */
namespace CYVADOR
{
    public class class_S7F3
    {
        /// <summary>
        /// Sets the S7F3 encode buffer. It must be large enough for the whole PPBODY, and
        /// set_S7F3_MSG_size stores any value unchanged.
        /// </summary>
        static int BUFF_SIZE = 16384;//16k
        public static void set_S7F3_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }
        /// <summary>
        /// PPID and PPBODY are both read as ASCII items. On failure it returns -1, and info.ppid
        /// may already have been reset to "".
        /// </summary>
        public static int DecodeS7F3(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int ret = 0;

            HSMS.D_InitItemGet(ref smsg);

            //S7F3: <L,2 PPID PPBODY>
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);    //<L,2 PPID PPBODY>
            if (ret >= 0)
            {
                info.ppid = "";
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);    //PPID
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);    //PPBODY
                }
            }

            if (ret < 0) return -1;
            return 0;
        }

        //<<<	S7F4	>>>	

        public static int EncodeS7F3(ref DSHMSG smsg, TPP_INFO info)
        {
            int ret = 0;
            // BUFF_SIZE is used here. S7F4 uses its own 16-byte buffer.
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 3, 1, BUFF_SIZE);
            //S7F3: <L,2 PPID PPBODY>

            ret = HSMS.D_PutITEM_L(ref smsg, 2);    //<L,2 PPID PPBODY>
            if (ret >= 0)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, info.ppid);    //PPID
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, info.ppbody);    //PPBODY
                }
            }

            if (ret < 0) return -1;
            return 0;
        }
        public static int DecodeS7F4(ref DSHMSG smsg, ref int ack)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);

            //S7F4 format 1 : ACKC7
            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7
            if (ret < 0) return -1;

            return 0;
        }

        public static int EncodeS7F4(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 4, 0, 16);    //Size means number of bytes of the buff

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7

            return 0;
        }


    }
    public class S7F3_Proc
    {
        public static int S7F3_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack_ret = 0;
            DSHMSG omsg = new DSHMSG();
            int ret = 0;
            TPP_INFO tpp_info = new TPP_INFO();

            //receive s7f3 //put/set->s7f4

            ret = class_S7F3.DecodeS7F3(ref smsg, ref tpp_info);

            // Any failure, whether in decoding or in storing, gives ack 1. The program is stored
            // only if the decode succeeded.
            if (ret < 0)
            {
                ack_ret = 1;
            }
            else
            {
                ret = EngAPI.M_PP.set(tpp_info.ppid, tpp_info);

                if (ret < 0)
                {
                    ack_ret = 1;
                }
            }

            //--ack
            class_S7F3.EncodeS7F4(ref omsg, ack_ret);
            // Returns the result of sending S7F4, not the result of the store.
            ret = EngAPI.SendResponse(ref omsg, (uint)trid);

            return ret;
        }
    }
}
