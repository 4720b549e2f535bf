using System.Windows.Forms;

namespace CYVADOR
{
    /// <summary>
    /// Host to Tool pport1 filter, get pport1 filter and return filter value
    /// </summary>
    public class class_S3F27
    {
        private static int BUFF_SIZE = 1024;
        //---------------------------------------------------------------------
        //    Host to Tool pport1 enable settings
        //    $VariableName = "info"
        //    <L[2]              ;L2 
        //        <UB PortID>    ;port ID
        //        <L[n]
        //          <B PPortMode> ;pport1 enable mode
        //        >     
        //    >   
        //    HST -> TOO ::  PPortMode
        //        
        public static int DecodeS3F27(ref DSHMSG smsg, ref TACCESS_INFO info)
        {
            int ret = 0;
            if (info == null)
                info = new TACCESS_INFO();
            else
                info.clear();
            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);                                       //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.mode, 1);       //U1
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret >= 0)
                {
                    info.count = ret;
                    if (ret > 0)
                    {//list exist
                        info.list = new int[ret];
                        for (int i = 0; i < (int)info.count; ++i)
                        {
                            int format = smsg.next;
                            ret = HSMS.D_GetItem(ref smsg, format, ref info.list[i], 1);
                            if (ret < 0)
                                break;
                        }
                    }   //if (ret > 0) {            
                    return (ret < 0) ? -1 : 0;
                }       //if (ret >= 0) {
            }           //if ((ret >= 0)) {
            if (ret < 0)
                return -1;
            else
                return 0;

        }
        //------------------------------------------------------------------
        //    Encode Tool to Host pport1 filter setting response
        //   <L[2]           
        //    <B ACKC7>           ;S3F25 acknowlede code
        //    <L[m]
        //     <L[3]
        //      <UB PortID>       ;port ID index where S3F25 failed
        //      <B ErrCode>       ;error code  1 -> cannot perform now, 2 - filter value out of range
        //      <A ErrText>       ;error description
        //     >                  ;multi error
        //   >   
        //    TOO->HST::: ACKC7, Port, Code
        public static int EncodeS3F28(ref DSHMSG smsg, TACCESS_ERR_INFO rsp_info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 28, 0, BUFF_SIZE);
            int ret = HSMS.D_PutITEM_L(ref smsg, 2);
            //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref rsp_info.caack, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);
                    if (ret >= 0)
                    {
                        for (int i = 0; i < rsp_info.err_count; ++i)
                        {
                            ret = HSMS.D_PutITEM_L(ref smsg, 3);
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_PTN), ref rsp_info.err_list[i].port, 1);
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.err_list[i].errcode, 1);        //U1
                            if (ret < 0)
                                break;
                            ret = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);
                            if (ret < 0)
                                break;
                        }
                    }
                }
            }
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            else
                return 0;
        }

        //-------------------------------------------------------------------
        //   Host to Tool pport1 filter
        //   $VariableName = "smsg"
        //   <L[2]              ;L2 
        //     <UB PortID>       ;port ID
        //     <L[n]  ;L0 - querry all, L n - querry for pport1
        //       <B PPortMode>   ;pport1 filter mode
        //     >     
        //   >   
        //    HST->TOO ::  PPortMode
        //
        public static int EncodeS3F27(ref DSHMSG smsg, TACCESS_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 3, 27, 1, BUFF_SIZE);
            int ret = HSMS.D_PutITEM_L(ref smsg, 2);                                                //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.mode, 1);       //U1
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, info.count);
                    if (ret >= 0)
                    {
                        for (int i = 0; i < info.count; ++i)
                        {
                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.list[i], 1);      //U1
                            if (ret < 0)
                                break;
                        }
                    }
                }
            }
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            else
                return 0;
        }  //end function


        //------------------------------------------------------------
        //   Parse S3F28   
        //   $VariableName = "erinfo"
        //
        //    <L[2]           
        //      <B ACKC7>          ;S3F27 acknowlede code
        //      <L[m]
        //       <L[3]
        //         <UB PortID>     ;port ID    where S3F27 failed
        //         <B ErrCode>     ;error code  1 -> cannot perform now, 2 - filter value out of range 
        //         <A ErrText>   
        //       >                  ;multi error
        //     >   
        //   >
        //    TOO->HST ::  ACKC7, Port, Code
        public static int DecodeS3F28(ref DSHMSG smsg, ref TACCESS_ERR_INFO erinfo)
        {
            erinfo.clear();
            HSMS.D_InitItemGet(ref smsg);
            int ret = HSMS.D_GetITEM_LX(ref smsg, 2);
            //<L[2]
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref erinfo.caack, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_GetITEM_L(ref smsg);
                    if (ret >= 0)
                    {
                        erinfo.err_count = ret;
                        if (ret > 0)
                            erinfo.err_list = new TACCESS_ERR_PORT[ret];
                        for (int i = 0; i < erinfo.err_count; ++i)
                        {
                            erinfo.err_list[i] = new TACCESS_ERR_PORT();
                            ret = HSMS.D_GetITEM_LX(ref smsg, 3);
                            if (ret < 0)
                                break;
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].port, 1);       //U1
                            if (ret < 0)
                                break;
                            ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);    //U1
                            if (ret < 0)
                                break;
                            ret = HSMS.D_GetITEM_A(ref smsg, ref erinfo.err_list[i].errtext);
                            if (ret < 0)
                                break;
                        }
                    }       //if (ret >= 0) Then
                }           //If (ret >= 0) Then
            }               //If (ret >= 0) Then
            if (ret < 0)
            {
                erinfo.clear();
                return -1;
            }
            else
                return 0;

        }
    }      //class
}
