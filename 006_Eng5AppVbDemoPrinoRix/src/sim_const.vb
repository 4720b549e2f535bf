''' <summary>
''' Defines integer codes for the simulator's operation steps and for the communication, load port,
''' carrier, slot map, substrate, control job and process job states, along with text constants for
''' carrier usage and port locations. get_sim_state_name maps a SOPE_ step code back to its constant
''' name, so any step added here also needs a branch there. Each group numbers its codes from 0
''' upward in steps of one, and the groups reuse the same values, so an integer only has meaning
''' together with the group it came from.
''' </summary>
Class sim_const

    ' dsh_main.sope_state のステータス
    ' a_poll_timer() en SOPE_PROC_END にて markout 処理を行う
    Public Const SOPE_IDLE As Integer = 0
    ''' <summary>
    ''' Step codes rise by one in the order the names describe: load, identification, door opening,
    ''' slot mapping, job readiness, processing, job completion and unload, ending at 19.
    ''' </summary>
    Public Const SOPE_LOAD_START As Integer = 1
    Public Const SOPE_LOAD_END As Integer = 2
    Public Const SOPE_READ_CARID As Integer = 3
    Public Const SOPE_PORT_ASSOCIATED As Integer = 4
    Public Const SOPE_ID_VERIFY_END As Integer = 5
    Public Const SOPE_OPEN_FOUP As Integer = 6
    Public Const SOPE_READ_SLOTMAP As Integer = 7
    Public Const SOPE_SLOTMAP_VERIFY_END As Integer = 8
    Public Const SOPE_PPID_READY As Integer = 9
    Public Const SOPE_PRJ_READY As Integer = 10
    Public Const SOPE_CJ_READY As Integer = 11
    Public Const SOPE_PROC_START As Integer = 12
    Public Const SOPE_PROC_END As Integer = 13
    Public Const SOPE_PRJ_COMPLETE As Integer = 14
    Public Const SOPE_CJ_COMPLETE As Integer = 15
    Public Const SOPE_CJ_DELETE As Integer = 16
    Public Const SOPE_CLOSE_FOUP As Integer = 17
    Public Const SOPE_UNLOAD_START As Integer = 18
    Public Const SOPE_UNLOAD_END As Integer = 19

    ''' <summary>
    ''' Checks st against each SOPE_ code in turn and returns the matching constant name by
    ''' assigning it to the function name. For example, st = 12 yields "SOPE_PROC_START". Any value
    ''' outside 0 to 19, such as -1 or 20, reaches the final branch and gets the question-mark
    ''' placeholder.
    ''' </summary>
    Public Shared Function get_sim_state_name(st As Integer) As String
        If st = SOPE_IDLE Then
            get_sim_state_name = "SOPE_IDLE"
        ElseIf st = SOPE_LOAD_START Then
            get_sim_state_name = "SOPE_LOAD_START"
        ElseIf st = SOPE_LOAD_END Then
            get_sim_state_name = "SOPE_LOAD_END"
        ElseIf st = SOPE_READ_CARID Then
            get_sim_state_name = "SOPE_READ_CARID"
        ElseIf st = SOPE_PORT_ASSOCIATED Then
            get_sim_state_name = "SOPE_PORT_ASSOCIATED"
        ElseIf st = SOPE_ID_VERIFY_END Then
            get_sim_state_name = "SOPE_ID_VERIFY_END"
        ElseIf st = SOPE_OPEN_FOUP Then
            get_sim_state_name = "SOPE_OPEN_FOUP"
        ElseIf st = SOPE_READ_SLOTMAP Then
            get_sim_state_name = "SOPE_READ_SLOTMAP"
        ElseIf st = SOPE_SLOTMAP_VERIFY_END Then
            get_sim_state_name = "SOPE_SLOTMAP_VERIFY_END"
        ElseIf st = SOPE_PPID_READY Then
            get_sim_state_name = "SOPE_PPID_READY"
        ElseIf st = SOPE_PRJ_READY Then
            get_sim_state_name = "SOPE_PRJ_READY"
        ElseIf st = SOPE_CJ_READY Then
            get_sim_state_name = "SOPE_CJ_READY"
        ElseIf st = SOPE_PROC_START Then
            get_sim_state_name = "SOPE_PROC_START"
        ElseIf st = SOPE_PROC_END Then
            get_sim_state_name = "SOPE_PROC_END"
        ElseIf st = SOPE_PRJ_COMPLETE Then
            get_sim_state_name = "SOPE_PRJ_COMPLETE"
        ElseIf st = SOPE_CJ_COMPLETE Then
            get_sim_state_name = "SOPE_CJ_COMPLETE"
        ElseIf st = SOPE_CJ_DELETE Then
            get_sim_state_name = "SOPE_CJ_DELETE"
        ElseIf st = SOPE_CLOSE_FOUP Then
            get_sim_state_name = "SOPE_CLOSE_FOUP"
        ElseIf st = SOPE_UNLOAD_START Then
            get_sim_state_name = "SOPE_UNLOAD_START"
        ElseIf st = SOPE_UNLOAD_END Then
            get_sim_state_name = "SOPE_UNLOAD_END"
        Else
            get_sim_state_name = "SOPE_??????????"
        End If
    End Function

    ''' <summary>
    ''' Communication state codes 0 to 5 share values with SOPE_IDLE through SOPE_ID_VERIFY_END, so
    ''' a 3 here means ST_WAIT_CRA, not SOPE_READ_CARID.
    ''' </summary>
    Public Const ST_COMM_DISABLED As Integer = 0
    Public Const ST_COMM_ENABLED As Integer = 1
    Public Const ST_NOT_COMMUNICATING As Integer = 2
    Public Const ST_WAIT_CRA As Integer = 3
    Public Const ST_WAIT_DELAY As Integer = 4
    Public Const ST_COMMUNICATING As Integer = 5

    ''' <summary>
    ''' Load port transfer states run from 0 to 3; port association is a separate group with two
    ''' values below.
    ''' </summary>
    Public Const ST_PortTrOutOfService As Integer = 0
    Public Const ST_PortTrTransferBlocked As Integer = 1
    Public Const ST_PortTrReadyToLoad As Integer = 2
    Public Const ST_PortTrReadyToUnload As Integer = 3

    Public Const ST_PortNotAssociated As Integer = 0
    Public Const ST_PortAssociated As Integer = 1

    ''' <summary>
    ''' The carrier ID, carrier accessing and slot map groups each begin at 0 for the state before
    ''' anything is handled, and each keeps 4 for a carrier or slot that does not exist.
    ''' </summary>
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

    ''' <summary>
    ''' Carrier usage is held here as text, while substrate usage below uses the integer codes 0 to
    ''' 2, so the two cannot be swapped for each other.
    ''' </summary>
    Public Const USAGE_Product As String = "PRODUCT"
    Public Const USAGE_NPW As String = "NPW"

    ''' <summary>
    ''' Location strings are built from L, the port number, and 1 for undocked or 2 for docked, so
    ''' port 3 docked is "L32" and port 1 undocked is "L11".
    ''' </summary>
    Public Const LOC_PT1_UNDOCK As String = "L11"
    Public Const LOC_PT1_DOCK As String = "L12"
    Public Const LOC_PT2_UNDOCK As String = "L21"
    Public Const LOC_PT2_DOCK As String = "L22"
    Public Const LOC_PT3_UNDOCK As String = "L31"
    Public Const LOC_PT3_DOCK As String = "L32"

    Public Const ST_AtSource As Integer = 0
    Public Const ST_AtWork As Integer = 1
    Public Const ST_AtDestinatin As Integer = 2

    ''' <summary>
    ''' Substrate processing state (0 to 6), slot occupancy (0 or 1), substrate type (0 to 3), usage
    ''' (0 to 2) and ID confirmation (0 to 3) are independent groups whose values overlap.
    ''' </summary>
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

    ''' <summary>
    ''' Control job states stop at 5, while process job states run to 9, so a process job value from
    ''' 6 to 9 has no control job counterpart.
    ''' </summary>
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
