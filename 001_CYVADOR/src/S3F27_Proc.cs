namespace CYVADOR
{
    /// <summary>
    /// Host to Tool pport1 enable settings
    //    $VariableName = "info"
    //    <L[2]              ;L2 
    //        <UB PortID>    ;port ID
    //        <L[n]
    //          <B ParamMode> ;pport1 enable mode
    //        >     
    //    >   
    //    HST -> TOO ::  ParamMode
    //        
    /// </summary>
    public class S3F27_Proc
    {
        public static int S3F27_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = 0;
            DSHMSG send_msg = new DSHMSG();
            int ret = 0;
            TACCESS_INFO info = new TACCESS_INFO();
            TACCESS_ERR_INFO erinfo = new TACCESS_ERR_INFO();
            ret = class_S3F27.DecodeS3F27(ref smsg, ref info);
            if (ret < 0)
            {
                error = 1;
                erinfo.caack = error;
            }
            class_S3F27.EncodeS3F28(ref send_msg, erinfo);
            ret = EngAPI.SendResponse(ref send_msg, (uint)trid);
            info.clear();
            erinfo.clear();
            return ret;
        }//end function
    }//end S3F27_Proc
}
