/*
 * Converts between DSHMSG messages and the S3F25 port parameter request and its S3F26 reply.
 * DecodeS3F25 and EncodeS3F25 read and write the same L[3] layout: an action text, a U1 port, and
 * a list of name/value pairs. DecodeS3F26 and EncodeS3F26 share an L[2] layout: a binary ack plus
 * a list of U1 code and ASCII text pairs. Items are read or written in order through the HSMS get
 * or put cursor. BUFF_SIZE serves both as the scratch buffer size and as the message size.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Host to Tool pport1 filter, get pport1 filter and return filter value
    /// </summary>
    public class class_S3F25
    {
        /// <summary>
        /// Used both for the unmanaged scratch buffer that holds one parameter value while decoding
        /// and as the size passed to setup_DSHMSG for every message built here.
        /// </summary>
        private static int BUFF_SIZE = 1024;
        //---------------------------------------------------------------------
        //    Port query data
        //    "port id" --- "U1" -> port id
        //    <L[3]              ;L3
        //      <A ParamAction>  ;parameter action    P - parameter not exist , A - parameter is added, C - parameter is changed
        //      <UB PortID>      ;port ID
        //      <L[n]            ;L0 - querry all, L n - querry for pport
        //        <L[2]          ;L2 
        //          <A ParamName>;parameter name
        //          <? PortParam>;parameter value
        //        > 
        //      >   
        //    >   
        //    HST->TOO ::  ParamName, PortParam
        public static int DecodeS3F25(ref DSHMSG smsg, ref TPORT_INFO info)
        {
            // A passed object is cleared and reused, so no entries from a previous decode remain.
            if (info == null)
                info = new TPORT_INFO();
            else
                info.clear();

            // The scratch buffer is released at the end on every path, because each failure only
            // skips the remaining nested steps instead of returning.
            IntPtr ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9210);
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetITEM_LX(ref smsg, 3);
            if (ret >= 0)
            {
                ret = HSMS.D_GetITEM_A(ref smsg, ref info.action);
                if (ret >= 0)
                {
                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.port, 1);       //U1
                    if (ret >= 0)
                    {
                        // A non-negative result is the number of name/value pairs and is stored as
                        // info.count; zero allocates no list here.
                        ret = HSMS.D_GetITEM_L(ref smsg);
                        if (ret >= 0)
                        {
                            info.count = ret;
                            if (ret > 0)
                            {//list exist
                                info.list = new TPORT_PARA[ret];
                                for (int i = 0; i < (int)info.count; ++i)
                                {
                                    // Each entry is created before its items are read, so a
                                    // failure at pair i leaves entries 0 through i created and
                                    // later ones null.
                                    info.list[i] = new TPORT_PARA();
                                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                                    if (ret < 0)
                                        break;
                                    ret = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].name);
                                    if (ret < 0)
                                        break;
                                    // The value item may be of any type, so its format code is
                                    // taken from smsg.next before reading and kept with the entry
                                    // for re-encoding.
                                    info.list[i].format = smsg.next;
                                    ret = HSMS.D_GetItem(ref smsg, smsg.next, ptr, BUFF_SIZE);
                                    if (ret < 0)
                                        break;
                                    // The returned size is kept; when it is 0, no value is
                                    // converted and value is left as constructed.
                                    info.list[i].size = ret;
                                    if (ret > 0)
                                    {//para value exist
                                        info.list[i].value = class_data_lib.PtrToFormatData(ptr, info.list[i].format, ret, 5549);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            PRILAVEL_Malloc.FreeMemory(ptr);
            // Any negative code from any step collapses to -1; a complete decode returns 0.
            if (ret < 0)
                return -1;          //para ex_error
            else
                return 0;
        }

        /// <summary>
        /// Builds the S3F26 reply: an L[2] holding caack as one binary item and a list of err_count
        /// L[2] entries, each a U1 error code and an ASCII text. With err_count 0, the list is
        /// written as empty and the loop is skipped.
        /// </summary>
        public static int EncodeS3F26(ref DSHMSG smsg, TCACT_ERR_INFO erinfo)
        {
            // The fourth argument is 0 for this reply, while EncodeS3F25 passes 1 for the primary
            // message.
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 26, 0, BUFF_SIZE);
            int ret = HSMS.D_PutITEM_L(ref smsg, 2);
            //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref erinfo.caack, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, erinfo.err_count);
                    if (ret >= 0)
                    {
                        for (int i = 0; i < erinfo.err_count; ++i)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 2);
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);      //U1
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);
                            if (ret < 0)
                                break;
                        }
                    }
                }
            }
            return 0;
        }
        //------------------------------------------------------------
        //   Encode S3F25
        //
        public static int EncodeS3F25(ref DSHMSG smsg, TPORT_INFO info)
        {
            // Writes the layout DecodeS3F25 reads, using each entry's stored format and size, so
            // entries produced by DecodeS3F25 can be sent with their original item types.
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 25, 1, BUFF_SIZE);

            int ret = HSMS.D_PutITEM_L(ref smsg, 3);                                                    //<L[3]
            if (ret >= 0)
            {
                ret = HSMS.D_PutITEM_A(ref smsg, info.action);                                              //<A action
                if (ret >= 0)
                {
                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.port, 1);       //U1
                    ret = HSMS.D_PutITEM_L(ref smsg, info.count);
                    // With count 0, only the empty list header is written.
                    if ((ret >= 0) && (info.count > 0))
                    {
                        for (int i = 0; i < info.count; ++i)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 2);                        //<L[2]item
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);                  //<A pport name
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, info.list[i].format, info.list[i].value, info.list[i].size);
                            if (ret < 0)
                                break;
                        }
                    }
                }
            }
            // On any failure, the message buffer is freed and -1 is returned.
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }

        //-----------------------------------------------------------
        //   Decode pport1 param setting response
        //   Tool -> Host
        //   $VariableName = "erinfo"
        //
        //  <L[3]           
        //   <A ParamAction>      *      ;must be the same as that in S3F25
        //   <UB PortID>          *      ;port ID     must be the same as that in S3F25
        //   <L[n]                *      ;count
        //    <L[2]
        //     <A ParamName>      *      ;pport name  must be the same as that in S3F25
        //     <B ErrCode>             ;error code  1 -> bad prarm name, 2 -> bad parameter value
        //    >                 
        //   >   
        //    TOO->HST ::  Name, Code
        public static int DecodeS3F26(ref DSHMSG smsg, ref TCACT_ERR_INFO erinfo)
        {
            // Reads the layout EncodeS3F26 writes into erinfo after clearing it: a binary ack,
            // then a list of L[2] pairs of U1 code and ASCII text.
            erinfo.clear();
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetITEM_LX(ref smsg, 2);                       //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref erinfo.caack, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret >= 0)
                    {
                        erinfo.err_count = ret;
                        // err_list is allocated only when the list is non-empty; with count 0 the
                        // loop body never runs, so err_list is not touched.
                        if (ret > 0)
                            erinfo.err_list = new TERR_INFO[ret];
                        for (int i = 0; i < erinfo.err_count; ++i)
                        {
                            erinfo.err_list[i] = new TERR_INFO();
                            ret = HSMS.D_GetITEM_LX(ref smsg, 2);                   //<L[2]item
                            if (ret < 0)
                                break;
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);      //U1
                            if (ret < 0)
                                break;
                            ret = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[i].errtext);
                            if (ret < 0)
                                break;
                        }
                    }       //if ((ret >= 0)) {
                }           //if (ret >= 0) {
            }               //if (ret >= 0) {
            return 0;
        }
    }  //class
}
