/*
 * Declares integer constants: one FMT_ value per item kind named after it, MAX_ bounds for the E94
 * object, attribute and action lists, and index values for the names inside those lists. The
 * second half repeats sim_const's E87 status values, location strings and tool-specific states
 * with the same names and numbers, so code can read them from either class. Changing a value in
 * one class and not the other makes the two disagree. Every member is a compile-time constant.
 */
using System;

namespace PrinoRix
{
    /// <summary>
    /// Only const members exist here; their values are copied into each caller at compile time, so
    /// changing one means rebuilding the code that uses it.
    /// </summary>
    class user_def
    {
        //
        // VID reporting
        //

        public const Int32 FMT_VID = 44;

        //
        // CEID reporting
        //

        public const Int32 FMT_CEID = 44;

        //
        // SVID get
        //

        public const Int32 FMT_SVID = 44;

        //
        // ECID set
        //

        public const Int32 FMT_ECID = 44;

        //
        // RPID set 
        //

        public const Int32 FMT_RPID = 44;

        //
        // ALID alarm reporting
        //

        public const Int32 FMT_ALID = 44; public const Int32 FMT_ALCD = 8;

        //
        // DataId Manager
        //

        public const Int32 FMT_DATAID = 44;

        //
        // PTN(partnumber) management
        //

        public const Int32 FMT_PTN = 41; public const Int32 FMT_TALED = 9;
        /// <summary>
        /// FMT_DATALENGTH and FMT_LENGTH share 44 with most FMT_ values; FMT_PTN at 41 and
        /// FMT_TALED at 9 differ from them.
        /// </summary>
        public const Int32 FMT_DATALENGTH = 44; public const Int32 FMT_LENGTH = 44;
        /// <summary>
        /// FMT_LIMITID uses 8, the same value as FMT_ALCD.
        /// </summary>
        public const Int32 FMT_LIMITID = 8;

        //
        // PPID management
        //

        public const Int32 FMT_PPID = 16; public const Int32 FMT_PPBODY = 16;

        //
        // TRID
        //

        public const Int32 FMT_TRID = 16;

        //
        // S2F29/33/35/37 - SMPLN
        //

        public const Int32 FMT_SMPLN = 42;

        //
        // E87 - E-Common Definitions
        //

        public const Int32 FMT_CARID = 16;

        //
        // E94 - E-Common Definitions
        //

        public const Int32 FMT_PRJID = 16;

        //
        // E94 OBJID
        //

        public const Int32 FMT_OBJID = 16;
        /// <summary>
        /// Each MAX_ bound is 16 and is larger than the highest index in its list, leaving room for
        /// more entries below the bound.
        /// </summary>
        public const Int32 MAX_OBJ_TYPE = 16;
        //ObjType
        public const Int32 EN_ControlJob = 0; public const Int32 EN_xxx1 = 1; public const Int32 EN_xxx2 = 2;

        //
        // E94 CJ_ID
        //

        public const Int32 MAX_CJ_ATTRID = 16;
        //CJAttributeName
        public const Int32 EN_ObjID = 0; public const Int32 EN_CarrierInputSpec = 1;

        /// <summary>
        /// Control job attribute indices go up by one from EN_ObjID at 0; EN_ObjID and
        /// EN_ControlJob are both 0, so the name tells which list a value belongs to.
        /// </summary>
        public const Int32 EN_CurrentPRJob = 2;

        public const Int32 EN_DataCollectionPlan = 3; public const Int32 EN_MtrlOutByStatus = 4;

        public const Int32 EN_MtrlOutSpec = 5;

        public const Int32 EN_PauseSpec = 6; public const Int32 EN_ProcessingCtrlSpec = 7;

        public const Int32 EN_ProcessingOrderMgmt = 8; public const Int32 EN_PRJobStatusList = 9;

        /// <summary>
        /// EN_State ends the attribute list at 11; a new attribute would take 12 and must stay
        /// under MAX_CJ_ATTRID.
        /// </summary>
        public const Int32 EN_StartMethod = 10; public const Int32 EN_State = 11;

        //
        // E94 CONTROL_ACTION
        //

        public const Int32 MAX_CA_ACTION = 16;
        //CJAction
        public const Int32 CA_Bind = 0; public const Int32 CA_CancelBind = 1;
        /// <summary>
        /// The action list here and the attribute list under MAX_CA_ATTRID both use the CA_ prefix
        /// and both start at 0, so CA_Bind and CA_ObjId share the value 0.
        /// </summary>
        public const Int32 CA_CancelCarrier = 2; public const Int32 CA_CancelCarrierAtPort = 3;
        public const Int32 CA_CancelCarrierNotification = 4; public const Int32 CA_CancelCarrierOut = 5;
        public const Int32 CA_CarrierIn = 6; public const Int32 CA_CarrierNotification = 7;
        public const Int32 CA_CarrierOut = 8; public const Int32 CA_CarrierReCreate = 9;
        /// <summary>
        /// CA_ProceedWithCarrier ends the action list at 11.
        /// </summary>
        public const Int32 CA_CarrierRelease = 10; public const Int32 CA_ProceedWithCarrier = 11;

        //
        // E94 CARRIER_ACTION_ATTR_ID
        //

        public const Int32 MAX_CA_ATTRID = 16;
        //CarrierAction
        public const Int32 CA_ObjId = 0; public const Int32 CA_Capacity = 1;
        public const Int32 CA_CarrierAccessingStatus = 2; public const Int32 CA_CarrierIDStatus = 3;
        public const Int32 CA_ContentMap = 4; public const Int32 CA_LocationID = 5;
        public const Int32 CA_SlotMap = 6; public const Int32 CA_SlotMapStatus = 7;
        /// <summary>
        /// CA_Usage ends the attribute list at 9.
        /// </summary>
        public const Int32 CA_SubStrateCount = 8; public const Int32 CA_Usage = 9;

        //
        // E87 (SEMI-Standard Value )
        //

        //PortTransferState
        public const Int32 ST_PortTrOutOfService = 0;
        /// <summary>
        /// From here on, each name repeats the value sim_const gives it, so either class name
        /// yields the same number.
        /// </summary>
        public const Int32 ST_PortTrTransferBlocked = 1;
        public const Int32 ST_PortTrReadyToLoad = 2;
        public const Int32 ST_PortTrReadyToUnload = 3;
        //PortAssociationState
        public const Int32 ST_PortNotAssociated = 0;
        public const Int32 ST_PortAssociated = 1;
        //CarrierIDStatus
        public const Int32 ST_CarIdNotRead = 0;
        public const Int32 ST_CarIdWaitingForHost = 1;
        public const Int32 ST_CarIdVerificationOK = 2;
        public const Int32 ST_CarIdVerificationFail = 3;
        public const Int32 ST_CarIdNotExist = 4;
        //CarrierAccessingStatus
        public const Int32 ST_CarProcNotAccess = 0; public const Int32 ST_CarProcInAccess = 1;
        public const Int32 ST_CarProcComplete = 2; public const Int32 ST_CarProcStopped = 3;
        public const Int32 ST_CarProcNotExist = 4;
        //SlotMapStatus
        public const Int32 ST_SlotMapNotRead = 0;
        public const Int32 ST_SlotMapWaitingForHost = 1;
        public const Int32 ST_SlotMapVerificationOK = 2;
        public const Int32 ST_SlotMapVerificationFail = 3;
        public const Int32 ST_SlotNotExist = 4;

        //
        // Tool Specific
        //

        public const string USAGE_Product = "PRODUCT"; public const string USAGE_NPW = "NPW";

        /// <summary>
        /// Same location strings as sim_const: port number, then 1 for undock or 2 for dock.
        /// </summary>
        public const string LOC_PT1_UNDOCK = "L11"; public const string LOC_PT1_DOCK = "L12";
        public const string LOC_PT2_UNDOCK = "L21"; public const string LOC_PT2_DOCK = "L22";
        public const string LOC_PT3_UNDOCK = "L31"; public const string LOC_PT3_DOCK = "L32";

        //
        // Tool specific
        //

        // Tool define variable s
        public const Int32 ST_AtSource = 0; public const Int32 ST_AtWork = 1;
        /// <summary>
        /// Groups are packed two per line here, so one line can hold the end of one group and the
        /// start of the next, as ST_AtDestinatin (2) and ST_SUBST_NeedsProcessing (0) do.
        /// </summary>
        public const Int32 ST_AtDestinatin = 2; public const Int32 ST_SUBST_NeedsProcessing = 0;
        public const Int32 ST_SUBST_InProcess = 1; public const Int32 ST_SUBST_Processed = 2;
        public const Int32 ST_SUBST_Aborted = 3; public const Int32 ST_SUBST_Stopped = 4;
        public const Int32 ST_SUBST_Rejected = 5; public const Int32 ST_SUBST_Lost = 6;
        public const Int32 ST_SUBST_Unoccupied = 0; public const Int32 ST_SUBST_Occupied = 1;
        public const Int32 SUBST_TYPE_Wafer = 0; public const Int32 SUBST_TYPE_FlatPanel = 1;
        public const Int32 SUBST_TYPE_CD = 2; public const Int32 SUBST_TYPE_Mask = 3;
        public const Int32 SUBST_USAGE_Product = 0; public const Int32 SUBST_USAGE_Test = 1;
        public const Int32 SUBST_USAGE_Filler = 2; public const Int32 ST_SUBST_NotConfirmed = 0;
        public const Int32 ST_SUBST_WaitingForHost = 1; public const Int32 ST_SUBST_Confirmed = 2;
        public const Int32 ST_SUBST_ConfirmationFailed = 3; public const Int32 ST_CJ_Queued = 0;
        public const Int32 ST_CJ_Selected = 1; public const Int32 ST_CJ_WaitingForHost = 2;
        public const Int32 ST_CJ_Executing = 3; public const Int32 ST_CJ_Paused = 4;
        public const Int32 ST_CJ_Completed = 5;

        // Tool define Process Job State
        public const Int32 ST_PRJ_Pooled = 0; public const Int32 ST_PRJ_Settingup = 1;
        /// <summary>
        /// Process job states continue 2 to 9 after ST_PRJ_Pooled (0) and ST_PRJ_Settingup (1).
        /// </summary>
        public const Int32 ST_PRJ_WaitingForHost = 2; public const Int32 ST_PRJ_Processing = 3;
        public const Int32 ST_PRJ_ProcessComplete = 4; public const Int32 ST_PRJ_Reserved = 5;
        public const Int32 ST_PRJ_Pausing = 6; public const Int32 ST_PRJ_Paused = 7;
        public const Int32 ST_PRJ_Stopping = 8; public const Int32 ST_PRJ_Aborting = 9;
    }
}
