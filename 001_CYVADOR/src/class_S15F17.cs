/*
 * Encodes and decodes the S15F17 request and its S15F18 reply. The request is a two-item list of
 * rcpid and one sectcode byte. The reply is a two-item list. Its first element is a list of 1 to 3
 * parts chosen by q_count: g_secnm, the rcpbody, and then a list of m_secnm sections. Its second
 * element is a status list of rmack and errors. Every section has the same layout, a name plus a
 * list of attribute id/value pairs, which EncodeTRCP_SECNM and Decoder_TRCP_SECNM handle. All
 * methods return 0 or -1.
 */
using System;

namespace CYVADOR
{
    public class class_S15F17
    {
        /// <summary>
        /// Buffer size for outgoing S15F17 and S15F18 messages.
        /// </summary>
        private static int BUFF_SIZE = 8192;
        /// <summary>
        /// Scratch size used by Decoder_TRCP_SECNM, so each attribute value is read with a 256-byte
        /// limit.
        /// </summary>
        private static int buff_size = 256;
        public static int DecodeS15F17(ref DSHMSG smsg, ref string rcpid, ref int sect)
        {

            int ret = 0;
            byte sectcode = 0;

            HSMS.D_InitItemGet(ref smsg);

            ret = HSMS.D_GetITEM_LX(ref smsg, 2);

            
            if(ret >= 0)
            {
                // Layout: a two-item list of the rcpid string and one binary byte.
                ret = HSMS.D_GetITEM_A(ref smsg, ref rcpid);

                if(ret >= 0)
                {
                    ret = HSMS.D_GetItem_B(ref smsg, HSMS.ICODE_B, ref sectcode, 1);
                    // The byte widens to an int, so sect ranges from 0 to 255; it is assigned only
                    // if rcpid was read.
                    sect = sectcode;
                }
            }

            if(ret < 0)
            {
                return -1;
            }

            return 0;
        }

        public static int EncodeS15F18(ref DSHMSG smsg, TRCP_S15F18_INFO info)
        {
            int ret = 0;
            bool proc_end = false;

        
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 18, 0, BUFF_SIZE);


            ret = HSMS.D_PutITEM_L(ref smsg, 2);
            
            if(ret >= 0)
            {
                // q_count is both the list length and the selector for the parts that follow, so
                // for counts 1 to 3 the two agree. For example, q_count 2 writes g_secnm and then
                // the rcpbody.
                ret = HSMS.D_PutITEM_L(ref smsg, info.q_count);
                
                if(ret >= 0)
                {

                    if (info.q_count >= 1 && info.q_count <= 3)
                    {
                        ret = EncodeTRCP_SECNM(ref smsg, info.g_secnm);

                        if (ret < 0) proc_end = true;
                    }

                    if (!proc_end && info.q_count >= 2)
                    {
                        ret = HSMS.D_PutITEM_A(ref smsg, info.rcpbody);
                        if (ret < 0) proc_end = true;
                    }

                    if (!proc_end && info.q_count == 3)
                    {
                        // The section list header is written even when m_count is 0, which gives
                        // an empty list; otherwise one entry is written from m_secnm for each
                        // count.
                        ret = HSMS.D_PutITEM_L(ref smsg, info.m_count);
                        if (info.m_count > 0)
                        {
                            for (int i = 0; i < info.m_count; i++)
                            {
                                ret = EncodeTRCP_SECNM(ref smsg, info.m_secnm[i]);

                                if (ret < 0) break;
                            }

                            if (ret < 0) proc_end = true;
                        }

                    }


                    // proc_end skips the status part once any earlier part has failed, which
                    // leaves ret negative for the final check.
                    if (!proc_end)
                    {
                        // Status part: a two-item list of rmack (U1) and err_count entries, each a
                        // two-item list of a U1 code and a text.
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        if(ret >= 0)
                        {
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.rmack, 1);
                            if(ret >= 0)
                            {
                                ret = HSMS.D_PutITEM_L(ref smsg, info.err_count);
                                for (int i = 0; i < info.err_count; i++)
                                {
                                    ret = HSMS.D_PutITEM_L(ref smsg, 2);
                                    if (ret < 0) break;

                                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.err_list[i].errcode, 1);
                                    if (ret < 0) break;

                                    ret = HSMS.D_PutITEM_A(ref smsg, info.err_list[i].errtext);
                                    if (ret < 0)
                                        break;
                                }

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

        /// <summary>
        /// Writes one section as a two-item list of the name and the attribute list. Each attribute
        /// is a two-item list of attrid and a value written in its stored format and asize.
        /// </summary>
        public static int EncodeTRCP_SECNM(ref DSHMSG smsg, TRCP_SECNM  m_info)
        {

            int ret = 0;

            ret = HSMS.D_PutITEM_L(ref smsg, 2);
            
            if(ret >= 0)
            {
                if (m_info != null)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, m_info.rcpsecnm);

                    if (ret >= 0)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, m_info.attr_count);
                        if (ret >= 0)
                        {
                            for (int i = 0; i < m_info.attr_count; i++)
                            {
                                ret = HSMS.D_PutITEM_L(ref smsg, 2);

                                if (ret < 0) break;

                                ret = HSMS.D_PutITEM_A(ref smsg, m_info.attr_list[i].attrid);

                                if (ret < 0)
                                    break;

                                ret = HSMS.D_PutItem(ref smsg, m_info.attr_list[i].format, m_info.attr_list[i].attrdata, m_info.attr_list[i].asize);
                                if (ret < 0)
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    // A null section still produces the two expected items, an empty name and an
                    // empty list, so the enclosing list holds as many items as its header says.
                    ret = HSMS.D_PutITEM_A(ref smsg, "");
                    ret = HSMS.D_PutITEM_L(ref smsg, 0);
                }
            }
            

            if(ret < 0)
            {
                return -1;
            }

            return 0;
        }

        public static int EncodeS15F17(ref DSHMSG smsg, TRCP_RETRIEVE_INFO info)
        {
            int ret = 0;

            // The cast keeps only the low byte of seccode; for example, 258 is sent as 2.
            byte seccode = (byte)info.seccode;

            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 17, 1, BUFF_SIZE);

            ret = HSMS.D_PutITEM_L(ref smsg, 2);

            if(ret >= 0)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, info.rcpid);

                if (ret >= 0)
                {
                    // Written with the byte-sized put call, which DecodeS15F17 mirrors with
                    // D_GetItem_B.
                    ret = HSMS.D_PutItem_B(ref smsg, HSMS.ICODE_B, ref seccode, 1);
                }
            }
            
            if(ret < 0)
            {
                return -1;
            }

            return 0;
        }


        public static int DecodeS15F18(ref DSHMSG smsg, ref TRCP_S15F18_INFO info)
        {
            int ret = 0;
            int q_count; 
            int m_count = 0;
            


            HSMS.D_InitItemGet(ref smsg);
            
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);
            
            if(ret >= 0)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                
                if(ret >= 0)
                {
                    q_count = ret;
                    info.q_count = ret;
                    
                    // Only counts from 1 to 3 are accepted; any other count fails without reading
                    // further.
                    if(q_count < 1 || q_count > 3)
                    {
                        ret = -1;
                    }
                    else
                    {
                        bool proc_end = false;
                        
                        // After the range check this is always true, so g_secnm is always read
                        // first.
                        if(info.q_count > 0)
                        {
                            info.r_count = 1;

                            info.g_secnm =  new TRCP_SECNM();

                            ret = Decoder_TRCP_SECNM(ref smsg, ref info.g_secnm);

                            if (ret < 0) proc_end = true;

                        }

                        if (!proc_end && info.q_count >= 2)
                        {
                            ret = HSMS.D_GetITEM_A(ref smsg, ref info.rcpbody);
                            if (ret < 0) proc_end = true;
                        }

                        if (!proc_end && info.q_count >= 3)
                        {
                            ret = HSMS.D_GetITEM_L(ref smsg);

                            if (ret < 0)
                            {
                                proc_end = true;
                            }
                            else
                            {
                                // m_count sizes m_secnm. Each slot is created before
                                // Decoder_TRCP_SECNM fills it, because that method uses its
                                // argument without a null check.
                                m_count = info.m_count = ret;
                                info.m_secnm = new TRCP_SECNM[m_count];

                                for (int i = 0; i < m_count; i++)
                                {
                                    info.m_secnm[i] = new TRCP_SECNM();

                                    ret = Decoder_TRCP_SECNM(ref smsg, ref info.m_secnm[i]);

                                    if (ret < 0) break;
                                }

                                if (ret < 0) proc_end = true;
                            }
                        }


                        if (!proc_end)
                        {
                            ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                            if (ret >= 0)
                            {
                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.rmack, 1);
                                if (ret >= 0)
                                {
                                    ret = HSMS.D_GetITEM_L(ref smsg);
                                    if(ret >= 0)
                                    {
                                        // err_list is replaced only when the count is above 0; for
                                        // a count of 0, any earlier err_list is left as it was.
                                        info.err_count = ret;
                                        if(ret > 0)
                                        {
                                            info.err_list = new TERR_INFO[ret];

                                            for (int i = 0; i < info.err_count; i++)
                                            {
                                                info.err_list[i] = new TERR_INFO();

                                                ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                                                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.err_list[i].errcode, 1);
                                                if (ret < 0)
                                                    break;

                                                ret = HSMS.D_GetITEM_A(ref smsg, ref info.err_list[i].errtext);
                                                if (ret < 0)
                                                    break;
                                            }


                                        }

                                    }
                                }

                            }
                        }
                        
                    }
                }
            }

            // A failed decode also releases the received message through free_DSHMSG, so smsg must
            // not be read again after -1 is returned.
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;



        }

        /// <summary>
        /// Reads one section into m_info, which must already exist. The section is a two-item list
        /// of rcpsecnm and an attribute list. Each value is read into a 256-byte scratch block and
        /// then copied by PtrToFormatData into a new attrdata allocation.
        /// </summary>
        public static int Decoder_TRCP_SECNM(ref DSHMSG smsg, ref TRCP_SECNM m_info)
        {

            IntPtr data = DSH_Malloc.AllocMem(buff_size, 9120);

            int ret = 0;

            int i, fmt;

            //n_length
            int n_length = 0;

            ret = HSMS.D_GetITEM_LX(ref smsg, 2);
            
            if(ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref m_info.rcpsecnm);
                
                if(ret >= 0)
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    
                    if(ret >= 0)
                    {
                        // attr_count keeps the declared count even if reading stops early, so
                        // later slots may still be null after a failure.
                        m_info.attr_count = ret;

                        if(ret != 0)
                        {
                            m_info.attr_list = new TRCP_ATTR[ret];

                            for (i = 0; i < m_info.attr_count; i++)
                            {
                                ret = HSMS.D_GetITEM_LX(ref smsg, 2);

                                if (ret < 0) break;

                                m_info.attr_list[i] = new TRCP_ATTR();

                                ret = HSMS.D_GetITEM_A(ref smsg, ref m_info.attr_list[i].attrid);

                                if (ret < 0) break;

                                // The format is taken from smsg.next before the read and stored,
                                // so EncodeTRCP_SECNM can write the value back in the same format.
                                fmt = m_info.attr_list[i].format = smsg.next;

                                ret = HSMS.D_GetItem(ref smsg, fmt, data, buff_size);

                                if (ret < 0) break;

                                m_info.attr_list[i].asize = ret;

                                //copy data content
                                m_info.attr_list[i].attrdata = class_data_lib.PtrToFormatData(data, fmt, m_info.attr_list[i].asize, 5505);

                                // n_length counts the attributes whose attrdata has been
                                // allocated, so cleanup frees exactly those. For example, a
                                // failure while reading the third value leaves n_length at 2 and
                                // frees entries 0 and 1.
                                n_length++;

                            }
                        }
                        

                    }

                }


            }

            // Success and failure both reach the scratch block release below; only failure also
            // frees the copied attribute values.
            if (ret < 0)
            {

                ret =  -1;
                // Each freed pointer is reset to IntPtr.Zero, so m_info keeps no pointer to
                // released memory.
                for (i = 0; i < n_length; i++)
                {
                    DSH_Malloc.FreeMemory(m_info.attr_list[i].attrdata);
                    m_info.attr_list[i].attrdata = IntPtr.Zero;
                }
                
            }
            else
            {
                ret = 0;
            }

            //free
            DSH_Malloc.FreeMemory(data);

            return ret;
            
        }

    }

}
