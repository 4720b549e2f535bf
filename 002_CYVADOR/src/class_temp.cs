/*
 * Parses an S15F18 reply from an HSMS message into TRCP_S15F18_INFO: a query list that may hold a
 * section, recipe body and extra list, then a list of sections with attributes, an acknowledge
 * byte and a list of error entries. Both decoders read items in sequence and run a for(;;) block
 * only once, so any break jumps to a single exit that returns -1. DecodeS15F18 frees the message
 * on failure, while Decoder_TRCP_SECNM decodes one section into its own scratch buffer and
 * releases it on every path.
 */
using System;
using System.Collections.Generic;

namespace CYVADOR
{
	/// <summary>
	/// Summary description for class_temp.
	/// </summary>
	internal class class_temp
	{
        /// <summary>
        /// Capacity in bytes of the scratch buffer that each attribute value is read into.
        /// </summary>
        private static int buff_size = 256;

        public static int DecodeS15F18(ref DSHMSG smsg, ref TRCP_S15F18_INFO info)
        {
            int ret, temp;
            int x;

            int r_count = 0, m_count = 0, count = 0;
            for(;;)
            {
                // From here every D_Get call consumes the next item, so the order of reads below
                // must match the message layout exactly.
                HSMS.D_InitItemGet ( ref smsg);
                //리스트 아이템
                ret = HSMS.D_GetITEM_LX ( ref smsg,  2);
                if(ret < 0)
                    break;
                //쿼리타입 아이템
                ret = temp = HSMS.D_GetITEM_L ( ref smsg);

                if(ret < 0)
                    break;

                info.q_count = temp;
                // Only 1 to 3 entries are accepted, and the count decides which optional items
                // follow: a second entry is the recipe body, a third a further list header.
                if(temp < 1 || temp > 3)
                {
                    ret = -1;
                    break;
                }
                if(info.q_count > 0)
                {
                    //DIRECTIOn아이템
                    ret = HSMS.D_GetITEM_L ( ref smsg);
                    // Only CMDIR.NONE or CMDIR.EQ pass; the value is also kept as r_count, and a
                    // section is decoded only for EQ with a positive value.
                    if(ret != CMDIR.NONE && ret != CMDIR.EQ)
                    {
                        ret = -1;
                        break;
                    }
                    r_count = info.r_count = ret;
                    if(ret == CMDIR.EQ)
                    {
                        if(r_count > 0)
                        {
                            info.g_secnm = new TRCP_SECNM();
                            ret = Decoder_TRCP_SECNM(ref smsg, ref info.g_secnm);
                            if(ret < 0)
                            {
                                break;
                            }
                        }
                        if(ret < 0)
                        {
                            break;
                        }
                    }
                }



                if(info.q_count >= 2)
                {
                    ret = HSMS.D_GetITEM_A ( ref smsg, ref info.rcpbody);
                    if(ret < 0)
                        break;
                }
                if(info.q_count >= 3)
                {
                    ret = HSMS.D_GetITEM_L ( ref smsg);
                    if(ret < 0)
                        break;
                }

                ret = HSMS.D_GetITEM_L ( ref smsg);
                if(ret < 0)
                    break;

                info.m_count = m_count = ret;

                List<TRCP_SECNM> m_list = new List<TRCP_SECNM>();
                for(x= 0; x < m_count; x++)
                {
                    TRCP_SECNM secnm = new TRCP_SECNM();
                    ret = Decoder_TRCP_SECNM ( ref smsg, ref secnm);
                    // A partly decoded section is still added before the break, so m_secnm holds
                    // it on failure.
                    m_list.Add(secnm);
                    if(ret < 0)
                    {
                        break;
                    }
                }
                info.m_secnm = m_list.ToArray();
                if(ret < 0)
                {
                    break;
                }

                ret = HSMS.D_GetITEM_LX ( ref smsg,  2);
                // rmack is read as a single binary byte.
                ret = HSMS.D_GetItem ( ref smsg, TCF.FT_B, ref info.rmack, 1);
                if(ret < 0)
                {
                    break;
                }

                ret = HSMS.D_GetITEM_L ( ref smsg);
                if(ret < 0)
                    break;
                info.err_count = count = ret;
                if(ret > 0)
                {
                    List<TERR_INFO> e_list = new List<TERR_INFO>();

                    for(x = 0; x < info.err_count; x++)
                    {
                        TERR_INFO err = new TERR_INFO();
                        ret = HSMS.D_GetITEM_LX ( ref smsg,  2);

                        ret = HSMS.D_GetItem ( ref smsg, TCF.FT_B, ref err.errcode, 1);
                        if(ret < 0)
                        {
                            // An entry whose code failed is still stored, so err_list shows how
                            // far decoding got.
                            e_list.Add(err);
                            break;
                        } 
                        ret = HSMS.D_GetITEM_A ( ref smsg, ref err.errtext);
                        e_list.Add(err);
                        if(ret < 0)
                        {
                            break;
                        }

                    }
                    info.err_list = e_list.ToArray();

                }
                break;
            }

            // On failure the message is freed here; on success the caller still owns smsg.
            if(ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);

                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Decodes one section: an ASCII name, then a list of attributes, each a 2-item list of
        /// ASCII id and a value of any format. Returns 0 or -1; attr_list is left unassigned when
        /// the attribute count is 0.
        /// </summary>
        public static int Decoder_TRCP_SECNM(ref DSHMSG smsg, ref TRCP_SECNM m_info)
        {
            IntPtr temp_buff = DSH_Malloc.AllocMem(buff_size, SRC.INIT_DIPTR);

            int ret = 0, error= 0;
            int format;
            int x;
            int success_count=0;
            for(;;)
            {
                ret = HSMS.D_GetITEM_A ( ref smsg, ref m_info.rcpsecnm);
                if(ret < 0)
                    break;
                ret = HSMS.D_GetITEM_L ( ref smsg);
                if(ret < 0)
                    break;
                m_info.attr_count = ret;
                if(ret ==0)
                {
                    break;
                }
                List<TRCP_ATTR> attrs = new List<TRCP_ATTR>();
                for(x= 0; x< m_info.attr_count; x++)
                {
                    ret = HSMS.D_GetITEM_LX ( ref smsg,  2);

                    if(ret < 0)
                        break;
                    TRCP_ATTR attr = new TRCP_ATTR();
                    ret = HSMS.D_GetITEM_A ( ref smsg, ref attr.attrid);
                    if(ret < 0)
                    {
                        break;
                    }
                    // The format comes from smsg.next before the read, so a value of any type can
                    // be read into the shared buffer.
                    format = attr.format = smsg.next;
                    ret = HSMS.D_GetItem( ref smsg, format, temp_buff, buff_size);
                    if(ret < 0)
                    {
                        break;
                    }

                    // D_GetItem returns the element count, e.g. three U4 values give asize 3.
                    attr.asize = ret;
                    // The value is copied out because temp_buff is reused for every attribute and
                    // freed at the end.
                    attr.attrdata = class_data_lib.PtrToFormatData(temp_buff, format, 
                        attr.asize, SRC.TEMP);

                    attrs.Add(attr);
                    success_count++;

                }
                m_info.attr_list = attrs.ToArray();
                break;
            }

            if(ret < 0)
            {
                error = -1;
                // Frees only fully decoded attribute values; attr_list was assigned after the loop
                // even on a break, so those entries exist.
                for(x=0; x<success_count; x++)
                {
                    DSH_Malloc.FreeMemory(m_info.attr_list[x].attrdata);
                    m_info.attr_list[x].attrdata = System.IntPtr.Zero;
                }
                
            }
            DSH_Malloc.FreeMemory(temp_buff);
            return error;
        }
	}
}
