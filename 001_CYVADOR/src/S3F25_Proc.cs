namespace CYVADOR
{
    /// <summary>
    /// Host to Tool pport1 filter, get pport1 filter and return filter value
    /// </summary>
    public class S3F25_Proc
    {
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
        public static int S3F25_r_proc(ref DSHMSG smsg, int trid)
        {
            int error = 0;
            DSHMSG send_msg = new DSHMSG();
            int ret = 0;

            TPORT_INFO info = new TPORT_INFO();
            TCACT_ERR_INFO eri = new TCACT_ERR_INFO();
            ret = class_S3F25.DecodeS3F25(ref smsg, ref info);
            if (ret < 0)
            {
                error = 1;
                eri.caack = error;
            }
            //--- create response message ---
            class_S3F25.EncodeS3F26(ref send_msg, eri);
            ret = EngAPI.SendResponse(ref send_msg, (uint)trid);
            info.Dispose();
            eri.Dispose();
            return ret;
        }//end function
    }//end S3F25_Proc
}
