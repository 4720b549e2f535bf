/*
 * Holds integer codes for control-job and substrate objects, their attributes and control-job
 * commands, plus a name table that converts between an attribute code and its name. get_attr_name
 * reads attr_name_list by position and get_attr_index scans it by name, so position i must hold
 * the name for code i, from EN_ObjID (0) to EN_State (11). Each code has the same value as the
 * like-named constant in class_const.
 */
namespace CYVADOR
{
public class OBJECT_CONST
{
    /// <summary>
    /// Object kinds start at 0, and so do the attribute codes below, so a bare value is only
    /// meaningful alongside the group it came from.
    /// </summary>
    public const int EN_ControlJob  = 0;
    public const int EN_Substrate   = 1;
    public const int EN_xxx2    = 2;

    public const int EN_ObjID             = 0;
    public const int EN_CarrierInputSpec  = 1;
    public const int EN_CurrentPRJob      = 2;
    public const int EN_DataCollectionPlan = 3;
    

    public const int EN_MtrlOutByStatus    = 4;
    public const int EN_MtrlOutSpec        = 5;
    public const int EN_PauseEvent         = 6;
    public const int EN_ProcessingCtrlSpec = 7;
    public const int EN_ProcessingOrderMgmt= 8;
    public const int EN_PRJobStatusList    = 9;
    public const int EN_StartMethod        =10;
    public const int EN_State              =11;
 
    static string[] attr_name_list = {
        "ObjID",
        "CarrierInputSpec",
        "CurrentPRJob",
        "DataCollectionPlan",
        "MtrlOutByStatus",
        "MtrlOutSpec",
        "PauseEvent",
        "ProcessingCtrlSpec",
        "ProcessOrderMgmt",
        "PRJobStatusList",
        "StartMethod",
        "State",
        "" };

    public static string get_attr_name(int index)
    {
        // Only 0 to 11 pass, which keeps the terminator entry at 12 out of reach: get_attr_name(3)
        // gives "DataCollectionPlan", while 12 or -1 gives "????".
        if( ( index < 0 )||( index > EN_State ) )
            return "????";
        return attr_name_list[index];
    }

    /// <summary>
    /// Case-sensitive linear scan that returns the first matching position, or -1 for an absent or
    /// null name; position 8 holds "ProcessOrderMgmt", so only that exact text maps to 8.
    /// </summary>
    public static int get_attr_index(string attr_name)
    {
        // "" must be the last item as terminator
        for( int i = 0; attr_name_list[i] != ""; i++ )
        {
            if( attr_name == attr_name_list[i] )
                return i;
        }
        return ( -1 );
    }



    /// <summary>
    /// Command codes start at 1, so 0 is not a command.
    /// </summary>
    public const int CJ_Start   = 1;
    public const int CJ_Pause   = 2;
    public const int CJ_Resume  = 3;
    public const int CJ_Cancel  = 4;
    public const int CJ_Deselect= 5;
    public const int CJ_Stop    = 6;
    public const int CJ_Abort = 7;
    public const int CJ_CJHOQ = 8;

    /// <summary>
    /// Substrate attribute codes run from 16 to 29 without a gap.
    /// </summary>
    public const int SO_ObjID         = 16;
    public const int SO_AcquiredID    = 17;
    public const int SO_BatchLocID    = 18;
    public const int SO_LotID         = 19;
    public const int SO_MaterialStatus= 20;
    public const int SO_SubstDestination = 21;
    public const int SO_SubstHistory  = 22;
    public const int SO_SubstIDStatus = 23;
    public const int SO_SubstLocID    = 24;
    public const int SO_SubstProcState = 25;
    public const int SO_SubstSource   = 26;
    public const int SO_SubstState    = 27;
    public const int SO_SubstType     = 28;
    public const int SO_SubstUsage    = 29;
}
}
