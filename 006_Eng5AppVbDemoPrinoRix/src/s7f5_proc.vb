Imports CYVADOR

''' <summary>
''' secs msg S7F5 から S7F6
''' </summary>
Class s7f5_proc

    Private Shared Sub OutLog(str As String)
        DshLog.log(str + vbLf)
    End Sub

    ''' <summary>
    ''' host が eq に PP を要求してきたときの処理
    ''' </summary>
    ''' <param name="trid"></param>
    ''' <param name="smsg"></param>
    Public Shared Sub s7f5(trid As UInteger, ByRef smsg As DSHMSG)
        OutLog(" S7F5 : Process Program Rcvd ")

        Dim ret As Integer

        ' decode s7f5
        Dim sv_pp As New TPP_INFO()
        sv_pp.ppid = ""
        sv_pp.ppbody = ""

        ' The decode writes the requested PPID straight into sv_pp.ppid.
        ret = class_S7F5.DecodeS7F5(smsg, sv_pp.ppid)
        Dim pp_info As TPP_INFO = EngAPI.M_PP.get_TPP_INFO(sv_pp.ppid)
        If ret = 0 AndAlso Not pp_info Is Nothing Then
            '
            sv_pp.ppbody = pp_info.ppbody

            '----- display S7F5 request message
            OutLog("----- S7F5 Information -----")
            OutLog("    ppid   = " & sv_pp.ppid)

        Else
            ' pp_info が存在しない
            OutLog("  decode_S7F5() error || ppid not exists")
        End If

        ' s7f6 の ack msg set
        Dim rmsg As New DSHMSG()       ' response msg
        ' On failure, S7F6 is a zero-length list (request denied).
        If ret = 0 AndAlso Not pp_info Is Nothing Then
            class_S7F5.EncodeS7F6(rmsg, sv_pp)
        Else
            HSMS_LIB.setup_DSHMSG(rmsg, 7, 6, 0, 64)
            HSMS.D_PutITEM_L(rmsg, 0)
        End If

        ' s7f6 を ack
        EngAPI.SendResponse(rmsg, trid)

        sv_pp.Dispose()

    End Sub

End Class
