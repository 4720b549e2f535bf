/*
 * Encodes and decodes the S15F7 request and its S15F8 reply through HSMS item put and get calls on
 * DSHMSG buffers. S15F7 is a single text item with no enclosing list. S15F8 is a two-item list of
 * a U4 recipe space and a nested two-item list holding a U1 rmack and (errcode, errtext) pairs.
 * Encoders set up the header and buffer, append items in order and release the buffer on a
 * negative result. DecodeS15F8 calls D_InitItemGet first and reads in the same order, stopping at
 * the first negative result. Every method returns RETURN_VALUE.OK or NG.
 */
using System.Collections.Generic;

namespace CYVADOR
{
    public class class_S15F7
    {

        /// <summary>
        /// Buffer size passed to setup_DSHMSG for both messages in this class.
        /// </summary>
        private static int BUFF_SIZE = 4096;

        public static int EncodeS15F7(ref DSHMSG smsg, string objspec)
        {
            int ret = (int)RETURN_VALUE.NG;

            // The arguments are stream 15 and function 7, with flag 1 for the request.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 7, 1, BUFF_SIZE);

            // The spec is written as a bare text item, so the body has no list header.
            ret = HSMS.D_PutITEM_A(ref smsg, objspec);       //A rcp-spec

            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }

        public static int DecodeS15F7(ref DSHMSG smsg, ref string objspec)
        {
            // A null objspec is replaced with an empty string before the read, and the caller's
            // variable receives it.
            if (objspec == null)
            {
                objspec = "";
            }
            // The text item is read without a D_InitItemGet call first, unlike DecodeS15F8. A
            // negative read gives NG.
            int ret = HSMS.D_GetITEM_A(ref smsg, ref objspec);  //A rcp-spec
            if (ret < 0)
            {
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;
        }




        public static int EncodeS15F8(ref DSHMSG smsg, TRCP_S15F8_INFO rsp_info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // Flag 0 marks this as the reply to S15F7.
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 8, 0, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2);         //List(2)
            if (ret >= 0)
            {
                // rmspace is written as one U4 value; S15F7_Proc fills it with 256.
                ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U4_FORM, ref rsp_info.rmspace, 1);  //U4 RECIPE_SPACE

                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2); //List(2)

                    if (ret >= 0)
                    {
                        // rcp_rsp must be non-null here, because its rmack, err_count and err_list
                        // are read directly.
                        ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rcp_rsp.rmack, 1);   //U1 rmack
                        if (ret >= 0)
                        {
                            // err_count sets both the list length and the loop bound, so err_list
                            // must hold at least err_count entries.
                            ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.rcp_rsp.err_count);       //L err_count
                            if (ret >= 0)
                            {
                                for (int i = 0; i < rsp_info.rcp_rsp.err_count; i++)
                                {
                                    ret = HSMS.D_PutITEM_L(ref smsg, (int)LIST_ITEM.Num_2); //List(2)
                                    if (ret < 0)
                                    {
                                        break;
                                    }
                                    ret = HSMS.D_PutItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref rsp_info.rcp_rsp.err_list[i].errcode, 1);   //U1 errcode
                                    if (ret < 0)
                                    {
                                        break;
                                    }
                                    ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.rcp_rsp.err_list[i].errtext);  //A errtext
                                }
                            }
                        }
                    }
                }
            }

            // Any negative result still held in ret here releases the buffer and returns NG.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return (int)RETURN_VALUE.NG;
            }

            return (int)RETURN_VALUE.OK;

        }

        public static int DecodeS15F8(ref DSHMSG smsg, ref TRCP_S15F8_INFO info)
        {

            int ret = (int)RETURN_VALUE.NG;

            // A null info is replaced and handed back through the ref parameter.
            if (info == null)
            {
                info = new TRCP_S15F8_INFO();
            }

            HSMS.D_InitItemGet(ref smsg);

            // The outer two-item list is checked first. The nested list check follows the U4 read,
            // mirroring the encoder's nesting.
            ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);    //List(2) Check
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U4_FORM, ref info.rmspace, 1);  //U4 RECIPE_SPACE
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2);    //List(2) Check
                    if (ret >= 0)
                    {
                       // rmack is read straight into info.rcp_rsp, which this method does not
                       // create.
                       ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rcp_rsp.rmack, 1); //U1 rmack
                       if (ret >= 0)
                       {
                           // The returned count becomes err_count and, if above 0, the array
                           // length. For example, 2 gives two entries read in order.
                           ret = HSMS.D_GetITEM_L(ref smsg);               //List(n)
                           if (ret >= 0)
                           {
                               info.rcp_rsp.err_count = ret;
                               if (ret > 0)
                               {
                                   info.rcp_rsp.err_list = new TERR_INFO[ret];
                                   for (int i = 0; i < info.rcp_rsp.err_count; i++)
                                   {
                                       info.rcp_rsp.err_list[i] = new TERR_INFO();
                                       ret = HSMS.D_GetITEM_LX(ref smsg, (int)LIST_ITEM.Num_2); //List(2) Check
                                       if (ret < 0)
                                       {
                                           // A break leaves ret negative, so NG is returned with
                                           // err_count still at the announced count.
                                           break;
                                       }
                                       ret = HSMS.D_GetItem(ref smsg, (int)FORMAT_CODE.U1_FORM, ref info.rcp_rsp.err_list[i].errcode, 1);    //U1 errcode
                                       if (ret < 0)
                                       {
                                           break;
                                       }
                                       ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcp_rsp.err_list[i].errtext); //A errtext
                                       if (ret < 0)
                                       {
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
