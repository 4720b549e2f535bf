' Runs the monitor window for a wafer-port demo: it shows port, carrier, recipe and job state that
' other code pushes in as custom window messages, and lets the operator change control and access
' modes. Load registers the form in DshWpInfo.wp_monitor so senders can reach its window handle,
' and FormClosing undoes that registration. Mode buttons follow a fixed order: record the mode in
' DshWpInfo, write it to a status variable through EngAPI.M_SV, refresh the buttons with a
' synchronous SendMessage to this same form's WndProc, then send a SECS request (S1F17, S1F15 or
' S3F27). Replies arrive in Shared callbacks that only log.
Imports CYVADOR
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Security.Permissions

Public Class formMonitor
    ''' <summary>
    ''' Main form reference, taken from formMain.fm on load and used for window placement.
    ''' </summary>
    Public fm As formMain
    Public load_port As Integer = 1
    Private Shared einfoa As TACCESS_ERR_INFO
    '
    ' for Callback functions
    '
    Private Shared cback_s1f17 As New class_CALLBACK.callback_S1F18(
        AddressOf callback_s1f17)
    Private Shared cback_s1f15 As New class_CALLBACK.callback_S1F16(
        AddressOf callback_s1f15)
    Private Shared cback_s3f27 As New class_CALLBACK.callback_S3F28(
        AddressOf callback_s3f27)

    ''' <summary>
    ''' Places the window at the top of the screen, just right of the main form, then publishes the
    ''' form and marks the monitor idle before the controls are reset.
    ''' </summary>
    Private Sub formEqSim_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Top = 0
        fm = formMain.fm
        Me.Left = fm.Left + fm.Width
        DshWpInfo.wp_monitor = Me
        DshWpInfo.set_monitor_state(DshWpInfo.SOPE_IDLE)

        init_set()

        ' Blanks only the port 1 direction arrows; the port 2 labels keep their designer text.
        disp_car_direction(0, 1)

    End Sub

    ''' <summary>
    ''' Starts with every mode and carrier button disabled; WndProc messages enable them one at a
    ''' time as the workflow moves forward.
    ''' </summary>
    Private Sub init_set()

        btn_control(False)

        '
        ' for cbCarId
        '
        cbCarId.Items.Clear()
        cbCarId.Items.Add("CARID_01")
        cbCarId.Items.Add("CARID_02")
        cbCarId.Items.Add("CARID_03")
        ' Selects CARID_01 so the combo is never empty; WM_carid later picks an index from these
        ' three entries.
        cbCarId.SelectedIndex = 0

        txtAlarm.Text = ""
        txtTMsg.Text = ""

    End Sub

    ''' <summary>
    ''' Clears each registration that Load made, and re-enables the main form's Monitor button so a
    ''' new monitor can be opened.
    ''' </summary>
    Private Sub formEqSim_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        DshWpInfo.set_monitor_state(DshWpInfo.SOPE_INACTIVE)

        class_wp_ope.f_monitor = Nothing
        formMain.fm.btnMonitor.Enabled = True
        DshWpInfo.wp_monitor = Nothing
        class_wp_ope.f_monitor = Nothing
        class_form_info.reset_form_info(class_form_info.FX_WP)

    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs)
        ' Closing runs the FormClosing cleanup above.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared so the Shared callbacks can log too; it appends a line feed and writes to the main
    ''' form, so formMain.fm must be set.
    ''' </summary>
    Private Shared Sub OutLog(str As String)
        formMain.fm.OutLog(str + vbLf)
    End Sub

    Private Shared Sub Sleep(t As Integer)
        System.Threading.Thread.Sleep(t)
    End Sub


    ''' <summary>
    ''' Switches the mode buttons and the carrier workflow buttons on or off together.
    ''' </summary>
    Private Sub btn_control(f As Boolean)
        btnOnline.Enabled = f
        btnOffline.Enabled = f
        btnRemote.Enabled = f
        btnLocal.Enabled = f
        btnAuto.Enabled = f
        btnManual.Enabled = f
        '
        btnProcStart.Enabled = f
        btnLoad1.Enabled = f
        btnLoad2.Enabled = f
        btnUnload.Enabled = f
        btnLoadEnd.Enabled = f
        btnVerifyId.Enabled = f
        btnSlotMap.Enabled = f
        btnProcStart.Enabled = f
        btnProcEnd.Enabled = f
        btnUnload.Enabled = f
        btnOpenFoup.Enabled = f
        '
    End Sub


    ''' <summary>
    ''' Sends the text to the log framed as "-- text --" and shows it unframed in txtNote.
    ''' </summary>
    Private Sub disp_state(str As String)
        OutLog("-- " + str + " --")
        txtNote.Text = str
    End Sub


    ''' <summary>
    ''' ptn picks the port (1 uses labFw11/12, 2 uses labFw21/22, any other value clears all four)
    ''' and dir picks the arrow: 0 blank, 1 up, anything else down; for example (2, 1) shows ▲ on
    ''' port 2 and leaves port 1 as it is.
    ''' </summary>
    Private Sub disp_car_direction(dir As Integer, ptn As Integer)
        If ptn = 1 Then
            If dir = 0 Then
                labFw11.Text = ""
                labFw12.Text = ""
            ElseIf dir = 1 Then
                labFw11.Text = "▲"
                labFw12.Text = "▲"
            Else
                labFw11.Text = "▼"
                labFw12.Text = "▼"
            End If
        ElseIf ptn = 2 Then
            If dir = 0 Then
                labFw21.Text = ""
                labFw22.Text = ""
            ElseIf dir = 1 Then
                labFw21.Text = "▲"
                labFw22.Text = "▲"
            Else
                labFw21.Text = "▼"
                labFw22.Text = "▼"
            End If
        Else
            labFw11.Text = ""
            labFw12.Text = ""
            labFw21.Text = ""
            labFw22.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Handles the custom messages that drive this display. String messages carry a pointer to a
    ''' null-terminated ANSI string in WParam, which must stay valid until the message has been
    ''' handled.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Sub WndProc(ByRef m As Message)

        Dim ptn As Integer
        Dim sts As Integer
        Dim s As String

        Select Case m.Msg
            Case wm_msg.WM_init
                btn_control(False)
                disp_car_direction(0, 1)

            Case wm_msg.WM_dir
                disp_car_direction(sts, CType(m.LParam, Int32))

            Case wm_msg.WM_proc_info

            Case wm_msg.WM_carid
                ptn = CType(m.WParam, Int32)
                ' WParam is an index into cbCarId's three items, so it must be 0 to 2, or -1 to
                ' clear the selection; any other value throws.
                cbCarId.SelectedIndex = ptn

            Case wm_msg.WM_rcpid
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtPPID.Text = s

            Case wm_msg.WM_prjid
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtPrjId.Text = s

            Case wm_msg.WM_cjid
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtCjId.Text = s

            Case wm_msg.WM_usage
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtUsage.Text = s

            Case wm_msg.WM_location
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtLocation.Text = s

            Case DshWpInfo.WM_SET_CTLMODE
                set_control_mode(CType(m.WParam, Int32))

            Case DshWpInfo.WM_SET_ACCESSMODE
                set_access_mode(CType(m.WParam, Int32))

            Case wm_msg.WM_term_msg
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtTMsg.Text = s

            Case wm_msg.WM_alarm
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtAlarm.Text = s

            Case wm_msg.WM_state
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtNote.Text = s
                ' A state change also beeps so the operator notices it.
                Console.Beep()

            Case wm_msg.WM_cycle_time
                s = Marshal.PtrToStringAnsi(m.WParam)
                txtCTime.Text = s
            Case wm_msg.WM_wp_count
                ptn = CType(m.WParam, Int32)
                txtCount.Text = ptn.ToString

            Case wm_msg.WM_btnLoad
                If sts = 1 Then
                    btnLoad1.Enabled = True
                ElseIf sts = 2 Then
                    btnLoad2.Enabled = True
                Else
                    btnLoad1.Enabled = False
                    btnLoad2.Enabled = False
                End If

            Case wm_msg.WM_btnLoadEnd
                btnLoadEnd.Enabled = True
            Case wm_msg.WM_btnVerifyId
                btnVerifyId.Enabled = True
            Case wm_msg.WM_btnOpenFoup
                btnOpenFoup.Enabled = True
            Case wm_msg.WM_btnSlotMap
                btnSlotMap.Enabled = True
            Case wm_msg.WM_btnProcStart
                btnProcStart.Enabled = True
            Case wm_msg.WM_btnProcEnd
                btnProcEnd.Enabled = True
            Case wm_msg.WM_btnCloseFoup
                btnCloseFoup.Enabled = True
            Case wm_msg.WM_btnUnload
                btnUnload.Enabled = True
            Case wm_msg.WM_btnResetAll
                ' Resets the carrier workflow buttons but not the mode buttons.
                disable_all_btn()

            Case wm_msg.WM_txtPt
                ' Both port boxes are blanked first, so only the addressed port shows text: LParam
                ' 2 with "READY" gives txtPt1 empty and txtPt2 "READY", and a port id other than 1
                ' or 2 leaves both empty.
                sts = CType(m.LParam, Int32)  ' port id
                s = Marshal.PtrToStringAnsi(m.WParam) ' port state
                txtPt1.Text = ""
                txtPt2.Text = ""
                If sts = 1 Then
                    txtPt1.Text = s
                ElseIf sts = 2 Then
                    txtPt2.Text = s
                End If

            Case wm_msg.WM_txtDock
                ' Same rule as WM_txtPt, applied to the dock boxes.
                sts = CType(m.LParam, Int32)  ' port id
                s = Marshal.PtrToStringAnsi(m.WParam) ' port state
                txtDock1.Text = ""
                txtDock2.Text = ""
                If sts = 1 Then
                    txtDock1.Text = s
                ElseIf sts = 2 Then
                    txtDock2.Text = s
                End If

            Case wm_msg.WM_txtWork
                s = Marshal.PtrToStringAnsi(m.WParam) ' docker/port state
                txtWork.Text = s


        End Select
        ' Every message, custom or not, still goes to the base handler so normal window behaviour
        ' continues.
        MyBase.WndProc(m)
    End Sub

    Private Sub disable_all_btn()
        btnLoad1.Enabled = False
        btnLoad2.Enabled = False
        btnLoadEnd.Enabled = False
        btnVerifyId.Enabled = False
        btnOpenFoup.Enabled = False
        btnSlotMap.Enabled = False
        btnProcStart.Enabled = False
        btnProcEnd.Enabled = False
        btnCloseFoup.Enabled = False
        btnUnload.Enabled = False
    End Sub

    ''' <summary>
    ''' Each state enables only the buttons for the changes allowed from it: offline allows Online,
    ''' online-local allows Offline and Remote, online-remote allows Offline and Local. Values other
    ''' than 0, 1 and 2 leave the display unchanged.
    ''' </summary>
    Private Sub set_control_mode(ByVal mode As Integer)
        '
        ' for button control
        '
        Select Case mode
            Case 0   'offline
                btnOnline.Enabled = True
                btnOffline.Enabled = False
                btnLocal.Enabled = False
                btnRemote.Enabled = False
                txtControl.Text = "OFFLINE"
                ' Access mode has no meaning while offline, so its box is blanked.
                txtAcc.Text = " -- "
            Case 1
                btnOnline.Enabled = False
                btnOffline.Enabled = True
                btnLocal.Enabled = False
                btnRemote.Enabled = True
                txtControl.Text = "ONLINE, LOCAL"
            Case 2
                btnOnline.Enabled = False
                btnOffline.Enabled = True
                btnLocal.Enabled = True
                btnRemote.Enabled = False
                txtControl.Text = "ONLINE, REMOTE"
        End Select

    End Sub


    ''' <summary>
    ''' 0 shows MANUAL and enables only Auto; 1 shows AUTO and enables only Manual; other values
    ''' change nothing.
    ''' </summary>
    Private Sub set_access_mode(ByVal mode As Integer)

        Select Case mode
            Case 0
                btnAuto.Enabled = True
                btnManual.Enabled = False
                txtAcc.Text = "MANUAL"
            Case 1
                btnAuto.Enabled = False
                btnManual.Enabled = True
                txtAcc.Text = "AUTO"
        End Select

    End Sub

    Private Sub btnOnline_Click(sender As Object, e As EventArgs) Handles btnOnline.Click

        Dim ei As Integer
        Dim mode As Integer = 1

        ' Mode 1 is online-local in set_control_mode. The SendMessage call returns only after
        ' WndProc has updated the buttons, so the form is current before S1F17 goes out.
        DshWpInfo.set_control_mode(mode)
        EngAPI.M_SV.set_value(8194UI, mode)
        WinAPI.SendMessage(Me.Handle, DshWpInfo.WM_SET_CTLMODE, mode, 0)

        '
        ' S1F17 Online request
        '
        Dim s1f17 As New class_SendS1F17
        ei = s1f17.SendS1F17(cback_s1f17, 117UI)
        DshLog.log("  s1f17_send() ei = " + ei.ToString + vbLf)

    End Sub

    ''' <summary>
    ''' Only logs the end status and ONLACK value; the form's mode has already been set before the
    ''' request was sent, whatever the reply.
    ''' </summary>
    Private Shared Function callback_s1f17(end_status As Integer, onlack As Integer, upara As UInteger) As Integer

        DshLog.log("  ! s1f17_send callback  end_status = " + end_status.ToString + vbLf)
        DshLog.log("    onlack = " + onlack.ToString + vbLf)

        Return 0

    End Function

    ''' <summary>
    ''' Public entry for other code to set the control mode (0 offline, 1 local, 2 remote); it does
    ''' the same local steps as the Online and Offline buttons but sends no S1F15 or S1F17.
    ''' </summary>
    Public Sub change_control(mode As Integer)
        Dim ei As Integer
        Dim modei As UInt16

        DshWpInfo.set_control_mode(mode)

        modei = CType(mode, UInt16)
        ' Status variable 8194 is the one the failure message names SV_ControlState; a negative
        ' return counts as failure and is only logged.
        ei = EngAPI.M_SV.set_value(8194UI, modei)
        If ei < 0 Then
            OutLog("  !! SV_ControlState change fail. ei=" + ei.ToString)
        End If

        WinAPI.SendMessage(Me.Handle, DshWpInfo.WM_SET_CTLMODE, mode, 0)
    End Sub

    Private Sub btnOffline_Click(sender As Object, e As EventArgs) Handles btnOffline.Click

        Dim ei As Integer
        Dim mode As UInt16 = 0


        DshWpInfo.set_control_mode(mode)

        ei = EngAPI.M_SV.set_value(8194UI, mode)
        If ei < 0 Then
            OutLog("  !! SV_ControlState change fail. ei=" + ei.ToString)
        End If

        ' SendMessage takes an Integer wParam, so the UInt16 mode is widened with CInt.
        WinAPI.SendMessage(Me.Handle, DshWpInfo.WM_SET_CTLMODE, CInt(mode), 0)

        '
        ' S1F15 Offline request
        '
        Dim s1f15 As New class_SendS1F15
        ei = s1f15.SendS1F15(cback_s1f15, 115UI)
        DshLog.log("  s1f15_send() ei = " + ei.ToString + vbLf)
    End Sub

    ''' <summary>
    ''' Only logs the end status and OFLACK value.
    ''' </summary>
    Private Shared Function callback_s1f15(end_status As Integer, oflack As Integer, upara As UInteger) As Integer

        DshLog.log("  ! send_s1f15 callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    oflack = " + oflack.ToString + vbLf)

        Return 0

    End Function

    Private Sub btnAuto_Click(sender As Object, e As EventArgs) Handles btnAuto.Click
        Dim ei As Integer
        Dim mode As Byte = 1

        ' The same mode is written to both access status variables, 8221 and 8222, which the log
        ' messages call Access1Mode and Access2Mode; each write is checked on its own, so one
        ' failure does not stop the other write.
        DshWpInfo.set_access_mode(mode)
        ei = EngAPI.M_SV.set_value(8221UI, mode)
        If ei < 0 Then
            OutLog("  !! SV_Access1Mode change fail. ei=" + ei.ToString)
        End If
        ei = EngAPI.M_SV.set_value(8222UI, mode)
        If ei < 0 Then
            OutLog("  !! SV_Access2Mode change fail. ei=" + ei.ToString)
        End If

        WinAPI.SendMessage(Me.Handle, DshWpInfo.WM_SET_ACCESSMODE, CInt(mode), 0)
        send_s3f27()
    End Sub

    Private Sub btnManual_Click(sender As Object, e As EventArgs) Handles btnManual.Click

        Dim ei As Integer
        Dim mode As Byte = 0 'manual

        DshWpInfo.set_access_mode(mode)
        ei = EngAPI.M_SV.set_value(8221UI, mode)
        If ei < 0 Then
            OutLog("  !! SV_Access1Mode change fail. ei=" + ei.ToString)
        End If
        ei = EngAPI.M_SV.set_value(8222UI, mode)
        If ei < 0 Then
            OutLog("  !! SV_Access2Mode change fail. ei=" + ei.ToString)
        End If

        WinAPI.SendMessage(Me.Handle, DshWpInfo.WM_SET_ACCESSMODE, CInt(mode), 0)
        send_s3f27()
    End Sub

    ''' <summary>
    ''' Builds the access request from the mode that DshWpInfo now holds, so it must run after
    ''' DshWpInfo.set_access_mode, as both callers do.
    ''' </summary>
    Private Sub send_s3f27()

        Dim ei As Integer
        Dim info As New TACCESS_INFO(DshWpInfo.get_access_mode())

        info.port += 1
        info.port += 2

        einfoa = New TACCESS_ERR_INFO

        Dim s3f27 As New class_SendS3F27
        ei = s3f27.SendS3F27(info, cback_s3f27, 327UI)

        OutLog("  s3f27_send() ei = " + ei.ToString)

    End Sub

    ''' <summary>
    ''' CAACK is logged only when end_status is 0, and the error info is cleared after logging.
    ''' </summary>
    Private Shared Function callback_s3f27(end_status As Integer, einfo As TACCESS_ERR_INFO, upara As UInteger) As Integer

        DshLog.log("  ! send_s3f27 callback end_status = " + end_status.ToString + vbCrLf)

        If end_status = 0 Then
            OutLog("   caack = " + einfo.caack.ToString + vbCrLf)

        End If

        einfo.clear()


        Return 0

    End Function

    ''' <summary>
    ''' Clears only the alarm and terminal message boxes.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        txtAlarm.Text = ""
        txtTMsg.Text = ""
    End Sub

    ''' <summary>
    ''' Other code can use this handle as the target for the custom messages handled in WndProc.
    ''' </summary>
    Public Function get_monitor_handle() As IntPtr
        Return Me.Handle
    End Function

End Class
