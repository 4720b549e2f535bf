Imports CYVADOR
''' <summary>
''' secs msg S7F3 S7F4
''' </summary>
Class s7f3_proc

    Private Shared Sub OutLog(str As String)
        DshLog.log(str + vbLf)
    End Sub

    ''' <summary>
    ''' host が eq に PP を配信してきたときの処理
    ''' </summary>
    ''' <param name="trid"></param>
    ''' <param name="smsg"></param>
    Public Shared Sub s7f3(trid As UInteger, ByRef smsg As DSHMSG)
        EngAPI.OutLog("received S7F3 : Process Program Send")

        Dim ackc7 As Integer = 0

        Dim rmsg As New DSHMSG()       ' response msg
        Dim index As Integer = 0

        ' decode s7f3 
        Dim pp_info As New TPP_INFO()

        ' A negative decode result skips the store and sends ack 1.
        index = class_S7F3.DecodeS7F3(smsg, pp_info)

        If index < 0 Then

            ackc7 = 1

        Else

            '----- display  process pp
            disp_pp_info.disp_class_PP(pp_info)

            ' A failed store also gives ack 1, and the configured ack is then not consulted.
            index = EngAPI.M_PP.set(pp_info.ppid, pp_info)
            If (index < 0) Then
                ackc7 = 1
            End If

            ' Configured ack 12 applies only after a successful store, so the PP stays stored even
            ' when an error ack is sent.
            If ackc7 = 0 Then
                ' intentional error in s7f4 message
                ackc7 = formAckSet.get_ack_data(formAckSet.ACK_S7F3)
                If ackc7 <> 0 Then
                    OutLog(" Intentionary error ack send")
                End If
            End If

        End If

        class_S7F3.EncodeS7F4(rmsg, ackc7)

        ' s7f4 ack 返信
        EngAPI.SendResponse(rmsg, trid)

        pp_info.Dispose()
    End Sub

End Class
