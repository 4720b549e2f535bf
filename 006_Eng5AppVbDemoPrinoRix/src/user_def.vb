''' <summary>
''' Collects integer constants for message item format codes and index numbers for object types,
''' control job attributes, E87 carrier actions and carrier attributes. It then repeats the port,
''' carrier, slot map, substrate and job state codes and location strings that sim_const defines,
''' with the same names and values. Because the two copies are separate, a value changed in one
''' class stays unchanged in the other, and code that uses different classes would then disagree.
''' </summary>
Class user_def

    ' header
    Public Const FMT_VID As Integer = 44
    ''' <summary>
    ''' The ID-type fields VID, CEID, SVID, ECID, RPID, ALID and DATAID all use the code 44, so
    ''' giving one of them a different format means editing only that one constant.
    ''' </summary>
    Public Const FMT_CEID As Integer = 44
    Public Const FMT_SVID As Integer = 44
    Public Const FMT_ECID As Integer = 44
    Public Const FMT_RPID As Integer = 44

    Public Const FMT_ALID As Integer = 44
    ''' <summary>
    ''' The alarm code uses 8, separate from ALID's 44, so the two alarm fields can carry different
    ''' formats.
    ''' </summary>
    Public Const FMT_ALCD As Integer = 8
    Public Const FMT_DATAID As Integer = 44

    Public Const FMT_PTN As Integer = 41

    ' S10Fx
    Public Const FMT_TALED As Integer = 9

    ' S6Fx
    Public Const FMT_DATALENGTH As Integer = 44
    Public Const FMT_LENGTH As Integer = 44
    Public Const FMT_LIMITID As Integer = 8
    ''' <summary>
    ''' PPID, PPBODY and TRID share the value 16 with CARID, PRJID and OBJID below, but each is its
    ''' own constant, so they can be changed one at a time.
    ''' </summary>
    Public Const FMT_PPID As Integer = 16
    Public Const FMT_PPBODY As Integer = 16
    Public Const FMT_TRID As Integer = 16

    Public Const FMT_SMPLN As Integer = 42

    Public Const FMT_CARID As Integer = 16
    Public Const FMT_PRJID As Integer = 16
    Public Const FMT_OBJID As Integer = 16

    ''' <summary>
    ''' MAX_OBJ_TYPE is 16, and the named object type indexes use only 0 to 2, which leaves the rest
    ''' of that range unnamed.
    ''' </summary>
    Public Const MAX_OBJ_TYPE As Integer = 16
    Public Const EN_ControlJob As Integer = 0
    Public Const EN_xxx1 As Integer = 1
    Public Const EN_xxx2 As Integer = 2

    ''' <summary>
    ''' Control job attribute indexes 0 to 11 sit under MAX_CJ_ATTRID of 16. They reuse the same
    ''' small integers as the object type and carrier constants, so an index only has meaning within
    ''' its own group.
    ''' </summary>
    Public Const MAX_CJ_ATTRID As Integer = 16
    Public Const EN_ObjID As Integer = 0
    Public Const EN_CarrierInputSpec As Integer = 1
    Public Const EN_CurrentPRJob As Integer = 2
    Public Const EN_DataCollectionPlan As Integer = 3
    Public Const EN_MtrlOutByStatus As Integer = 4
    Public Const EN_MtrlOutSpec As Integer = 5
    Public Const EN_PauseSpec As Integer = 6
    Public Const EN_ProcessingCtrlSpec As Integer = 7
    Public Const EN_ProcessingOrderMgmt As Integer = 8
    Public Const EN_PRJobStatusList As Integer = 9
    Public Const EN_StartMethod As Integer = 10
    Public Const EN_State As Integer = 11


    ' E87
    ' CARRIER_ACTION
    Public Const MAX_CA_ACTION As Integer = 16
    ''' <summary>
    ''' Carrier action indexes 0 to 11 are listed in alphabetical order of action name, within the
    ''' 16 of MAX_CA_ACTION.
    ''' </summary>
    Public Const CA_Bind As Integer = 0
    Public Const CA_CancelBind As Integer = 1
    Public Const CA_CancelCarrier As Integer = 2
    Public Const CA_CancelCarrierAtPort As Integer = 3
    Public Const CA_CancelCarrierNotification As Integer = 4
    Public Const CA_CancelCarrierOut As Integer = 5
    Public Const CA_CarrierIn As Integer = 6
    Public Const CA_CarrierNotification As Integer = 7
    Public Const CA_CarrierOut As Integer = 8
    Public Const CA_CarrierReCreate As Integer = 9
    Public Const CA_CarrierRelease As Integer = 10
    Public Const CA_ProceedWithCarrier As Integer = 11

    ' CARRIER_ATTRID
    Public Const MAX_CA_ATTRID As Integer = 16
    ''' <summary>
    ''' Carrier attribute indexes 0 to 9 fit within the 16 of MAX_CA_ATTRID. CA_ObjId at 0 has the
    ''' same index as EN_ObjID in the control job attribute group.
    ''' </summary>
    Public Const CA_ObjId As Integer = 0
    Public Const CA_Capacity As Integer = 1
    Public Const CA_CarrierAccessingStatus As Integer = 2
    Public Const CA_CarrierIDStatus As Integer = 3
    Public Const CA_ContentMap As Integer = 4
    Public Const CA_LocationID As Integer = 5
    Public Const CA_SlotMap As Integer = 6
    Public Const CA_SlotMapStatus As Integer = 7
    Public Const CA_SubStrateCount As Integer = 8
    Public Const CA_Usage As Integer = 9

    ''' <summary>
    ''' ST_CarIdVerificationOK is 2 here and 2 in sim_const as well, so a comparison against either
    ''' class's constant gives the same result only while the values stay equal.
    ''' </summary>
    Public Const ST_PortTrOutOfService As Integer = 0
    Public Const ST_PortTrTransferBlocked As Integer = 1
    Public Const ST_PortTrReadyToLoad As Integer = 2
    Public Const ST_PortTrReadyToUnload As Integer = 3

    Public Const ST_PortNotAssociated As Integer = 0
    Public Const ST_PortAssociated As Integer = 1

    Public Const ST_CarIdNotRead As Integer = 0
    Public Const ST_CarIdWaitingForHost As Integer = 1
    Public Const ST_CarIdVerificationOK As Integer = 2
    Public Const ST_CarIdVerificationFail As Integer = 3
    Public Const ST_CarIdNotExist As Integer = 4

    Public Const ST_CarProcNotAccess As Integer = 0
    Public Const ST_CarProcInAccess As Integer = 1
    Public Const ST_CarProcComplete As Integer = 2
    Public Const ST_CarProcStopped As Integer = 3
    Public Const ST_CarProcNotExist As Integer = 4

    Public Const ST_SlotMapNotRead As Integer = 0
    Public Const ST_SlotMapWaitingForHost As Integer = 1
    Public Const ST_SlotMapVerificationOK As Integer = 2
    Public Const ST_SlotMapVerificationFail As Integer = 3
    Public Const ST_SlotNotExist As Integer = 4

    Public Const USAGE_Product As String = "PRODUCT"
    Public Const USAGE_NPW As String = "NPW"

    Public Const LOC_PT1_UNDOCK As String = "L11"
    Public Const LOC_PT1_DOCK As String = "L12"
    Public Const LOC_PT2_UNDOCK As String = "L21"
    Public Const LOC_PT2_DOCK As String = "L22"
    Public Const LOC_PT3_UNDOCK As String = "L31"
    Public Const LOC_PT3_DOCK As String = "L32"

    Public Const ST_AtSource As Integer = 0
    Public Const ST_AtWork As Integer = 1
    Public Const ST_AtDestinatin As Integer = 2

    Public Const ST_SUBST_NeedsProcessing As Integer = 0
    Public Const ST_SUBST_InProcess As Integer = 1
    Public Const ST_SUBST_Processed As Integer = 2
    Public Const ST_SUBST_Aborted As Integer = 3
    Public Const ST_SUBST_Stopped As Integer = 4
    Public Const ST_SUBST_Rejected As Integer = 5
    Public Const ST_SUBST_Lost As Integer = 6

    Public Const ST_SUBST_Unoccupied As Integer = 0
    Public Const ST_SUBST_Occupied As Integer = 1

    Public Const SUBST_TYPE_Wafer As Integer = 0
    Public Const SUBST_TYPE_FlatPanel As Integer = 1
    Public Const SUBST_TYPE_CD As Integer = 2
    Public Const SUBST_TYPE_Mask As Integer = 3

    Public Const SUBST_USAGE_Product As Integer = 0
    Public Const SUBST_USAGE_Test As Integer = 1
    Public Const SUBST_USAGE_Filler As Integer = 2

    Public Const ST_SUBST_NotConfirmed As Integer = 0
    Public Const ST_SUBST_WaitingForHost As Integer = 1
    Public Const ST_SUBST_Confirmed As Integer = 2
    Public Const ST_SUBST_ConfirmationFailed As Integer = 3

    Public Const ST_CJ_Queued As Integer = 0
    Public Const ST_CJ_Selected As Integer = 1
    Public Const ST_CJ_WaitingForHost As Integer = 2
    Public Const ST_CJ_Executing As Integer = 3
    Public Const ST_CJ_Paused As Integer = 4
    Public Const ST_CJ_Completed As Integer = 5

    Public Const ST_PRJ_Pooled As Integer = 0
    Public Const ST_PRJ_Settingup As Integer = 1
    Public Const ST_PRJ_WaitingForHost As Integer = 2
    Public Const ST_PRJ_Processing As Integer = 3
    Public Const ST_PRJ_ProcessComplete As Integer = 4
    Public Const ST_PRJ_Reserved As Integer = 5
    Public Const ST_PRJ_Pausing As Integer = 6
    Public Const ST_PRJ_Paused As Integer = 7
    Public Const ST_PRJ_Stopping As Integer = 8
    Public Const ST_PRJ_Aborting As Integer = 9

End Class
