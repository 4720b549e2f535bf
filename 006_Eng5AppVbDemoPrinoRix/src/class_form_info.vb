''' <summary>
''' Keeps one Form reference per window kind, indexed by the FX_ constants, in a shared table of
''' FX_MAX = 28 slots. set_form_info stores a form and reset_form_info clears a slot; both ignore an
''' index below 0 or at least FX_MAX. Storing into a filled slot replaces the old reference without
''' closing that form. close_all_form closes every registered form and empties its slot.
''' </summary>
Class class_form_info
    Public Const FX_EC As Integer = 0
    Public Const FX_SV As Integer = 1
    Public Const FX_DV As Integer = 2
    Public Const FX_V As Integer = 3
    Public Const FX_TRACE As Integer = 4
    Public Const FX_LIMIT As Integer = 5
    Public Const FX_CE As Integer = 6
    Public Const FX_RP As Integer = 7
    Public Const FX_AL As Integer = 8
    Public Const FX_PP As Integer = 9
    Public Const FX_FPP As Integer = 10
    Public Const FX_RCP As Integer = 11
    Public Const FX_CAR As Integer = 12
    Public Const FX_SUBST As Integer = 13
    Public Const FX_TERM_MSG As Integer = 14
    Public Const FX_CJ As Integer = 15
    Public Const FX_PRJ As Integer = 16
    Public Const FX_SPOOL As Integer = 17
    Public Const FX_SEND_REQ As Integer = 18
    Public Const FX_WP As Integer = 19
    Public Const FX_ACK As Integer = 20
    Public Const FX_CLASS_DBG As Integer = 21
    Public Const FX_PORT As Integer = 22
    Public Const FX_S2F41 As Integer = 23
    Public Const FX_S2F49 As Integer = 24
    Public Const FX_S3F17 As Integer = 25
    Public Const FX_ACKSET As Integer = 26
    Public Const FX_RESTORE As Integer = 27
    Public Const FX_MAX As Integer = 28

    Private Shared form_tab(FX_MAX - 1) As Form


    Shared Sub set_form_info(ByVal fx As Integer, ByVal f As Form)
        If fx < 0 Then Return
        If fx >= FX_MAX Then Return
        form_tab(fx) = f
    End Sub

    Shared Sub reset_form_info(ByVal fx As Integer)
        If fx < 0 Then Return
        If fx >= FX_MAX Then Return
        form_tab(fx) = Nothing
    End Sub

    Shared Sub close_all_form()
        For i As Integer = 0 To FX_MAX - 1
            If form_tab(i) IsNot Nothing Then
                form_tab(i).Close()
                ' The slot is cleared after Close, so a second close_all_form call does not close
                ' the same form again.
                form_tab(i) = Nothing
            End If
        Next
    End Sub

End Class
