''' <summary>
''' S10F5 Terminal Request Proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s10f5_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Uses the ack chosen on formAckSet unless decoding fails, which forces 1. The multi-line text
    ''' is only displayed; nothing is sent to the monitor window.
    ''' </summary>
    Public Shared Sub s10f5(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Dim ack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S10F5)
        Dim rtn As Integer
        Dim tinfo As CYVADOR.TTERM_MULTI_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing

        tinfo = New CYVADOR.TTERM_MULTI_INFO
        rtn = CYVADOR.class_S10F5.DecodeS10F5(smsg, tinfo)
        If rtn = 0 Then
            disp_DshTMsg.disp_TTERM_MULTI_INFO(tinfo)
        Else
            Call OutLog("  !! S10F5 decode error")
            ack = 1
        End If

        CYVADOR.class_S10F5.EncodeS10F6(rmsg, ack)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

    End Sub

End Class
