/*
 * Encodes and decodes the S14F9 request and its S14F10 reply. The decoders reset the read position
 * with D_InitItemGet, then read list headers and items in wire order and stop at the first
 * negative result. The encoders start a message with setup_DSHMSG and append items in the same
 * order. Object attributes go through class_OBJ_lib in both directions. All methods that return a
 * value return 0 or -1, and on -1 they clear the target object or release the message buffer.
 */
using System;

namespace CYVADOR
{
    public class class_S14F9
    {
        /// <summary>
        /// Shared by every method of the class; set_S14F9_MSG_size changes it for all later calls.
        /// </summary>
        private static int BUFF_SIZE = 8192;

        /// <summary>
        /// Affects only messages and scratch blocks created after the call, because the size is
        /// read each time setup_DSHMSG or AllocMem runs.
        /// </summary>
        public static void set_S14F9_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }

        public static int DecodeS14F9(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            IntPtr data_buffer;

            if(info == null)
            {
                info = new TCJ_INFO();
            }
            else
            {
                info.clear();
            }


            data_buffer = DSH_Malloc.AllocMem(BUFF_SIZE, 9451);

            int ret = 0;
            HSMS.D_InitItemGet(ref smsg);

            info.objspec_flag = -1;

            // Request layout: a three-item list of the objspec string, the objtype string, and
            // then the attributes that DecodeObject reads.
            ret = HSMS.D_GetITEM_LX(ref smsg, 3);

            if(ret >= 0)
            {
                //캐리어 스펙
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.objspec);

                if(ret >= 0)
                {
                    //CJ 옵션 검색
                    info.objspec_flag = 1;
                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.objtype);
                    if(ret >= 0)
                    {
                        info.objtype_flag = 1;
                        ret = class_OBJ_lib.DecodeObject(ref smsg, ref info);
                    }
                }
            }

            //free
            DSH_Malloc.FreeMemory(data_buffer);

            // Any failed step arrives here with a negative ret, so info is cleared before -1 is
            // returned.
            if(ret < 0)
            {
                info.clear();
                return -1;
            }

            return 0;

        }

        public static int EncodeS14F10(ref DSHMSG smsg, TOBJ_S14_ERR_INFO erS14info)
        {
            // Either reference may be null. A null cj_info is sent with an empty objspec string,
            // and a null err_list is sent as an empty error list.
            TCJ_INFO info = erS14info.cj_info;
            TERR_INFO_LIST err_list = erS14info.err_list;


            int ret = 0;
            int err_count = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 14, 10, 0, BUFF_SIZE);


            // Reply layout: a three-item list of the objspec, the attributes, and a two-item
            // status list holding objack (U1) and the error list.
            ret = HSMS.D_PutITEM_L(ref smsg, 3);

            if (info == null)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, "");
            }
            else
            {
                ret = HSMS.D_PutITEM_A(ref smsg, info.objspec);
            }


            
            if (ret >= 0)
            {
                ret = class_OBJ_lib.EncodeObjAttr(ref smsg, info);

                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);

                    if (ret >= 0)
                    {
                        //List

                        if (err_list == null)
                        {
                            err_count = 0;
                        }
                        else
                        {
                            err_count = err_list.err_count;
                        }

                        ret = HSMS.D_PutITEM_L(ref smsg, err_count);

                        // Each error entry is its own two-item list of a U1 code and an ASCII
                        // text. For example, err_count 1 writes L1, then L2, U1, A.
                        for (int i = 0; i < err_count; i++)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (ret < 0)
                                break;

                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref err_list.err_list[i].errcode, 1);

                            if (ret < 0)
                            {
                                break;
                            }

                            ret = HSMS.D_PutITEM_A(ref smsg, err_list.err_list[i].errtext);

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
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;
        }

        public static int EncodeS14F9(ref DSHMSG smsg, TCJ_INFO info)
        {
            int ret = 0;

            // The fourth setup argument is 1 for this request and 0 for the S14F10 reply.
            HSMS_LIB.setup_DSHMSG(ref smsg, 14, 9, 1, BUFF_SIZE);


            ret = HSMS.D_PutITEM_L(ref smsg, 3);

            if(ret >= 0)
                ret = HSMS.D_PutITEM_A(ref smsg, info.objspec);

            if (ret >= 0)
            {
                // Encoding sets objspec_flag on the caller's object as a side effect.
                info.objspec_flag = 1;
                ret = HSMS.D_PutITEM_A(ref smsg, info.objtype);
            }

            if(ret >= 0)
                ret = class_OBJ_lib.EncodeObjAttr(ref smsg, info);

            if(ret < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        public static int DecodeS14F10(ref DSHMSG smsg, ref TOBJ_S14_ERR_INFO erS14info)
        {

            int ret = 0;
            

            // erS14info is cleared first and given a new cj_info, so no data from an earlier reply
            // carries over.
            erS14info.clear();

            erS14info.cj_info = new TCJ_INFO();
            
            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, 3);

            if(ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref erS14info.cj_info.objspec);

                if(ret >= 0)
                {
                    ret = class_OBJ_lib.DecodeObject(ref smsg, ref erS14info.cj_info);

                    if (ret >= 0)
                    {
                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                        if (ret >= 0)
                        {
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);


                            if (ret >= 0)
                            {
                                //err_count
                                ret = HSMS.D_GetITEM_L(ref smsg);


                                if (ret >= 0)
                                {
                                    // errcnt sizes err_list before any entry is read. Unlike
                                    // DecodeS14F12, each entry is expected inside its own two-item
                                    // list.
                                    int errcnt = ret;


                                    erS14info.err_list = new TERR_INFO_LIST();
                                    erS14info.err_list.err_count = errcnt;

                                    erS14info.err_list.err_list = new TERR_INFO[ret];

                                    for (int i = 0; i < errcnt; i++)
                                    {
                                        erS14info.err_list.err_list[i] = new TERR_INFO();

                                        ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                                        if (ret < 0)
                                            break;

                                        ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erS14info.err_list.err_list[i].errcode, 1);

                                        if (ret < 0)
                                            break;

                                        ret = HSMS.D_GetITEM_A(ref smsg, ref erS14info.err_list.err_list[i].errtext);

                                        if (ret < 0)
                                            break;



                                    }


                                }
                            }


                        }
                    }
                }

            }
            

            // On failure erS14info is cleared, which discards any entries already read.
            if (ret < 0)
            {
                erS14info.clear();
                return -1;
            }

            return 0;
        }
    }


}
