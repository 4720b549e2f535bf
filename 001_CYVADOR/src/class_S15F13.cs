/*
 * Encodes and decodes the S15F13 request and its S15F14 reply. The request is a five-item list:
 * dataid, updt_flag, rcpid, a list of attribute id/value pairs, and rcpbody. Decoding fills a
 * TRCP_INFO with each attribute's format, size and a copy of its value. The reply is a two-item
 * list of rmack and a list of code/text error pairs. The decoders reset the read position with
 * D_InitItemGet.
 */
using System;

namespace CYVADOR
{ 
    public class class_S15F13
    {
        /// <summary>
        /// 32 KB, used both to set up messages and as the scratch block size. It is also the size
        /// limit passed for one attribute value on decode. set_S15F13_MSG_size changes it for later
        /// calls.
        /// </summary>
        private static int BUFF_SIZE = (32*1024);

        public static void set_S15F13_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }
        

        public static int EncodeS15F13(ref DSHMSG smsg, TRCP_INFO info, bool updt_flag)
        {
            // A dataid is taken for stream 15 and written as the first item, in the format that
            // get_dataid_format reports.
            UInt32 dataid = HSMS_LIB.get_dataid(15);
            int ret = 0;
            int i;


            HSMS_LIB.setup_DSHMSG_dataid(ref smsg, 15, 13, 1, BUFF_SIZE, ref dataid);

            // Results are OR-ed together instead of being checked step by step. A negative result
            // keeps the sign bit set, so ret ends negative if any call failed. On success it can
            // be positive, for example 3 OR 5 gives 7, so success means ret >= 0, not ret == 0.
            ret |= HSMS.D_PutITEM_L(ref smsg, 5);
                        
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
            ret |= HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref updt_flag, 1);

            ret |= HSMS.D_PutITEM_A(ref smsg, info.rcpid);
            ret |= HSMS.D_PutITEM_L(ref smsg, info.para_count);
            
            for(i = 0; i < info.para_count; i++)
            {
                ret |= HSMS.D_PutITEM_L(ref smsg, 2);

                ret |= HSMS.D_PutITEM_A(ref smsg, info.attr_list[i].attrid);
                // Each value is written with the format and asize stored in its TRCP_ATTR.
                ret |= HSMS.D_PutItem(ref smsg, info.attr_list[i].format, info.attr_list[i].attrdata, info.attr_list[i].asize);
            }
            ret |= HSMS.D_PutITEM_A(ref smsg, info.rcpbody);

            if(ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
            }

            return ret;
        }


        public static int DecodeS15F13(ref DSHMSG smsg, ref TRCP_INFO info, ref bool updt_flag)
        {
            int ret = 0;
            int para_count;
            UInt32 dataid = 0;

            IntPtr data;

            // Scratch block that receives each attribute value before the value is copied into
            // attrdata. It is freed at the single exit, whatever the outcome.
            data = DSH_Malloc.AllocMem(BUFF_SIZE, 9110);

            if(info == null)
                info = new TRCP_INFO();


            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, 5);

            if(ret >= 0)
            {
                // The dataid is read only to move past it; its value is not kept.
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
            }



            if (ret >= 0)
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref updt_flag, 1);

            if(ret >= 0)
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcpid);

           
            if (ret >= 0)
            {
                //Para Count
                para_count = ret = HSMS.D_GetITEM_L(ref smsg);
                
                if (ret >= 0)
                {
                    info.para_count = para_count;

                    info.attr_list = new TRCP_ATTR[para_count];


                    for (int i = 0; i < para_count; i++)
                    {
                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                        if (ret < 0)
                        {
                            break;
                        }

                        info.attr_list[i] = new TRCP_ATTR();

                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[i].attrid);

                        if (ret < 0)
                        {
                            break;
                        }
                        // The format is taken from smsg.next before the read, so values of any
                        // item format are accepted and their format is kept for EncodeS15F13.
                        info.attr_list[i].format = smsg.next;

                        ret = HSMS.D_GetItem(ref smsg, smsg.next, data, BUFF_SIZE);

                        if (ret < 0)
                        {
                            break;
                        }

                        // The read result is stored as asize and also tells CopyPtrToFormatData
                        // how much of the scratch block to copy.
                        info.attr_list[i].asize = ret;

                        if (class_data_lib.CopyPtrToFormatData(ref info.attr_list[i].attrdata, data, info.attr_list[i].format, ret) < 0)
                        {
                            ret = -1;
                            break;
                        }
                    }

                    if (ret >= 0)
                    {
                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcpbody);
                    }
                }

            }
            

            DSH_Malloc.FreeMemory(data);

            // A positive read result, such as a string length, becomes 0, while a negative result
            // is returned as it is rather than being mapped to -1.
            if (ret > 0) ret = 0;

            return ret;
        }



        public static int EncodeS15F14(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
        {
            int ret = 0;

            

            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 14, 0, BUFF_SIZE);


            ret = HSMS.D_PutITEM_L(ref smsg, 2);

            if (ret >= 0)
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.rmack, 1);


            if(ret >= 0)
            {
                ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);

                if(ret >= 0)
                {
                    for (int i = 0; i < rsp_info.err_count; i++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);

                        if (ret < 0)
                            break;

                        // Error codes use the format from get_errcode_format rather than a fixed
                        // U1.
                        ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);

                        if (ret < 0)
                            break;

                        ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);

                        if (ret < 0)
                            break;
                    }
                }
            }
            

            if(ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

        public static int DecodeS15F14(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
        {
            int ret = 0;


            if(rsp_info == null)
            {
                rsp_info = new TRCP_ERR_INFO();
            }

            HSMS.D_InitItemGet(ref smsg);
            
            HSMS.D_InitItemGet(ref smsg);
            
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);

            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.rmack, 1);
                if(ret >= 0)
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);

                    if(ret >= 0)
                    {
                        // err_list is allocated only for a count above 0, so an empty list leaves
                        // any existing err_list in place.
                        rsp_info.err_count = ret;
                        if(ret > 0)
                        {
                            rsp_info.err_list = new TERR_INFO[ret];

                            for(int i = 0; i < rsp_info.err_count;i++)
                            {
                                rsp_info.err_list[i] = new TERR_INFO();

                                ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                                if (ret < 0)
                                    break;

                                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);

                                if (ret < 0)
                                    break;

                                ret = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].errtext);

                                if (ret < 0)
                                    break;



                            }
                        }
                    }
                }
            }

            if (ret < 0)
            {
                return -1;
            }


            return 0;

        }


    }


}
