Imports CYVADOR
''' <summary>
''' secs msg S7F23 S7F24
''' </summary>
Class s7f23_proc

    Private Shared Sub OutLog(str As String)
        formMain.fm.OutLog(str + vbLf)
    End Sub

    Public Shared Sub s7f23(trid As UInteger, ByRef smsg As DSHMSG)
        OutLog(" S7F23 : Formatted Process Program Rcvd ")

        Dim ackc7 As Integer = 0

        Dim rmsg As New DSHMSG()       ' response msg
        Dim index As Integer = 0

        ' decode s7f23
        Dim fpp_info As New TFPP_INFO()

        index = class_S7F23.DecodeS7F23(smsg, fpp_info)

        If index = 0 Then

            '----- display formatted process pp
            disp_fpp_info.disp_class_FPP(fpp_info)

            ' set formatted  pp data  
            index = EngAPI.M_FPP.set(fpp_info.fppid, fpp_info)

            ' チェック　省略
            ackc7 = formAckSet.get_ack_data(formAckSet.ACK_S7F23)
            If ackc7 <> 0 Then
                ' intentional error in s7f24 message
                OutLog("!! S7F24 Intentionary error")
            End If


        End If

        If index < 0 Then
            ackc7 = 1
        End If

        class_S7F23.EncodeS7F24(rmsg, ackc7)

        ' s7f24 ack 返信
        EngAPI.SendResponse(rmsg, trid)

        fpp_info.Dispose()
    End Sub

End Class
