''' <summary>
''' Handles S7F1 (process program inquiry). ackc is the code set on formAckSet after a clean
''' decode and 1 otherwise.
''' </summary>
Friend Class s7f1_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s7f1(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        Dim ret As Integer
        Dim pproc As CYVADOR.TPPINQ_INFO
        Dim ackc As Integer = formAckSet.get_ack_data(formAckSet.ACK_S7F1)
        Dim ackmsg As New CYVADOR.DSHMSG

        OutLog(" S7F1 : Process Program Inquire")

        pproc = New CYVADOR.TPPINQ_INFO
        '-------------------------------------
        '   decode (not make reply message)
        '-------------------------------------
        ret = CYVADOR.class_S7F1.DecodeS7F1(smsg, pproc)
        ' The inquiry is only displayed. No stored program is checked before the reply is sent.
        If ret = 0 Then
            '' display data
            disp_pp_info.disp_TPPINQ_INFO(pproc)
        Else
            ackc = 1
        End If

        '--- response message
        ret = CYVADOR.class_S7F1.EncodeS7F2(ackmsg, ackc)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class
