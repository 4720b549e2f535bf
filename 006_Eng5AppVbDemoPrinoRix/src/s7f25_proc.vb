Imports CYVADOR

''' <summary>
''' secs msg S7F25 S7F26
''' </summary>
Class s7f25_proc

    Private Shared Sub OutLog(str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub

    ''' <summary>
    ''' Process Program Send ホストへ PP を要求する
    ''' </summary>
    ''' <param name="trid"></param>
    ''' <param name="smsg"></param>
    Public Shared Sub s7f25(trid As UInteger, ByRef smsg As DSHMSG)
        OutLog(" S7F25 : Formatted Process Program Rcvd ")

        Dim rmsg As New DSHMSG()       ' response msg
        Dim sts As Integer = 0
        Dim fpp_id As String = ""


        ' decode s7f25
        Dim fpp_info As New TFPP_INFO()

        ' Only a return of exactly 0 counts as decoded. On any other return, the stored FPP is
        ' never looked up.
        sts = class_S7F25.DecodeS7F25(smsg, fpp_id)

        If sts = 0 Then

            '----- display formatted process pp  

            OutLog("----- S7F25 Information -----")
            OutLog("    fppid   = " & fpp_id)

            sts = EngAPI.M_FPP.get(fpp_id, fpp_info)
            If (sts < 0) Then
                ' A fresh object replaces anything a failed lookup may have left behind. The
                ' request then gets S7F26 with the requested ID and an empty model, revision and
                ' code list.
                fpp_info.Dispose()
                fpp_info = New TFPP_INFO()
                sts = -1
            End If
        End If

        If sts < 0 Then
            fpp_info.fppid = fpp_id
            fpp_info.mdln = ""
            fpp_info.softrev = ""
            fpp_info.ccode_count = 0
        End If

        ' s7f26 使用
        class_S7F25.EncodeS7F26(rmsg, fpp_info)

        ' s7f26 転送
        EngAPI.SendResponse(rmsg, trid)

        fpp_info.Dispose()

    End Sub
End Class
