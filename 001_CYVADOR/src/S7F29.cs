namespace CYVADOR
{
    public class class_S7F29
    {
        public static int DecodeS7F29(ref DSHMSG smsg, ref uint length)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);

            //S7F29: PPLENGTH

            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref length, 1);    //	PPLENGTH 	not include the length of this message
            if (ret < 0) return -1;

            return 0;
        }
        //<<<	S7F30	>>>	

        /// <summary>
        /// ACK 30
        /// </summary>
        /// <param name="smsg"></param>
        public static int EncodeS7F30(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 30, 0, 16);    //Size means number of bytes of the buff

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7

            return 0;
        }

        //<<<	S7F29	>>>	


        public static int EncodeS7F29(ref DSHMSG smsg, ref uint length)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 29, 1, 32);    //Size means number of bytes of the buff

            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref length, 1);    //	PPLENGTH 	not include the length of this message
            if (ret < 0) return -1;

            return 0;
        }

        //<<<	S7F30	>>>	

        //Equipment receiving S7F29 must send S7F30 without 
        //waiting for equipment receives all bytes of PPBODY.



        //S7F30 format 1 : ACKC7

        public static int DecodeS7F30(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);

            //S7F30 format 1 : ACKC7
            HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7

            return 0;
        }

    }
    public class S7F29_Proc
    {
        public static int S7F29_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack_ret = 0;
            DSHMSG omsg = new DSHMSG();
            int ret = 0;
            uint ppbody_length = 0;
            TPP_INFO tpp_info = new TPP_INFO();


            ret = class_S7F29.DecodeS7F29(ref smsg, ref ppbody_length);

            //receive S7F29 //w-> S7F30

            if (ret < 0)
            {
                ack_ret = 1;
            }

            class_S7F29.EncodeS7F30(ref omsg, ack_ret);

            ret = EngAPI.SendResponse(ref omsg, (uint)trid);

            return ret;
        }
    }
}
