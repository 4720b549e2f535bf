Imports CYVADOR

''' <summary>
''' secs msg S7F27 S7F28
''' </summary>
Class s7f27_proc

    Private Shared Sub OutLog(str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Process Program Send ホストから PP 配信
    ''' </summary>
    ''' <param name="trid"></param>
    ''' <param name="smsg"></param>
    Public Shared Sub s7f27(trid As UInteger, ByRef smsg As DSHMSG)
        OutLog(" S7F27 : Process Program Send ")

        Dim ackc7 As Integer = 0

        Dim rmsg As New DSHMSG()       ' response msg
        Dim index As Integer = 0

        ' decode s7f27
        Dim pp_list As New TPP_PVS_LIST()

        ' A negative return means the decode failed, and S7F28 then carries ack 1. A good decode
        ' is only displayed, not stored, and is acknowledged with 0.
        index = class_S7F27.DecodeS7F27(smsg, pp_list)

        If index < 0 Then
            OutLog(" S7F27 decode error")
            ackc7 = 1
        Else

            '----- display formatted process pp
            disp_pp_info.disp_TPP_PVS_LIST(pp_list)


        End If

        ' s7f28 ack 設定
        class_S7F27.EncodeS7F28(rmsg, ackc7)

        ' s7f28 ack 転送
        EngAPI.SendResponse(rmsg, trid)

        ' The list is disposed only after the response has been sent.
        pp_list.Dispose()

    End Sub


End Class
