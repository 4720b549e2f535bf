/*
 * Encodes and decodes the S15F3 request and its S15F4 reply in DSHMSG buffers through HSMS item
 * put and get calls. The S15F3 body is a two-item list of spec text and a U1 command. The S15F4
 * body is a two-item list of a U1 rmack and a list of (errcode, errtext) pairs. Encoders set up
 * the header and buffer, then append items in wire order. Decoders call D_InitItemGet, read the
 * items in the same order and stop at the first negative result. Every method reduces item results
 * to RETURN_VALUE.OK or NG.
 */
using System.Collections.Generic;

namespace CYVADOR
{
    public class class_S15F3
    {

        /// <summary>
        /// Buffer size passed to setup_DSHMSG for both messages built in this class.
        /// </summary>
        private static int BUFF_SIZE = 1024;

        public static int EncodeS15F3(ref DSHMSG smsg, TRCP_ACT_INFO info)
        {
            int ret = (int)RETURN_VALUE.NG;

            // The arguments are stream 15, function 3, and a flag. The flag is 1 for this request,
            // while the reply encoder below passes 0.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 3, 1, BUFF_SIZE);

            // The results are OR-ed, so a negative value keeps its sign bit: 0 | -1 | 0 gives -1
            // and the method returns NG. All three puts still run.
            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2); //List(2)
            ret |= HSMS.D_PutITEM_A(ref smsg, info.rmnsspec);
            ret |= HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rmnscmd, 1);

            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }

        public static int DecodeS15F3(ref DSHMSG smsg, ref TRCP_ACT_INFO info)
        {
            int ret = (int)RETURN_VALUE.NG;

            // A null info is replaced so its fields can be read into. The caller's variable
            // receives the new object.
            if (info == null)
            {
                info = new TRCP_ACT_INFO();
            }

            HSMS.D_InitItemGet(ref smsg);

            // The opening list header is checked against an expected count of two. A negative
            // result skips every later read.
            ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);    //List(2) Check
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.rmnsspec);  //A rcp-spec
                if (ret >= 0)
                {
                    ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rmnscmd, 1);    //U1 RCMD
                }
            }

            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }




        public static int EncodeS15F4(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 4, 0, BUFF_SIZE);

            // This list header result is overwritten by the rmack put, so only the rmack result
            // decides whether the error list is written.
            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);         //List(2)

            ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rmack, 1);   //U1 rmack

            if (ret >= 0)
            {
                // err_count sets both the list length and the loop bound, so err_list must hold at
                // least err_count entries. With 0, an empty list is written and the loop does not
                // run.
                ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);       //List(n)
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);     //List(2)
                    if (ret < 0)
                    {
                        break;
                    }
                    ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.err_list[i].errcode, 1);   //U1 errcode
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
            // A negative result releases the partly built buffer through free_DSHMSG before NG is
            // returned, so smsg should not be sent after NG.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;

        }

        public static int DecodeS15F4(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // A null rsp_info is replaced so the reads have a target. The caller's variable
            // receives the new object.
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
                    // The returned count becomes err_count and the array length. A count of 0
                    // leaves err_list as it was.
                    ret = HSMS.D_GetITEM_L(ref smsg);               //List(n)
                    if (ret >= 0)
                    {
                        rsp_info.err_count = ret;
                        if (ret > 0)
                        {
                            rsp_info.err_list = new TERR_INFO[ret];
                            for (int i = 0; i < rsp_info.err_count; i++)
                            {
                                rsp_info.err_list[i] = new TERR_INFO();
                                ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2); //List(2) Check
                                if (ret < 0)
                                {
                                    // On a break, ret stays negative and NG is returned. err_count
                                    // still holds the announced count, and the remaining entries
                                    // stay as new TERR_INFO objects.
                                    break;
                                }
                                // errcode is read with the format from get_errcode_format(), while
                                // EncodeS15F4 writes it as U1.
                                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);    //errcode
                                if (ret < 0)
                                {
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
