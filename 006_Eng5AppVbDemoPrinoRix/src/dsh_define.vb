' Names the VB demo's files use and nothing defines: written from their callers.

' get_send_mode() の値 (cbBlock: 0 = callback, 1 = wait)
Enum COMMON_SEND_MODE
    SEND = 0
    SEND_WAIT = 1
End Enum

Namespace Global.CYVADOR

    ' TCACT_ATTR.attr_index (class_S3F17.DecodeS3F17)
    Public Class TCACT_INFO_DEFINE
        Public Const TCACT_OBJTYPE As Integer = 0
        Public Const TCACT_OBJID As Integer = 1
        Public Const TCACT_CAPACITY As Integer = 2
        Public Const TCACT_CAR_ACCESS_STATUS As Integer = 3
        Public Const TCACT_ID_STATUS As Integer = 4
        Public Const TCACT_CONTENT_MAP As Integer = 5
        Public Const TCACT_LOCATION As Integer = 6
        Public Const TCACT_SLOT_MAP As Integer = 7
        Public Const TCACT_SLOTMAP_STATUS As Integer = 8
        Public Const TCACT_SUBST_COUNT As Integer = 9
        Public Const TCACT_USAGE As Integer = 10
    End Class

    ' TOBJ_ATTR_INFO.attr_index of a control job (formCJ sets them in this order)
    Public Class TCJ_INFO_DEFINE
        Public Const IX_CJID As Integer = 0
        Public Const IX_CAR_IN_SPEC_LIST As Integer = 1
        Public Const IX_CURR_PRJOB_LIST As Integer = 2
        Public Const IX_DC_PLAN As Integer = 3
        Public Const IX_MTRL_OUT_STATE_LIST As Integer = 4
        Public Const IX_MTRL_OUT_SPEC_LIST As Integer = 5
        Public Const IX_PAUSE_EVENTS As Integer = 6
        Public Const IX_CTRL_SPEC_LIST As Integer = 7
        Public Const IX_PRCS_ORDER_MGMT As Integer = 8
        Public Const IX_PRJOB_STATE As Integer = 9
        Public Const IX_START_METHOD As Integer = 10
    End Class

    ' engine call result
    Public Class DSHEI
        Public Const SUCCESS As Integer = 0
    End Class

    ' acka: 0 = rejected
    Public Class DSHTF
        Public Const FALSE_VAL As Integer = 0
    End Class

    ' TDATA_ITEM.link_case: CASE_n is link_case n - 1
    Public Class DshProcessDataLinkCase
        Public Const CASE_2 As Integer = 1
        Public Const CASE_3 As Integer = 2
    End Class

    Public Class DSHCONST
        ' SV of the current process job (s16f11_proc sets it with the job's prjid)
        Public Const SVID_CURR_RECIPE_PRJID As UInteger = 8227
        ' port ids start after this (ports 1, 2)
        Public Const DSHID_PORTG_TOP As Integer = 0
    End Class

End Namespace
