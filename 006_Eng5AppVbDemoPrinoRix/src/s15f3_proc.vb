''' <summary>
''' S15F3 Recipe Name Action Request
''' </summary>
''' <remarks></remarks>
Friend Class s15f3_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

''' <summary>
''' On a decode failure it replies rmack 1 with one error entry (code 1, text "not found"). On
''' success it displays the action info and replies with the formAckSet value; no recipe is changed
''' here.
''' </summary>
Public Shared Sub s15f3(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
    Call OutLog("  S15F3 : Recipe Name Action Request")
    Dim rtn As Integer
    Dim err_info As CYVADOR.TRCP_ERR_INFO
    Dim act_info As CYVADOR.TRCP_ACT_INFO
    Dim rDms As CYVADOR.DSHMSG = Nothing
    Dim ack As Integer

    rtn = 0
    ack = 0
    act_info = New CYVADOR.TRCP_ACT_INFO
    err_info = New CYVADOR.TRCP_ERR_INFO

    rtn = CYVADOR.class_S15F3.DecodeS15F3(smsg, act_info)
    If rtn < 0 Then
        Call OutLog("  !! S15F3 decode error")
        err_info.rmack = 1
        ' ReDim makes one empty slot, which must be filled with a new TERR_INFO before its fields
        ' are set.
        ReDim err_info.err_list(0)
        err_info.err_list(0) = New CYVADOR.TERR_INFO

        err_info.err_list(0).errcode = 1 'Attribute Error
        err_info.err_list(0).errtext = "not found"
    Else
        disp_rcp_info.disp_TRCP_ACT_INFO(act_info)
        ' The value read from ack slot 18 goes into the reply.
        ack = formAckSet.get_ack_data(formAckSet.ACK_S15F3)
        err_info.rmack = ack
    End If

    CYVADOR.class_S15F3.EncodeS15F4(rDms, err_info)

    ' Send response message
    rtn = CYVADOR.EngAPI.SendResponse(rDms, trid)
    act_info.clear()
    err_info.Dispose()
End Sub

End Class
