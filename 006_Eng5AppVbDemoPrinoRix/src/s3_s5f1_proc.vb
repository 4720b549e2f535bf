''' <summary>
''' Handles S3F17 (carrier action). The reply comes from the decode result or the form value. On
''' success, an active load procedure is ended or the action is displayed.
''' </summary>
Friend Class s3f17_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s3f17(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        Dim ret As Integer
        Dim ack As Integer = 0
        Dim err_info As CYVADOR.TCACT_ERR_INFO
        Dim errtext As String
        Dim cact_info As CYVADOR.TCACT_INFO

        Dim ackmsg As New CYVADOR.DSHMSG
        ret = 0
        cact_info = New CYVADOR.TCACT_INFO
        err_info = New CYVADOR.TCACT_ERR_INFO
        errtext = ""

        ''-----------------------------------------------------------------
        ''   decode
        ''-----------------------------------------------------------------
        ret = CYVADOR.class_S3F17.DecodeS3F17(smsg, cact_info)
        If ret < 0 Then
            ack = 1
            err_info.caack = ack
            errtext = "Decode error"
        Else
            '''' Intentional "NG" ''''
            ack = formAckSet.get_ack_data(formAckSet.ACK_S3F17) ' Intentional "OK" or "NG" '

            errtext = "Intentional error"
        End If

        ' Exactly one error entry is added, with the fixed code 3.
        If ack <> 0 Then
            '' in case of ack=1~6
            ''    carrier_listack, carrier_idack, signalack, portackb
            ''    the all parameter are set 3 (fixed)
            ''    in the following case =7  the other parameters are set the value defined in the case(C7F8)
            err_info.caack = ack
            err_info.add_err(3, errtext)
        End If

        ret = CYVADOR.class_S3F17.EncodeS3F18(ackmsg, err_info)

        ''-----------------------------------------------------------------
        ''   response message send
        ''-----------------------------------------------------------------
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        ' The follow-up runs only after the reply is sent and only when ack is 0. The load
        ' procedure is told the action ended only while it is loading or unloading.
        If ack = 0 Then 'OK
            If DshWpInfo.wp_load IsNot Nothing Then
                Dim st As Integer = DshWpInfo.get_load_state
                If st = DshWpInfo.WPST_LOAD_LOADING OrElse st = DshWpInfo.WPST_LOAD_UNLOADING Then
                    DshWpInfo.send_wp_msg(DshWpInfo.WPTYPE_LOAD, DshWpInfo.LOADWP_ACTION_REQ_END, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            Else
                disp_car_act_info.disp_class_CARdAction(cact_info)
            End If
        End If
        cact_info.Dispose()
        err_info.Dispose()
    End Sub
End Class

''' <summary>
''' Handles S3F23 (port group action). It decodes the request and acknowledges it; nothing is
''' applied to any port.
''' </summary>
Friend Class s3f23_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s3f23(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog(" S3F23 : Port Group Action  Received")

        Dim ret As Integer
        Dim ack As Integer = 0
        Dim err_info As CYVADOR.TCACT_ERR_INFO
        Dim errtext As String
        Dim port_info As CYVADOR.TPORTG_INFO

        Dim ackmsg As New CYVADOR.DSHMSG
        ret = 0
        port_info = New CYVADOR.TPORTG_INFO
        err_info = New CYVADOR.TCACT_ERR_INFO
        errtext = ""

        ret = CYVADOR.class_S3F23.DecodeS3F23(smsg, port_info)
        If ret < 0 Then
            ack = 1
            err_info.caack = ack
            errtext = "Decode error"
        Else
            '''' Intentional "NO" ''''
            ack = formAckSet.get_ack_data(formAckSet.ACK_S3F23)
            errtext = "Intentional error"
        End If

        If ack <> 0 Then
            '' in case of ack=1~6
            ''    carrier_listack, carrier_idack, signalack, portackb
            ''    the all parameter are set 3 (fixed)
            ''    in the following case =7  the other parameters are set the value defined in the case(C7F8)
            err_info.caack = ack
            err_info.add_err(3, errtext)
        End If

        ret = CYVADOR.class_S3F23.EncodeS3F24(ackmsg, err_info)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        port_info.Dispose()
        err_info.Dispose()
    End Sub
End Class

''' <summary>
''' Handles S3F25 (port action). The reply is built the same way as for S3F23, with one fixed error
''' entry of code 3 on rejection.
''' </summary>
Friend Class s3f25_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s3f25(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S3F25 : Port  Action  Received")

        Dim ret As Integer
        Dim ack As Integer = 0
        Dim err_info As CYVADOR.TCACT_ERR_INFO
        Dim errtext As String
        Dim port_info As CYVADOR.TPORT_INFO

        Dim ackmsg As New CYVADOR.DSHMSG
        ret = 0
        port_info = New CYVADOR.TPORT_INFO
        err_info = New CYVADOR.TCACT_ERR_INFO
        errtext = ""

        ret = CYVADOR.class_S3F25.DecodeS3F25(smsg, port_info)
        If ret < 0 Then
            ack = 1
            err_info.caack = ack
            errtext = "Decode error"
        Else
            '''' Intentional "NO" ''''
            ack = formAckSet.get_ack_data(formAckSet.ACK_S3F25)
            errtext = "Intentional error"
        End If

        If ack <> 0 Then
            '' in case of ack=1~6
            ''    carrier_listack, carrier_idack, signalack, portackb
            ''    the all parameter are set 3 (fixed)
            ''    in the following case =7  the other parameters are set the value defined in the case(C7F8)
            err_info.caack = ack
            err_info.add_err(3, errtext)

        End If

        ret = CYVADOR.class_S3F25.EncodeS3F26(ackmsg, err_info)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        port_info.Dispose()
        err_info.Dispose()
    End Sub
End Class

''' <summary>
''' Handles S3F27 (change access). A rejection names one port.
''' </summary>
Friend Class s3f27_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s3f27(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog(" S3F27 : Port  Access Change  Received")

        Dim ret As Integer
        Dim ack As Integer = 0
        Dim err_info As CYVADOR.TACCESS_ERR_INFO
        Dim errtext As String
        Dim access_info As CYVADOR.TACCESS_INFO
        Dim portid As Integer

        Dim ackmsg As New CYVADOR.DSHMSG
        ret = 0
        access_info = New CYVADOR.TACCESS_INFO
        err_info = New CYVADOR.TACCESS_ERR_INFO
        errtext = ""
        portid = 0

        '--- check port id ---
        ret = CYVADOR.class_S3F27.DecodeS3F27(smsg, access_info)
        If ret < 0 Then
            ack = 1
            err_info.caack = ack
            errtext = "Decode error"
        Else
            ' The reported port is always the first id after DSHID_PORTG_TOP, whatever ports were
            ' requested. After a decode failure it stays 0.
            portid = DSHCONST.DSHID_PORTG_TOP + 1
            ack = formAckSet.get_ack_data(formAckSet.ACK_S3F27)
            errtext = "Intentional error"
        End If

        If ack <> 0 Then
            '' in case of ack=1~6
            ''    carrier_listack, carrier_idack, signalack, portackb
            ''    the all parameter are set 3 (fixed)
            ''    in the following case =7  the other parameters are set the value defined in the case(C7F8)
            err_info.caack = ack
            err_info.add_err(portid, 3, errtext)
        End If

        ret = CYVADOR.class_S3F27.EncodeS3F28(ackmsg, err_info)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        access_info.clear()
        err_info.clear()
    End Sub
End Class

''' <summary>
''' Handles S3F35. Answered with S3F36 in the shape of its neighbours' replies: the ack from the
''' form value and, when it is not 0, one error entry.
''' </summary>
Friend Class s3f35_proc
    Public Shared Sub s3f35(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log(" S3F35 : Received" + ControlChars.Lf)
        Dim err_info As New CYVADOR.TCACT_ERR_INFO
        Dim ackmsg As New CYVADOR.DSHMSG
        err_info.caack = formAckSet.get_ack_data(formAckSet.ACK_S3F35)
        If err_info.caack <> 0 Then err_info.add_err(3, "Intentional error")
        CYVADOR.class_S3F23.EncodeS3F24(ackmsg, err_info)
        ackmsg.function = 36
        CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        err_info.Dispose()
    End Sub
End Class
''' <summary>
''' Handles S5F1 (alarm report). The alarm is shown, and its text is passed to the monitor window if
''' one exists.
''' </summary>
Friend Class s5f1_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s5f1(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S5F1 : Alarm Report")

        Dim acka As Integer = 0
        Dim ret As Integer
        Dim al_info As CYVADOR.TAL_INFO
        Dim almcd As Integer

        '----- response message set -----
        Dim ackmsg As New CYVADOR.DSHMSG
        ret = 0
        al_info = New CYVADOR.TAL_INFO
        al_info = New CYVADOR.TAL_INFO
        almcd = 0
        ret = CYVADOR.class_S5F1.DecodeS5F1(smsg, al_info, almcd)
        If ret < 0 Then
            acka = 1
        Else
            disp_alarm.disp_S5F1(al_info, almcd)
            If class_wp_ope.f_monitor IsNot Nothing Then
                Dim uret As IntPtr = class_wp_ope.h_monitor
                ' The alarm text is copied into unmanaged ANSI memory for the window message.
                ' SendMessage returns only after the window has handled it, so the buffer is freed
                ' right afterwards.
                Dim alspt As IntPtr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(al_info.altx)
                Dim lpara As IntPtr = IntPtr.Zero
                uret = WinAPI.SendMessage(uret, wm_msg.WM_alarm, alspt, lpara)
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(alspt)
            End If
        End If

        ' The reply carries only acka, so the decoded alarm can be cleared before encoding.
        al_info.clear()
        CYVADOR.class_S5F1.EncodeS5F2(ackmsg, acka)

        '----- response message send -----
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)

        al_info.Dispose()
    End Sub
End Class
