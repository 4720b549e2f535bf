''' <summary>
''' Answers S6F11 event reports. The content is decoded, then either displayed or checked by looking
''' up its ceid, and S6F12 is sent with ack 0 or 1. After the reply, the content goes to
''' CE_proc.S6F11_Process, and any nonzero result is forwarded to the wait procedures. For ceid 2 it
''' also sends S2F31 with the current time, and the S2F32 outcome is logged through the shared
''' callback delegate.
''' </summary>
Class s6f11_proc
    Private Shared fm As formMain
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Private Shared Sub send_s2f31()
        Dim s_msec As Integer
        Dim s_date As String

        Dim rdt As Date = Date.Now
        s_msec = rdt.Millisecond
        ' At 123 ms the format becomes "yyyyMMddHHmmss123", whose trailing digits are literal,
        ' giving 14 timestamp digits followed by 123. At 7 ms only "7" is appended, without zero
        ' padding.
        s_date = rdt.ToString("yyyyMMddHHmmss" & s_msec.ToString)

        Dim cs2f31 As New CYVADOR.class_SendS2F31
        Const utag As UInteger = 231
        cs2f31.SendS2F31(s_date, cback_s2f31, utag)
    End Sub

    Private Shared cback_s2f31 As New CYVADOR.class_CALLBACK.callback_S2F32(AddressOf callback_s2f31)
    Private Shared Function callback_s2f31(ByVal end_status As Integer, ByVal tiack As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! SendS2F31Callback() end_status = " + end_status.ToString + vbCrLf)
        DshLog.log("    tiack = " + tiack.ToString + vbCrLf)

        Return 0
    End Function
    Public Shared Sub s6f11(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        Dim acka As Integer = 0
        Dim ce_info As CYVADOR.TCE_INFO
        Dim sts As Integer = 0
        Dim wp_msg As Integer
        fm = formMain.fm

        Dim ce_param As CYVADOR.TCE_CONTENT
        Dim ackmsg As CYVADOR.DSHMSG
        ackmsg = New CYVADOR.DSHMSG
        ce_param = New CYVADOR.TCE_CONTENT
        ce_info = New CYVADOR.TCE_INFO

        '----- decode -----
        sts = CYVADOR.class_S6F11.DecodeS6F11(smsg, ce_param)
        If sts = 0 Then
            If formMain.fm.get_ce_disp_mode = 1 Then
                '''' For Non DeviceNet CE Message ''''
                disp_ce_info.disp_TCE_CONTENT(ce_param)

            Else
                '----- ce search -----
                sts = CYVADOR.EngAPI.M_CE.get(ce_param.ceid, ce_info)
                If sts < 0 Then
                    acka = 1  'error
                Else
                    OutLog("S6F11 received ceid=" + ce_param.ceid.ToString + " name = " + ce_info.name)
                End If
            End If
        End If

        ' A failed event lookup also leaves sts negative, so it is logged as a decode error as
        ' well.
        If sts <> 0 Then
            OutLog("  !! S6F11 decode error")
            acka = 1 'error
        End If

        ' ceid 2 sends S2F31 whatever the decode or lookup outcome, before the S6F12 reply.
        If ce_param.ceid = 2 Then
            '''' Device Config and Status Completed ''''
            send_s2f31()
        End If

        sts = CYVADOR.class_S6F11.EncodeS6F12(ackmsg, acka)

        '----- response message send -----
        sts = CYVADOR.EngAPI.SendResponse(ackmsg, trid)

        'ceid
        wp_msg = CE_proc.S6F11_Process(ce_param)
        ' Any nonzero result from S6F11_Process is sent to the wait procedures as the message
        ' type.
        If wp_msg Then
            ' call wait procedure
            DshWpInfo.send_wp_msg(wp_msg, DshWpInfo.REQ_MSG_S6F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
        End If


        ce_param.Dispose()
        ce_info.Dispose()
    End Sub
End Class
