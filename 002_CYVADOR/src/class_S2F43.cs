/*
 * Converts between in-memory spool settings and the S2F43 request and S2F44 reply, using the HSMS
 * item reader and writer calls. Decoders first call HSMS.D_InitItemGet and then read items
 * strictly in wire order, so each header read must match the structure the encoder wrote. Encoders
 * start a fresh message with HSMS_LIB.setup_DSHMSG and append items in order; on a negative result
 * they free the message buffer and return -1. Each method runs its steps inside a single-pass
 * while(true), so a break from any step lands on the shared error check.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S2F43            //Reset spooling streams and functions
                                        //host --> equipment
    {

        /// <summary>
        /// Buffer size passed to HSMS_LIB.setup_DSHMSG by both encoders in this class.
        /// </summary>
        private static int BUFF_SIZE = 1000;

        /// <summary>
        /// Fills info from an S2F43 body: a list of L,2 pairs, each a U1 stream number followed by
        /// a list of U1 function numbers. Every stream/function pair goes to info.add_spool_SF, so
        /// storage is decided there.
        /// </summary>
        public static int DecodeS2F43(ref DSHMSG smsg, ref TSPOOL_INFO info)
        {
            int rc = 0;
            int m;
            int i = 0;
            int stream = 0, total_stream;
            int funct = 0, total_func;

            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                // Cleared before reading so a reused info object starts empty.
                info.clear();

                m = rc = HSMS.D_GetITEM_L(ref smsg);                  //#of pairs
                if (rc < 0) break;

                total_stream = m;
                info.stre_list = new TSTRE_INFO[m];

                for (i = 0; i < total_stream; i++)
                {
                    rc = HSMS.D_GetITEM_L(ref smsg);                  //1 pair in list: L,2
                    // Each stream entry must be a two-item list; any other count becomes -1 and
                    // the whole decode fails.
                    if (rc != 2)
                    {
                        rc = -1;
                        break;
                    }

                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref stream, 1);  //stream identifier
                    if (rc < 0) break;

                    m = rc = HSMS.D_GetITEM_L(ref smsg);               //# of functions
                    if (rc < 0) break;

                    total_func = m;
                    // A stream with an empty function list adds nothing through add_spool_SF; the
                    // loop moves to the next pair.
                    if (total_func == 0) continue;

                    for(int j=0; j<total_func; j++)
                    {
                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref funct, 1);
                        if (rc < 0) break;
                        rc = info.add_spool_SF(stream, funct);
                        if (rc < 0) break;
                    }

                    if (rc < 0) break;
                }


                break;
            }

            return rc < 0 ? -1 : 0;
        }

        /// <summary>
        /// Builds the S2F44 reply: L,2 holding the RSACK byte and a list of failed streams.
        /// </summary>
        public static int EncodeS2F44(ref DSHMSG smsg, TSPOOL_ERR_INFO rsp_info)
        {
            int rc = 0;

            while (true)
            {
                HSMS_LIB.setup_DSHMSG(ref smsg, 2, 44, 0, BUFF_SIZE);

                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;

                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.rsack, 1);
                if (rc < 0) break;

                // An RSACK of 0 ends the reply with an empty list, so no stream entries are
                // written.
                if (rsp_info.rsack == 0)
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 0);
                    break;
                }

                // The list header needs its item count before any entry is written, so flagged
                // entries are counted first; err_count 3 with flags 1, 0, 2 gives n = 2, and only
                // the first and third entries are written.
                int n = 0;
                for (int k = 0; k < rsp_info.err_count; k++)
                    if (rsp_info.stre_list[k].flag != 0) n++;

                rc = HSMS.D_PutITEM_L(ref smsg, n);

                for (int i=0;i<rsp_info.err_count;i++)
                {
                    if (rsp_info.stre_list[i].flag == 0) continue;

                    // Each failed stream is L,3: U1 stream, B STRACK and a list of U1 function
                    // numbers.
                    rc = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (rc < 0) break;

                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].stream, 1);
                    if (rc < 0) break;

                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.stre_list[i].strack, 1);
                    if (rc < 0) break;

                    rc = HSMS.D_PutITEM_L(ref smsg, rsp_info.stre_list[i].f_count);
                    if (rc < 0) break;

                    for (int f = 0; f < rsp_info.stre_list[i].f_count; f++)
                    {
                        rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].func_list[f], 1);
                        if (rc < 0) break;
                    }

                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Builds the S2F43 request from the first s_count entries of info.stre_list, skipping null
        /// slots.
        /// </summary>
        public static int EncodeS2F43(ref DSHMSG smsg, TSPOOL_INFO info)
        {
            int rc = 0;
            int m = 0;
            int i = 0;

            // Non-null entries are counted first because the outer list header must state how many
            // pairs follow; with s_count 3 and slot 1 null, m is 2.
            for (; i < info.s_count; i++)
               if (info.stre_list != null && info.stre_list[i] != null) m++;
                
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 43, 1, BUFF_SIZE);

            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, m);                  //#of pairs
                if (rc < 0) break;

                for (i = 0; i < info.s_count; i++)
                {
                    // Null slots were left out of m, so they are left out here too, keeping the
                    // header count equal to the pairs written.
                    if (info.stre_list[i] == null) continue;
                    
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);              //1 list data: stream - #of func - funct list
                    if (rc < 0) break;

                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.stre_list[i].stream, 1);
                    if (rc < 0) break;

                    rc = HSMS.D_PutITEM_L(ref smsg, info.stre_list[i].f_count);
                    if (rc < 0) break;

                    for (int f=0;f<info.stre_list[i].f_count; f++)
                    {
                         rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.stre_list[i].func_list[f], 1);
                         if (rc < 0) break;
                        
                    }
                }

                if (rc < 0) break;

                break;
            }

            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// Parses an S2F44 reply into rsp_info in the layout EncodeS2F44 writes: RSACK, then a list
        /// of L,3 stream entries with their function lists.
        /// </summary>
        public static int DecodeS2F44(ref DSHMSG smsg, ref TSPOOL_ERR_INFO rsp_info)
        {
            int rc = 0;

            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                rsp_info.clear();

                rc = HSMS.D_GetITEM_LX(ref smsg, 2);                  //List: RSSFA & list (stream err list)
                if (rc < 0) break;

                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.rsack, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                // The list count both sets err_count and sizes stre_list, so the two agree after a
                // successful read.
                rsp_info.err_count = rc;

                rsp_info.stre_list = new TSTRE_ERR_INFO[rc];

                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rsp_info.stre_list[i] = new TSTRE_ERR_INFO();

                    rc = HSMS.D_GetITEM_LX(ref smsg, 3);                  //List
                    if (rc < 0) break;

                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].stream, 1);
                    if (rc < 0) break;

                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.stre_list[i].strack, 1);
                    if (rc < 0) break;

                    rc = HSMS.D_GetITEM_L(ref smsg);
                    if (rc < 0) break;

                    rsp_info.stre_list[i].f_count = rc;

                    // The function array is sized from the list header before the U1 values are
                    // read into it.
                    rsp_info.stre_list[i].func_list = new int[rc];

                    for (int f = 0; f < rsp_info.stre_list[i].f_count; f++ )
                    {
                        rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.stre_list[i].func_list[f], 1);
                        if (rc < 0) break;
                    }

                    if (rc < 0) break;
                }

                break;
            }

            if (rc < 0)
            {
                // Clearing on failure means the caller does not keep a half-filled rsp_info.
                rsp_info.clear();
                return -1;
            }

            return 0;
        }
    }

}
