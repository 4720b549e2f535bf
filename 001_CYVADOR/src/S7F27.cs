/*
 * Builds and parses S7F27, a PPID followed by a list of entries that each hold ACKC7A (U1), SEQNUM
 * (U4) and ERRW7 (ASCII), and its S7F28 reply, which holds a single binary ACKC7. S7F27_r_proc
 * decodes an incoming S7F27 and answers with S7F28, setting the acknowledge to 1 if decoding
 * failed and to 0 otherwise. The encode buffer is fixed at 256 bytes.
 */
namespace CYVADOR
{
    public class class_S7F27
    {
        static int BUFF_SIZE = 256;

        /// <summary>
        /// Expects &lt;L,2 PPID &lt;L,n &lt;L,3 ACKC7A SEQNUM ERRW7&gt;...&gt;&gt;. Any failure
        /// stops the read and returns -1, which may leave list partly filled.
        /// </summary>
        public static int DecodeS7F27(ref DSHMSG smsg, ref TPP_PVS_LIST list)
        {
            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, 2);    //<L>						S7F27 
            if (ret >= 0)
            {
                list.ppid = "";
                ret = HSMS.D_GetITEM_A(ref smsg, ref list.ppid);    //	PPID
                if (ret >= 0)
                {
                    // The entry count comes from the list header. With a count of 0, err_list is
                    // not allocated and err_count becomes 0.
                    ret = HSMS.D_GetITEM_L(ref smsg);    //	...LEFNTH
                    if (ret >= 0)
                    {
                        list.err_count = ret;
                        if (ret > 0)
                        {
                            list.err_list = new TPP_PVS_INFO[ret];

                            for (int n = 0; n < list.err_count; ++n)
                            {
                                list.err_list[n] = new TPP_PVS_INFO();

                                ret = HSMS.D_GetITEM_LX(ref smsg, 3);    //	<L>
                                if (ret < 0)
                                    break;
                                // Each numeric value is read as an item holding exactly one
                                // element of the given type.
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref list.err_list[n].ackc7a, 1);    //	ACKC7A
                                if (ret < 0)
                                    break;
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref list.err_list[n].seqnum, 1);    //	SEQNUM
                                if (ret < 0)
                                    break;
                                ret = HSMS.D_GetITEM_A(ref smsg, ref list.err_list[n].errw7);    //	ERRW7
                                if (ret < 0)
                                    break;
                            }
                        }
                    }
                }
            }
            if (ret < 0)
                return -1;
            return 0;
        }

        /// <summary>
        /// Uses a fixed 16-byte buffer, which is enough for a single one-byte binary item. The
        /// result of the put is not checked, so this always returns 0.
        /// </summary>
        public static int EncodeS7F28(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 28, 0, 16);

            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7

            return 0;
        }


        /// <summary>
        /// The mirror of DecodeS7F27. It writes err_count entries from err_list, so err_list must
        /// hold at least that many elements.
        /// </summary>
        public static int EncodeS7F27(ref DSHMSG smsg, TPP_PVS_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 27, 1, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, 2);    //<L>						S7F27  
            if (ret >= 0)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, list.ppid);    //	PPID
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, list.err_count);    //	...LEFNTH
                    if (ret >= 0)
                    {
                        // With err_count at 0, only the empty list header is written.
                        for (int n = 0; n < list.err_count; ++n)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 3);    //	<L>
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref list.err_list[n].ackc7a, 1);    //	ACKC7A
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U4, ref list.err_list[n].seqnum, 1);    //	SEQNUM
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutITEM_A(ref smsg, list.err_list[n].errw7);    //	ERRW7
                            if (ret < 0)
                                break;
                        }
                    }
                }
            }
            if (ret < 0)
                return -1;

            return 0;
        }


        //<<<	S7F28	>>>	

        public static int DecodeS7F28(ref DSHMSG smsg, ref int ack)
        {
            // Like EncodeS7F28, this does not check the result of the read and always returns 0.
            // ack keeps its old value if the item can't be read.
            HSMS.D_InitItemGet(ref smsg);

            //S7F28 format 1 : ACKC7
            HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);	//	ACKC7

            return 0;
        }
    }
    public class S7F27_Proc
    {
        /// <summary>
        /// The acknowledge reports only whether the incoming message could be decoded.
        /// </summary>
        public static int S7F27_r_proc(ref DSHMSG smsg, int trid)
        {
            int ack_ret = 0;
            DSHMSG orep = new DSHMSG();
            int ret = 0;
            TPP_PVS_LIST list = new TPP_PVS_LIST();

            ret = class_S7F27.DecodeS7F27(ref smsg, ref list);

            if (ret < 0)
            {
                ack_ret = 1;
            }

            // Builds the S7F28 reply, which is then sent under the caller's transaction id. The
            // method returns the result of that send.
            class_S7F27.EncodeS7F28(ref orep, ack_ret);



            ret = EngAPI.SendResponse(ref orep, (uint)trid);

            // Called after the reply is sent.
            list.Dispose();//20190604

            return ret;
        }
    }
}
