/*
 * Encodes and decodes the S15F9 request and its S15F10 reply through HSMS item put and get calls
 * on DSHMSG buffers. S15F9 is a single text item with no enclosing list. S15F10 is a three-item
 * list: a U1 rcpstat, a text rcpver, and a two-item list holding a U1 rmack and (errcode, errtext)
 * pairs. Encoders set up the header and buffer, append items in order and release the buffer on a
 * negative result. DecodeS15F10 calls D_InitItemGet and reads in the same order. In the shown
 * code, S15F9_Proc calls DecodeS15F9 and EncodeS15F10.
 */
using System.Collections.Generic;

namespace CYVADOR
{
    public class class_S15F9
    {

        /// <summary>
        /// Buffer size passed to setup_DSHMSG for both messages in this class.
        /// </summary>
        private static int BUFF_SIZE = 4096;

        public static int EncodeS15F9(ref DSHMSG smsg, string objspec)
        {
            int ret = (int)RETURN_VALUE.NG;

            // The arguments are stream 15 and function 9, with flag 1 for the request.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 9, 1, BUFF_SIZE);

            ret = HSMS.D_PutITEM_A(ref smsg, objspec);       //A objspec

            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }

        public static int DecodeS15F9(ref DSHMSG smsg, ref string objspec)
        {
            // A null objspec is replaced with an empty string before the read, and the caller's
            // variable receives it.
            if (objspec == null)
            {
                objspec = "";
            }
            // The item is read without a D_InitItemGet call first. S15F9_Proc uses the decoded
            // text as its lookup key.
            int ret = HSMS.D_GetITEM_A(ref smsg, ref objspec);  //A rcp-spec
            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }




        public static int EncodeS15F10(ref DSHMSG smsg, TRCP_S15F10_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // The arguments are stream 15 and function 10, with flag 0 for the reply.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 10, 0, BUFF_SIZE);

            // The outer list has three items, matching the three top-level items written below.
            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_3);         //List(3)
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rcpstat, 1);       //U1 rcpstat
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcpver);          //A rcpver
                    if (ret >= 0)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);         //List(2)
                        if (ret >= 0)
                        {
                            // rcp_rsp must be non-null here; S15F9_Proc always assigns one before
                            // encoding.
                            ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rcp_rsp.rmack, 1);   //U1 rmack
                            if (ret >= 0)
                            {
                                // err_count sets both the list length and the loop bound, so
                                // err_list must hold at least err_count entries. With 0, an empty
                                // list is written.
                                ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.rcp_rsp.err_count);       //List(n)
                                if (ret >= 0)
                                {
                                    for (int i = 0; i < rsp_info.rcp_rsp.err_count; i++)
                                    {
                                        ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);     //ERR_INFO List(2)
                                        ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rcp_rsp.err_list[i].errcode, 1);   //U1 errcode
                                        if (ret < 0)
                                        {
                                            break;
                                        }
                                        ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcp_rsp.err_list[i].errtext);   //A errtext
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Any negative result still held in ret releases the buffer and returns NG, so smsg
            // should not be sent after NG.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;

        }

        public static int DecodeS15F10(ref DSHMSG smsg, ref TRCP_S15F10_INFO info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // A null info is replaced and handed back through the ref parameter.
            if (info == null)
            {
                info = new TRCP_S15F10_INFO();
            }

            HSMS.D_InitItemGet(ref smsg);       //D_GetITEM_Lﾊﾟﾗﾒｰﾀ初期化

            // The outer list header is checked against a count of three. A negative result skips
            // all later reads.
            ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_3);        //List(3) Check
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rcpstat, 1); //U1 rcpstat
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcpver);  //A rcpver
 
                    ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);         //List(2)
                    if (ret >= 0)
                    {
                        // A new error info replaces any rcp_rsp the caller's info held, and rmack
                        // and the error list are read into it.
                        info.rcp_rsp = new TRCP_ERR_INFO();
                        ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rcp_rsp.rmack, 1);   //U1 rmack
                        if (ret >= 0)
                        {
                            // The returned count becomes err_count and, if above 0, the array
                            // length. A count of 0 leaves err_list unset on the new object.
                            ret = HSMS.D_GetITEM_L(ref smsg);            //List(n)
                            if (ret >= 0)
                            {
                                info.rcp_rsp.err_count = ret;
                                if (ret > 0)
                                {
                                    info.rcp_rsp.err_list = new TERR_INFO[ret];
                                    for (int i = 0; i < info.rcp_rsp.err_count; i++)
                                    {
                                        info.rcp_rsp.err_list[i] = new TERR_INFO();
                                        ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);   //ERR_INFO List(2) Check
                                        if (ret < 0)
                                        {
                                            break;
                                        }
                                        ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rcp_rsp.err_list[i].errcode, 1);   //U1 errcode
                                        if (ret < 0)
                                        {
                                            break;
                                        }
                                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_rsp.err_list[i].errtext);  //A errtext
                                        if (ret < 0)
                                        {
                                            // A break leaves ret negative, so NG is returned with
                                            // err_count still at the announced count and later
                                            // entries left as new TERR_INFO objects.
                                            break;
                                        }
                                    }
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
