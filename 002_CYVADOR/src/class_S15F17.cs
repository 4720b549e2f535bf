/*
 * Encodes and decodes the S15F17 recipe request, which holds an rcpid and a one-byte section code,
 * and its S15F18 reply. The reply is a two-element list. The first element is a data part whose
 * length, q_count from 1 to 3, decides which parts follow; the second is rmack plus an error list.
 * A section record is a name plus a list of attribute id/value pairs. Such records are written by
 * EncodeTRCP_SECNM and read by Decoder_TRCP_SECNM, the helpers the S15F18 routines call. Each
 * routine runs a single-pass while(true) loop, so any failing HSMS call breaks to one exit that
 * returns -1.
 */
using System;
using System.Windows.Forms;
using CyvaDor;
using HSMS_DATA_FORMAT;


namespace CYVADOR
{
    // ----------------------------------------------------------------------------
    // "S15F17" recipe data send
    // ----------------------------------------------------------------------------
    public class class_S15F17
    {
        /// <summary>
        /// The buffer size passed to setup_DSHMSG for both S15F17 and S15F18 messages.
        /// </summary>
        static int BUFF_SIZE = 8192;

        public static int DecodeS15F17(ref DSHMSG smsg, ref string rcpid, ref int sect)
        {
            int err = 0;
            byte seccode = 0;

            HSMS.D_InitItemGet(ref smsg);

            while(true)
            {
                if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                    break;
                if((err = HSMS.D_GetITEM_A(ref smsg, ref rcpid)) < 0)
                    break;
                // The section code is read as one byte and widened into sect. Its range is not
                // checked here, so S15F17_r_proc clamps it afterwards.
                err = HSMS.D_GetItem_B(ref smsg, MSGFMT.Binary, ref seccode, 1);

                sect = seccode;
                break;
            }

            if (err < 0) return -1;

            return 0;
        }

        /// <summary>
        /// The q_count levels nest. Level 1 writes the general section record, level 2 also writes
        /// rcpbody as text, and level 3 adds a list of m_count section records. For example,
        /// q_count 2 gives L2{ L2{ section, body }, L2{ rmack, errors } }.
        /// </summary>
        public static int EncodeS15F18(ref DSHMSG smsg, TRCP_S15F18_INFO info)
        {
            int err;
            while(true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 15, 18, 0, BUFF_SIZE);

                //DataPram
                if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                    break;
                if ((err = HSMS.D_PutITEM_L(ref smsg, info.q_count)) < 0)
                    break;

                // RCPpram
                if (info.q_count >= 1 && info.q_count <= 3)
                {
                    // RCPparmData
                    if ((err = EncodeTRCP_SECNM(ref smsg, info.g_secnm)) < 0)
                        break;
                }

                if (info.q_count >= 2 )
                {
                    if ((err = HSMS.D_PutITEM_A(ref smsg, info.rcpbody)) < 0)
                        break;
                }
                
                // At level 3, an m_count of 0 writes an empty list and no records.
                if( info.q_count == 3)
                {
                    err = HSMS.D_PutITEM_L(ref smsg, info.m_count);
                    if (info.m_count > 0)
                    {
                        for (int i = 0; i < info.m_count; i++)
                        {
                            if ((err = EncodeTRCP_SECNM(ref smsg, info.m_secnm[i])) < 0)
                                break;
                        }
                        if (err < 0)
                            break;
                    }
                }

                // Rmackerror
                if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                    break;
                // rmack and each errcode are written as one-element U1 items.
                if ((err = HSMS.D_PutItem(ref smsg, MSGFMT.UnsignedInteger1, ref info.rmack, 1)) < 0)
                    break;

                // Errcode
                err = HSMS.D_PutITEM_L(ref smsg, info.err_count);

                // A break inside this loop leaves only the loop. The break after it then ends the
                // outer loop, and err still carries the failure to the -1 return.
                for (int i = 0; i < info.err_count; i++)
                {
                    if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                        break;
                    if ((err = HSMS.D_PutItem(ref smsg, MSGFMT.UnsignedInteger1, ref info.err_list[i].errcode, 1)) < 0)
                        break;
                    if ((err = HSMS.D_PutITEM_A(ref smsg, info.err_list[i].errtext)) < 0)
                        break;
                }

                break;
            }

            if (err < 0) return -1;

            return 0;
        }

         /// <summary>
         /// Writes one section record as L2{ name, L&lt;attr_count&gt;{ L2{ attrid, value } ... }
         /// }. Each value is put with its stored format, its data pointer and its element count
         /// asize.
         /// </summary>
         public static int EncodeTRCP_SECNM(ref DSHMSG smsg, TRCP_SECNM m_info)
         {
             int err = 0;
             while (true)
             {
                 if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                     break;
                 // modify 2010.10.12 null 검사를 위해
                 if (m_info != null)
                 {
                     if ((err = HSMS.D_PutITEM_A(ref smsg, m_info.rcpsecnm)) < 0)
                         break;

                     if ((err = HSMS.D_PutITEM_L(ref smsg, m_info.attr_count)) < 0)
                         break;

                     for (int i = 0; i < m_info.attr_count; i++)
                     {
                         if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                             break;
                         if ((err = HSMS.D_PutITEM_A(ref smsg, m_info.attr_list[i].attrid)) < 0)
                             break;
                         if ((err = HSMS.D_PutItem(ref smsg, m_info.attr_list[i].format, m_info.attr_list[i].attrdata, m_info.attr_list[i].asize)) < 0)
                             break;
                     }

                 }
                 else
                 {
                     // A null record is still written, as an empty name and an empty attribute
                     // list, so the enclosing list keeps the item count it announced.
                     err = HSMS.D_PutITEM_A(ref smsg, "");

                     err = HSMS.D_PutITEM_L(ref smsg, 0);
                 }
                 break;
             }

             if (err < 0) return -1;
             return 0;
         }



        public static int EncodeS15F17(ref DSHMSG smsg, TRCP_RETRIEVE_INFO info)
        {
            int err = 0;
            // seccode is narrowed to a byte, so only its low 8 bits are sent; for example, 258
            // goes out as 2.
            byte seccode = (byte)info.seccode;
            
            HSMS_LIB.setup_DSHMSG(ref smsg, 15, 17, 1, BUFF_SIZE); 
            
            while (true)
            {
                if ((err = HSMS.D_PutITEM_L(ref smsg, 2)) < 0)
                    break;
                if ((err = HSMS.D_PutITEM_A(ref smsg, info.rcpid)) < 0)
                    break;
                if ((err = HSMS.D_PutItem_B(ref smsg, MSGFMT.Binary, ref seccode, 1)) < 0)
                    break;
 
                break;  
            }

            if (err < 0) return -1;
            return 0;
        }


        #region DecodeS15F18
        public static int DecodeS15F18(ref DSHMSG smsg, ref TRCP_S15F18_INFO info)
        {
            int err;
            int r_count = 0;
            int m_count = 0;


            while (true)
            {
                HSMS.D_InitItemGet(ref smsg);
                if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                    break;

                // DataPram
                r_count = err = HSMS.D_GetITEM_L(ref smsg);
                if (err < 0)
                    break;
                info.q_count = err;

                // The data list length becomes q_count. Only 1, 2 or 3 are accepted, matching the
                // levels EncodeS15F18 writes; any other length fails with -1.
                if (err < 1 || err > 3)
                {
                    err = -1;
                    break;
                }

                if (info.q_count > 0)
                {
                    // r_count is set to 1 here, since exactly one general section record comes
                    // before the optional body.
                    info.r_count = m_count = 1;
                    info.g_secnm = new TRCP_SECNM();
                    if ((err = Decoder_TRCP_SECNM(ref smsg, ref info.g_secnm)) < 0)
                        break;
                }

                if(info.q_count >= 2)
                {
                    if ((err = HSMS.D_GetITEM_A(ref smsg, ref info.rcpbody)) < 0)
                        break;
                }
                
                if( info.q_count == 3)
                {
                    if((err = HSMS.D_GetITEM_L(ref smsg)) < 0)
                        break;
                    info.m_count = m_count = err;

                    // The array is allocated for the announced count before any record is read. A
                    // failure partway through leaves the later slots null.
                    info.m_secnm = new TRCP_SECNM[m_count];

                    for (int i = 0; i < m_count; i++)
                    {
                        info.m_secnm[i] = new TRCP_SECNM();
                        if ((err = Decoder_TRCP_SECNM(ref smsg, ref info.m_secnm[i])) < 0)
                            break;
                    }
                    if (err < 0)
                        break;
                }

                if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                    break;
                if ((err = HSMS.D_GetItem(ref smsg, MSGFMT.UnsignedInteger1, ref info.rmack, 1)) < 0)
                    break;

                // Errcode
                if ((err = HSMS.D_GetITEM_L(ref smsg)) < 0)
                    break;
                info.err_count = err;
                if (err > 0)
                {
                    // Each entry is an L2{ U1 errcode, text } pair, read into a fresh TERR_INFO.
                    info.err_list = new TERR_INFO[err];
                    for (int i = 0; i < info.err_count; i++)
                    {
                        info.err_list[i] = new TERR_INFO();
                        err = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if ((err = HSMS.D_GetItem(ref smsg, MSGFMT.UnsignedInteger1, ref info.err_list[i].errcode, 1)) < 0)
                            break;
                        if ((err = HSMS.D_GetITEM_A(ref smsg, ref info.err_list[i].errtext)) < 0)
                            break;
                    }

                }

                break;
            }

            if (err < 0)
            {
                // On any failure the received message is freed before -1 is returned, so the
                // caller must not read smsg afterwards.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Reads one section record written by EncodeTRCP_SECNM. Each attribute value is first read
        /// into a scratch buffer sized by buff_size. It is then copied by
        /// class_data_lib.PtrToFormatData into memory stored in attrdata. The scratch buffer is
        /// freed on every path out of the method.
        /// </summary>
        public static int Decoder_TRCP_SECNM(ref DSHMSG smsg, ref TRCP_SECNM m_info)
        {
            int err;
            int rsize;
            IntPtr buf = DSH_Malloc.AllocMem(buff_size, 9120);

            int attr_count = 0;
            int ok_count = 0;

            int ret_ok = 0;

            while (true)
            {
                if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                    break;
                if ((err = HSMS.D_GetITEM_A(ref smsg, ref m_info.rcpsecnm)) < 0)
                    break;
                if ((err = HSMS.D_GetITEM_L(ref smsg)) < 0)
                    break;
                m_info.attr_count = attr_count = err;
                // A record with no attributes returns 0 without assigning attr_list.
                if (err == 0) // attr 0
                    break;
                m_info.attr_list = new TRCP_ATTR[attr_count];


                for (int i = 0; i < m_info.attr_count; i++)
                {
                    if ((err = HSMS.D_GetITEM_LX(ref smsg, 2)) < 0)
                        break;

                    m_info.attr_list[i] = new TRCP_ATTR();


                    if ((err = HSMS.D_GetITEM_A(ref smsg, ref m_info.attr_list[i].attrid)) < 0)
                        break;

                    // smsg.next is taken as the format of the coming item and kept in format, so
                    // EncodeTRCP_SECNM can later write the value back in the same format.
                    rsize = m_info.attr_list[i].format = smsg.next;


                    if ((err = HSMS.D_GetItem(ref smsg, rsize, buf, buff_size)) < 0)
                        break;

                    // D_GetItem returns the element count; for example, two U4 values give asize 2.
                    m_info.attr_list[i].asize = err;
                    m_info.attr_list[i].attrdata = class_data_lib.PtrToFormatData(buf, rsize, m_info.attr_list[i].asize, 5505);

                    // ok_count counts the attributes whose data was copied, so the cleanup below
                    // frees exactly those.
                    ok_count++;
                }

                break;
            }
            if (err < 0)
            {
                ret_ok = -1;

                // On failure, every copied value is freed and its pointer set to zero, so no
                // attrdata from this call outlives the -1 return.
                for (int i = 0;i < ok_count; i++)
                {
                    DSH_Malloc.FreeMemory(m_info.attr_list[i].attrdata);
                    m_info.attr_list[i].attrdata = IntPtr.Zero;
                }
            }
            DSH_Malloc.FreeMemory(buf);
            return ret_ok;
        }

        /// <summary>
        /// Scratch buffer size used by Decoder_TRCP_SECNM. It is declared after its use, which C#
        /// allows for static fields.
        /// </summary>
        static int buff_size = 256;
        #endregion

       
    }
}
