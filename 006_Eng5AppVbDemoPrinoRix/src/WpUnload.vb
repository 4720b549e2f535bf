' Runs the unload half of the cycle on a worker thread as a state machine over states 102, 17, 18
' and, on the host side, 19, stored in DshWpInfo through set_unload_state and read back on each
' pass. start_unload runs the host loop when fm.get_side is 0 and the equipment loop otherwise.
' Both block on trigEvent, read into qmsg with wp_func.wait_msg, and stop on REQ_STOP or a raised
' abort_flag. After REQ_UNLOAD, the equipment loop walks states 17 and 18 by itself with S6F11
' events and SV writes. It then posts REQ_LOAD for the next cycle or, if an end reservation is
' set, sends WM_wp_end and stops. The host loop only reacts to S6F11 notifications.
Imports CyvaDor5x
Public Class WpUnload

    Dim fm As formMain
    Private Shared h_main As IntPtr
    Public eqid As Integer = 0
    Dim port As Integer
    Dim carid As String
    Dim car_class As CYVADOR.TCAR_INFO
    Dim wp_info As DshWpInfo
    Public trigEvent As System.Threading.AutoResetEvent
    Public Shared h_monitor As IntPtr
    Dim thread As Threading.Thread

    Public state As Integer = 0
    Public sub_state As Integer = 0
    Public trig_flag As Boolean = False
    Public abort_flag As Integer = 0
    Public stop_flag As Integer = 0
    Public msg_queue As New Queue(16)
    Public qmsg As DshWpInfo.DSH_WP_MSG
    Dim load_port_association_status As Integer
    ''' <summary>
    ''' Shared flag: 1 while a loop runs, and back to 0 when the loop exits normally.
    ''' </summary>
    Public Shared active_flag As Integer
    ''' <summary>
    ''' Written as 3 to SV 8206 at the close step and as 1 to SV 8199 at the carry-out step.
    ''' </summary>
    Private load_transfer_status As Integer
    Public Shared activated As Boolean = False
    ''' <summary>
    ''' Registers this instance as DshWpInfo.wp_unload. The port defaults to 1 until a REQ_UNLOAD
    ''' supplies one.
    ''' </summary>
    Public Sub New()
        Call set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        trigEvent = New System.Threading.AutoResetEvent(False)
        wp_info = New DshWpInfo
        qmsg = New DshWpInfo.DSH_WP_MSG
        DshWpInfo.wp_unload = Me
        port = 1
    End Sub
    Public Sub set_port(ByVal ptn As Integer)
        port = ptn

    End Sub
    Public Sub set_carid(ByVal carid As String)
        Me.carid = carid
    End Sub
    Private Sub set_state(ByVal st As Integer)
        state = st
        Call DshWpInfo.set_unload_state(st)

    End Sub
    ''' <summary>
    ''' Sets state 102 before the thread starts, so the first message is read there. stop_unload
    ''' relies on the thread created here.
    ''' </summary>
    Sub start_unload()
        eqid = DshWpInfo.eqid
        h_main = fm.Handle
        h_monitor = DshWpInfo.get_monitor_handle
        Call set_state(102)
        If fm.get_side = 0 Then
            thread = New System.Threading.Thread(AddressOf HOST_unload_thread)
        Else
            thread = New System.Threading.Thread(AddressOf EQ_unload_thread)
        End If
        thread.Start()
    End Sub
    ''' <summary>
    ''' Thread.Abort skips the loop's closing active_flag = 0.
    ''' </summary>
    Sub stop_unload()
        thread.Abort()
    End Sub
    ''' <summary>
    ''' Logs the text, raises the flag and signals the event, so the loop ends after the current
    ''' Select.
    ''' </summary>
    Private Sub error_abort(ByVal err_str As String)
        Call OutLog(err_str)
        abort_flag = 1
        trigEvent.Set()
    End Sub

    ''' <summary>
    ''' Equipment-side unload loop: a single REQ_UNLOAD drives it through states 17 and 18 without
    ''' further messages.
    ''' </summary>
    Private Sub EQ_unload_thread()
        active_flag = 1
        Dim ret As Integer = 0
        state = 102
        sub_state = 0
        Dim immed As Integer = 0    '処理の即時実行フラグ1:immed exec=0
        car_class = New CYVADOR.TCAR_INFO
        While abort_flag = 0
            '-------- wait msg
            If immed = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                ' REQ_STOP is treated like an abort; the stored state is left as it is. A pass run
                ' through immed skips this check.
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If
                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Threading.Thread.Sleep(100)
            End If

            immed = 0
            state = DshWpInfo.get_unload_state
            Select Case state
                '-------------------------------------------- id=102
                Case 102
                    ' Only REQ_UNLOAD leaves state 102. The carrier id and port are taken from
                    ' DshWpInfo at this point.
                    If qmsg.code = DshWpInfo.REQ_UNLOAD Then
                        port = DshWpInfo.v_portid
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 1, 0)
                        carid = DshWpInfo.get_carid
                        port = DshWpInfo.get_port
                        Call Me.send_monitor_pt_dock("", carid, "")
                        Call Me.set_state(17)
                        Call Me.disp_state("  FOUPｸﾛｰｽﾞ完了, 搬出待ち")
                        immed = 1
                    End If
                    '----------------------------------------------------------- id=17
                Case 17
                    ' Three events go out in order, and the first failure ends the thread. SV 8206
                    ' gets 3 only after all three succeed.
                    Call Me.send_monitor_msg(wm_msg.WM_btnCloseFoup, 0)
                    ret = Me.send_s6f11_wait(15828UI)  '============== CE_CloseFoup
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_CloseFoup")
                        Exit Select
                    End If
                    ret = Me.send_s6f11_wait(15829UI)  '============== CE_CarComplete
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_CarComplete")
                        Exit Select
                    End If


                    ret = Me.send_s6f11_wait(15856UI)  '============== CE_ReadyToUnload
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_ReadyToUnload")
                        Exit Select
                    End If


                    load_transfer_status = 3
                    Call CYVADOR.EngAPI.M_SV.set_value(8206UI, load_transfer_status)

                    Call Me.set_state(18)
                    Call Me.disp_state(" 搬出開始")
                    immed = 1

                Case 18
                    ' SV 8199 is set before the first event, and SV 8204 gets 0 before the third,
                    ' so each event goes out with the value already stored.
                    Call Me.send_monitor_msg(wm_msg.WM_btnUnload, 0)
                    Call Me.send_monitor_pt_dock(carid, "", "")

                    load_transfer_status = 1
                    Call CYVADOR.EngAPI.M_SV.set_value(8199UI, load_transfer_status)
                    ret = Me.send_s6f11_wait(15792UI) '============== CE_LoadTransferBlocked
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_LoadTransferBlocked")
                        Exit Select
                    End If

                    ret = Me.send_s6f11_wait(15858UI)
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_MaterialRemoved")
                        Exit Select
                    End If


                    '************** S6F11  CE_LoadNotAssociate  ***************************
                    load_port_association_status = 0
                    Call CYVADOR.EngAPI.M_SV.set_value(8204UI, load_port_association_status)

                    ret = Me.send_s6f11_wait(15861UI)
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_LoadNotAssociated")
                        Exit Select
                    End If

                    '---- cycle time disp
                    Call WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)
                    Call Me.send_monitor_pt_dock("", "", "")
                    Call Me.disp_cycle_time()
                    Call Me.disp_state(" 搬出完了, Ready to load")
                    ' State returns to 102 before REQ_LOAD is posted, so the loop can accept the
                    ' next REQ_UNLOAD.
                    Call Me.set_state(102)
                    Call WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 0, 0)
                    ' A non-zero end reservation ends the run instead: the main form gets
                    ' WM_wp_end and the thread leaves with state 102 stored.
                    If DshWpInfo.get_end_reservation = 0 Then
                        Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, Nothing, Nothing)
                    Else
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_wp_end, 0, 0)  'finish
                        abort_flag = 1
                        Exit Select
                    End If
            End Select
            '---------------- end select
        End While

        active_flag = 0
    End Sub

    ''' <summary>
    ''' Host-side unload loop: it waits for S6F11 notifications and only updates SVs and the
    ''' monitor. It never sends an event itself.
    ''' </summary>
    Private Sub HOST_unload_thread()
        Call WP_MSG.setup_unload_ce_wp_tab()
        active_flag = 1
        Dim ret As Integer = 0
        state = 102
        sub_state = 0
        Dim immed As Integer = 0    '処理の即時実行フラグ1:immed exec=0
        car_class = New CYVADOR.TCAR_INFO
        While abort_flag = 0
            '-------- wait msg
            If immed = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If
                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Threading.Thread.Sleep(100)
            End If

            immed = 0
            state = DshWpInfo.get_unload_state
            Select Case state
                '-------------------------------------------- id=102
                Case 102
                    ' On REQ_UNLOAD this loop updates the lamp and monitor but keeps state 102.
                    ' Moving to 17 has to come through DshWpInfo.
                    If qmsg.code = DshWpInfo.REQ_UNLOAD Then
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 1, 0)
                        carid = DshWpInfo.get_carid
                        port = DshWpInfo.get_port
                        Call Me.send_monitor_pt_dock("", carid, "")
                        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)
                    End If

                Case 17
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち")
                        Call Me.send_monitor_msg(wm_msg.WM_btnCloseFoup, 0)
                        ' Writes the same value 3 to SV 8206 that the equipment loop writes at the
                        ' close step.
                        Dim tr_state As Integer = 3
                        Call CYVADOR.EngAPI.M_SV.set_value(8206UI, tr_state)
                    End If

                Case 18
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.disp_state(" 搬出開始")
                        Call Me.send_monitor_msg(wm_msg.WM_btnUnload, 0)
                        Call Me.send_monitor_pt_dock(carid, "", "")
                        load_transfer_status = 1
                        Call CYVADOR.EngAPI.M_SV.set_value(8199UI, load_transfer_status)
                    End If

                ' State 19 exists only in this loop. It posts REQ_LOAD with no end-reservation
                ' check, so the host side always starts another load.
                Case 19
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        '************** S6F11  CE_LoadNotAssociate  ***************************
                        load_port_association_status = 0
                        Call CYVADOR.EngAPI.M_SV.set_value(8204UI, load_port_association_status)
                        '---- cycle time disp
                        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)
                        Call Me.send_monitor_pt_dock("", "", "")
                        Call Me.disp_cycle_time()
                        Call Me.disp_state(" 搬出完了, Ready to load")
                        Call Me.set_state(102)
                        Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, Nothing, Nothing)
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 0, 0)
                    End If

            End Select
            '---------------- end select
        End While
        active_flag = 0
    End Sub
    ''' <summary>
    ''' Returns 0 only when the send returns 0 and the value it fills into stream is 0. Otherwise it
    ''' returns the first non-zero of the two. The TCE_INFO is used only for its name in the log and
    ''' is disposed before returning.
    ''' </summary>
    Private Function send_s6f11_wait(ByVal ceid As UInt32) As Integer
        Dim stream As Integer = 0
        Dim ret As Integer
        Dim eq_name As New CYVADOR.TCE_INFO(ceid)
        Dim class_send As New CYVADOR.class_SendS6F11

        ret = class_send.SendS6F11_wait(ceid, stream)
        If ret = 0 Then
            ret = stream
        End If
        If ret = 0 Then
            Call OutLog("  s6f11 ceid=" & ceid.ToString & "  " & eq_name.name)
        Else
            Call OutLog("  s6f11 send error ei=" & ret.ToString & " ceid=" & ceid.ToString & "  " & eq_name.name)
        End If
        eq_name.Dispose()
        send_s6f11_wait = ret
    End Function
#Region "WM_FUNC"
    ''' <summary>
    ''' Sends the integer as wParam with lParam 0.
    ''' </summary>
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As Integer)
        Call WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub
    ''' <summary>
    ''' Sends the three texts in the order pt, dock, work, with the port field as lParam. Each ANSI
    ''' buffer is freed as soon as its synchronous SendMessage returns.
    ''' </summary>
    Private Sub send_monitor_pt_dock(ByVal pt_txt As String, ByVal dock_txt As String, ByVal work_txt As String)
        Dim i_port As Integer
        Dim p_addr As IntPtr
        i_port = DshWpInfo.get_port
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(pt_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(dock_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(work_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
    End Sub
    ''' <summary>
    ''' Skips the update while the monitor state equals DshWpInfo.SOPE_INACTIVE.
    ''' </summary>
    Private Sub disp_state(ByVal str As String)
        If DshWpInfo.get_monitor_state = DshWpInfo.SOPE_INACTIVE Then
            Exit Sub
        End If
        Dim p_addr As IntPtr
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str)   'step info
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_state, p_addr, 0)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
    End Sub
    ''' <summary>
    ''' Sends the fixed text "0" as the cycle time. It then bumps the shared count through DshWpInfo
    ''' and sends the value get_wp_count returns as wParam.
    ''' </summary>
    Private Sub disp_cycle_time()

        Dim p_addr As IntPtr
        Dim str As String = "0"
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str)   'time info
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_cycle_time, p_addr, 0)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
        Call [DshWpInfo].bump_wp_count()
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_wp_count, [DshWpInfo].get_wp_count, 0)

    End Sub
#End Region
    ''' <summary>
    ''' Adds a line feed and logs through the shared main form instance.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub

End Class
