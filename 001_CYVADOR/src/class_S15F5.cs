/*
 * Encodes and decodes the S15F5 request and its S15F6 reply in DSHMSG buffers through HSMS item
 * put and get calls. S15F5 is a two-item list of two text items, the spec and the new name. S15F6
 * is a two-item list of a U1 rmack and a list of (errcode, errtext) pairs. Encoders set up the
 * header and buffer, append items in order and release the buffer on a negative result. Decoders
 * call D_InitItemGet and read in the same order, stopping at the first negative result. Each
 * method returns RETURN_VALUE.OK or NG.
 */
using System.Collections.Generic;

namespace CYVADOR
{
    public class class_S15F5
    {

        /// <summary>
        /// Buffer size passed to setup_DSHMSG for both messages; it is smaller than the one used by
        /// class_S15F3.
        /// </summary>
        private static int BUFF_SIZE = 256;

        public static int EncodeS15F5(ref DSHMSG smsg, TRCP_RENAME_INFO info)
        {
            int ret = (int)RETURN_VALUE.NG;

            // The arguments are stream 15 and function 5, with flag 1 for the request.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 5, 1, BUFF_SIZE);

            // OR-ing keeps any negative result negative (for example 0 | 0 | -1 gives -1), so one
            // failed put frees the buffer and returns NG. Later puts still run.
            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2); //List(2)
            ret |= HSMS.D_PutITEM_A(ref smsg, info.rmnsspec);       //A rcp-spec
            ret |= HSMS.D_PutITEM_A(ref smsg, info.rmnewns);       //A new name



            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }

        /// <summary>
        /// There is no null replacement here, so both text reads write straight into the fields of
        /// the info the caller passes.
        /// </summary>
        public static int DecodeS15F5(ref DSHMSG smsg, ref TRCP_RENAME_INFO info)
        {
            int ret = (int)RETURN_VALUE.NG;

            HSMS.D_InitItemGet(ref smsg);

            // A failed two-item list check skips both text reads and gives NG.
            ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);    //List(2) Check
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.rmnsspec);  //A rcp-spec
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.rmnewns);    //A new name
                }
            }

            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }




        public static int EncodeS15F6(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // Flag 0 marks this as the reply to S15F5.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 6, 0, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);         //List(2)

            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rmack, 1);   //U1 rmack
                if (ret >= 0)
                {
                    // err_count sets both the list length and the loop bound, so err_list must
                    // hold at least err_count entries. With 0, an empty list is written.
                    ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);       //List(n)
                    if (ret >= 0)
                    {
                        for (int i = 0; i < rsp_info.err_count; i++)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);     //List(2)
                            if (ret < 0)
                            {
                                break;
                            }
                            // errcode's format comes from get_errcode_format(), the same source
                            // DecodeS15F6 reads it with, so both sides use the same item format.
                            ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);   //errcode
                            if (ret < 0)
                            {
                                break;
                            }
                            ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);  //A errtext
                            if (ret < 0)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            if (ret < 0)
            {
                // Any negative result releases the partly built buffer before NG is returned, so
                // smsg should not be sent after NG.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;

        }

        public static int DecodeS15F6(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // A null rsp_info is replaced and handed back through the ref parameter.
            if (rsp_info == null)
            {
                rsp_info = new TRCP_ERR_INFO();
            }

            HSMS.D_InitItemGet(ref smsg);       //D_GetITEM_Lﾊﾟﾗﾒｰﾀ初期化
            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);    //List(2) Check
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rmack, 1); //U1 rmack
                if (ret >= 0)
                {
                    // The returned count becomes err_count. A count of 0 leaves err_list as it
                    // was.
                    ret = HSMS.D_GetITEM_L(ref smsg);               //List(n)
                    if (ret >= 0)
                    {
                        rsp_info.err_count = ret;
                        if (ret > 0)
                        {
                            // The array is sized to the received count. For example, a list of 3
                            // pairs gives err_count 3 and three entries, each created before its
                            // fields are read.
                            rsp_info.err_list = new TERR_INFO[ret];
                            for (int i = 0; i < rsp_info.err_count; i++)
                            {
                                rsp_info.err_list[i] = new TERR_INFO();
                                ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2); //List(2) Check
                                if (ret < 0)
                                {
                                    break;
                                }
                                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);    //errcode
                                if (ret < 0)
                                {
                                    // A break leaves ret negative, so NG is returned while
                                    // err_count still holds the full announced count.
                                    break;
                                }
                                ret = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].errtext); //A errtext
                                if (ret < 0)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;

        }

    }
}
