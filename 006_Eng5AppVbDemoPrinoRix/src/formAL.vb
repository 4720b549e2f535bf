' Drives the engine's alarm (S5) functions from one window. It lists alarm ids into cbId, reads
' one alarm's attributes, sends S5F3 and S5F5 requests and S5F1 alarm reports, and can repeat S5F1
' over every id on a timer. Each send follows fm.get_send_mode(): SEND passes a Shared callback
' delegate, while wait mode blocks for the reply, in a worker thread for S5F1. Callbacks and the
' thread reach the UI only through Shared counters and a SendMessage to h_alarm, which WndProc
' turns into a count update. Handlers that read attributes call get_id first, so obj_info matches
' the current selection.
Imports System.Threading
Imports CYVADOR
Imports ElriVan

Public Partial Class formAL
    ''' <summary>
    ''' The callback delegates are created once and reused by every send. They are Shared, so the
    ''' methods they point to are Shared too and can reach only Shared state.
    ''' </summary>
    Private Shared cback_s5f3 As class_CALLBACK.callback_S5F4 = New class_CALLBACK.callback_S5F4(AddressOf callback_S5F3)
    Private Shared cback_s5f5 As class_CALLBACK.callback_S5F6 = New class_CALLBACK.callback_S5F6(AddressOf callback_S5F5)
    ''' <summary>
    ''' Set to 1 when an S5F1 completes with status 0, in callback_s5f1 or s5f1_thread. timer1_Tick
    ''' sends the next report only while it is 1, and clears it before sending.
    ''' </summary>
    Private Shared s5f1_end_flag As Integer = 0
    Private Shared s5f1_count As Integer = 0
    Private Shared s5f1_loop_flag As Integer = 0 ' 1:s5f1 cont mode
    ''' <summary>
    ''' al_flag is Shared because s5f1_thread reads it after btnNAlarm_Click has already returned.
    ''' </summary>
    Private Shared al_flag As Integer = 0
    Private Shared cback_s5f1 As class_CALLBACK.callback_S5F2 = New class_CALLBACK.callback_S5F2(AddressOf callback_s5f1)
    Private Const MAX_ID As Integer = 256
    Public eqid As Integer
    Private fm As formMain
    ''' <summary>
    ''' id_list and name_list are parallel arrays, filled by get_id_name_list up to MAX_ID entries.
    ''' cbId's items follow the same order, so cbId.SelectedIndex indexes both.
    ''' </summary>
    Private id_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    Private id_count As Integer
    Private index As Integer = 0
    Private obj_info As TAL_INFO
    ''' <summary>
    ''' Holds the ALIDs gathered by btnAdd for the next S5F5. index counts the filled entries, and
    ''' btnReset sets it back to 0.
    ''' </summary>
    Private alid_list As UInteger() = New UInteger(127) {}
    ''' <summary>
    ''' Window handle saved in Load, so the Shared callbacks and the worker thread can notify this
    ''' form through SendMessage.
    ''' </summary>
    Private Shared h_alarm As IntPtr
    ''' <summary>
    ''' Reply list for the wait-mode S5F5. It is replaced on every btnS5F5 click and cleared after
    ''' it is shown.
    ''' </summary>
    Private Shared rsp_class As TAL_S5F6_LIST
    Private f_dgv As formDgv = Nothing
    Public Sub New()
        InitializeComponent()
    End Sub
    
    Private Sub formAL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Top = 0
        fm = formMain.fm
        h_alarm = Me.Handle
        Me.Left = fm.Left + fm.Width
        ' When ck_equip returns True, only the S5F1 group stays usable. Otherwise the S5F1 group
        ' is disabled and the S5F3 and S5F5 groups stay usable.
        If fm.ck_equip() = True Then
            gbS5F5.Enabled = False
            gbS5F3.Enabled = False
        Else
            gbS5F1.Enabled = False
        End If
        cbTarget.SelectedIndex = 0
        ' SelectedIndex is used directly as the value sent, so these defaults mean enabled = 1 and
        ' al_flag = 1.
        cbOnOff.SelectedIndex = 1
        cbAlFlag.SelectedIndex = 1
        id_count = EngAPI.M_AL.get_id_name_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        ' With no ids, cbId is left without a selection, and every handler that calls get_id needs
        ' one.
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
    End Sub
    
    Private Sub formAL_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        timer1.Enabled = False
        class_formid.fAL = Nothing
        fm.btnAl.Enabled = True
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_AL)
    End Sub
    
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
    
    ''' <summary>
    ''' Maps the cbId selection to its ALID and builds a TAL_INFO for it in obj_info, which the
    ''' calling handler then reads. A selection is required, because SelectedIndex -1 lies outside
    ''' id_list.
    ''' </summary>
    Private Function get_id() As UInteger
        Dim pid As UInteger
        pid = id_list(cbId.SelectedIndex)
        obj_info = New TAL_INFO(pid)
        Return pid
    End Function
    
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        Dim id As UInteger
        Dim count As Integer
        Dim i As Integer
        id = get_id()
        ' Reloads both arrays from the engine, so the log shows the current list even if it
        ' changed since Load. cbId itself is not refilled.
        count = EngAPI.M_AL.get_id_name_list(id_list, name_list, MAX_ID)
        OutLog("----- ALID List -----")
        For i = 0 To count - 1
            OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i).ToString().PadLeft(5) & " " & name_list(i) & vbLf)
        Next
    End Sub
    
    Private Sub btnName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnName.Click
        Dim id As UInteger
        id = get_id()
        OutLog(" id=" & id.ToString().PadLeft(5) & "  name = " & obj_info.name)
    End Sub
    
    Private Sub btnSetEnable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetEnable.Click
        Dim id As UInteger
        Dim val As Integer
        OutLog("----- aled set (on/off) -----")
        id = get_id()
        ' The on/off combo index is the value passed: 1 is logged as ON, and any other value as
        ' OFF.
        val = cbOnOff.SelectedIndex
        EngAPI.M_AL.set_enabled(id, val)
        If val = 1 Then
            OutLog("    ON")
        Else
            OutLog("    OFF")
        End If
    End Sub
    
    Private Sub btnGetEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetEnabled.Click
        Dim id As UInteger
        Dim str As String
        OutLog("----- aled get (on/off) -----")
        id = get_id()
        If obj_info.enabled = 1 Then
            str = "    ON"
        Else
            str = "    OFF"
        End If
        OutLog(str)
    End Sub
    
    Private Sub btnAlcd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlcd.Click
        Dim id As UInteger
        id = get_id()
        OutLog("    alcd = " & obj_info.alcd.ToString())
    End Sub
    
    Private Sub btnAltx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAltx.Click
        Dim id As UInteger
        id = get_id()
        OutLog("   altx = " & obj_info.altx)
    End Sub
    
    Private Sub btnCeOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCeOn.Click
        Dim id As UInteger
        id = get_id()
        ' &HFFFFFFFF marks an alarm with no CEID for this transition, and is logged as (none).
        If obj_info.ceid_on = &HffffffffUI Then
            OutLog("    ceon = (none)")
        Else
            OutLog("    ceon  = " & obj_info.ceid_on.ToString().PadLeft(5))
        End If
    End Sub
    
    Private Sub btnCeOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCeOff.Click
        Dim id As UInteger
        id = get_id()
        If obj_info.ceid_off = &HffffffffUI Then
            OutLog("    ceoff = (none)")
        Else
            OutLog("    ceoff = " & obj_info.ceid_off.ToString().PadLeft(5))
        End If
    End Sub
    
    '****************************************************
    'S5F3
    '****************************************************
    Private Sub btnS5F3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS5F3.Click
        Dim ei As Integer
        Dim s5f3_class As class_SendS5F3 = New class_SendS5F3()
        Dim s5f3_info As TAL_S5F3_INFO = New TAL_S5F3_INFO()
        s5f3_info.enabled = cbOnOff.SelectedIndex
        ' With target index 0, the selected ALID is added to the request. With any other target,
        ' no id is added.
        If cbTarget.SelectedIndex = 0 Then
            s5f3_info.id += id_list(cbId.SelectedIndex)
            s5f3_info.enabled = cbOnOff.SelectedIndex
        End If
        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ' 503 is passed as upara, and the reply arrives later in callback_S5F3 through
            ' cback_s5f3.
            ei = s5f3_class.SendS5F3(s5f3_info, cback_s5f3, 503)
            OutLog("  s5f3_class.send_s5f3() ei = " & ei.ToString())
        Else
            Dim ackc5 As Integer = 0
            ' Blocks the UI thread until the reply arrives. ackc5 is logged only when ei is 0.
            ei = s5f3_class.SendS5F3_wait(s5f3_info, ackc5)
            OutLog("  s5f3 send_wait() ei = " & ei.ToString())
            If ei = 0 Then
                OutLog("     ackc5 = " & ackc5.ToString())
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Logs the S5F4 result, printing ackc5 only for end_status 0.
    ''' </summary>
    Private Shared Function callback_S5F3(ByVal end_status As Integer, ByVal ackc5 As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s5f3 Callback() end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            DshLog.log("     ackc5 = " & ackc5.ToString() & vbLf)
        End If
        Return 0
    End Function
    
    ' ---- S5F5 -----
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        lstAlid.Items.Clear()
        index = 0
    End Sub
    
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Dim id As UInteger
        id = get_id()
        ' Adds the name to lstAlid and the ALID to alid_list at the same position, so the list box
        ' and the array stay in step.
        lstAlid.Items.Add(name_list(cbId.SelectedIndex))
        alid_list(index) = id
        index += 1
    End Sub
    
    Private Sub btnS5F5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS5F5.Click
        Dim ei As Integer
        Dim i As Integer
        Dim s5f5_info As TAL_S5F5_INFO = New TAL_S5F5_INFO()
        rsp_class = New TAL_S5F6_LIST()
        Dim s5f5_class As class_SendS5F5 = New class_SendS5F5()
        ' Copies the first index gathered ALIDs into the request. If none were added, the request
        ' carries no ids.
        For i = 0 To index - 1
            s5f5_info.id += alid_list(i)
        Next
        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ' The S5F6 reply goes to callback_S5F5, which displays it and clears it. rsp_class is
            ' not used on this path.
            ei = s5f5_class.SendS5F5(s5f5_info, cback_s5f5, 505)
        Else
            ' In wait mode the reply is filled into rsp_class, displayed only when ei is 0, and
            ' cleared in either case.
            ei = s5f5_class.SendS5F5_wait(s5f5_info, rsp_class)
            If ei = 0 Then
                OutLog("  S5F5 send_wait() ei = " & ei.ToString() & vbLf)
                If ei = 0 Then
                    disp_alarm.disp_DshAlarmList(rsp_class)
                End If
            End If
            rsp_class.clear()
        End If
    End Sub
    
    ''' <summary>
    ''' Logs the status and the upara it receives, shows the S5F6 alarm list only for end_status 0,
    ''' and clears rsp_info in every case.
    ''' </summary>
    Private Shared Function callback_S5F5(ByVal end_status As Integer, ByVal rsp_info As TAL_S5F6_LIST, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S5F5 Callback() end_status = " & end_status.ToString() & vbLf)
        DshLog.log("    upara = " & upara.ToString() & vbLf)
        If end_status = 0 Then
            disp_alarm.disp_DshAlarmList(rsp_info)
        End If
        rsp_info.clear()
        Return 0
    End Function
    
    '****************************************************
    'ｱﾗｰﾑ通知
    '****************************************************
    Private Sub btnNAlarm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNAlarm.Click
        Dim id As UInteger
        Dim val As Integer
        ' Reads the id straight from id_list without calling get_id, so obj_info is not rebuilt
        ' here.
        id = id_list(cbId.SelectedIndex)
        al_flag = cbAlFlag.SelectedIndex ' 0:ﾌｸｷｭ, 1:ﾊｯｾｲ
        ' Wait mode runs in a new thread, so the UI thread is not held during the wait. The thread
        ' receives the ALID as its Object argument.
        If fm.get_send_mode() = COMMON_SEND_MODE.SEND_WAIT Then
            Dim thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf s5f1_thread))
            thread.Start(id)
        Else
            Dim sVal As String
            If al_flag = 0 Then
                sVal = "alarm OFF"
            Else
                sVal = "alarm ON"
            End If
            Dim s5f1_class As class_SendS5F1 = New class_SendS5F1()
            ' Only SEND mode sends in this branch. The logged ei is the immediate return value,
            ' and completion arrives later through callback_s5f1.
            If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
                val = s5f1_class.SendS5F1(id, al_flag, cback_s5f1, 501)
                OutLog("  send_s5f1() alid=" & id.ToString() & "  " & sVal & vbLf)
                OutLog("    " & name_list(cbId.SelectedIndex))
                OutLog("  ei = " & val.ToString())
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Worker for wait-mode S5F1. It looks up the alarm in the engine to get its name, and logs and
    ''' returns if the lookup fails; otherwise it sends and waits. When ei is 0 it marks completion,
    ''' increments s5f1_count, and calls SendMessage so WndProc updates txtS5F1Count on the UI
    ''' thread.
    ''' </summary>
    Private Sub s5f1_thread(ByVal para As Object)
        Dim id As UInteger
        Dim val As Integer
        Dim upara As Integer
        Dim obj_info As TAL_INFO = New TAL_INFO()
        id = Convert.ToUInt32(para)
        val = EngAPI.M_AL.[get](id, obj_info)
        If val < 0 Then
            OutLog("alid =" & id.ToString() & " not found")
            Return
        Else
            upara = 0
            Dim s5f1_class As class_SendS5F1 = New class_SendS5F1()
            val = s5f1_class.SendS5F1_wait(id, al_flag, upara)
            OutLog("  S5F1 send_wait() alid=" & id.ToString() & "  " & obj_info.name)
            If al_flag = 0 Then
                OutLog("    alarm OFF")
            Else
                OutLog("    alarm ON")
            End If
            OutLog("    ei = " & val.ToString())
            If val = 0 Then
                s5f1_end_flag = 1
                s5f1_count += 1
                WinAPI.SendMessage(h_alarm, wm_msg.WM_s5f1_count, 0, 0)
            End If
            obj_info.Dispose()
        End If
    End Sub
    
    ''' <summary>
    ''' SEND-mode completion. For end_status 0 it marks the send finished for the timer loop, counts
    ''' it and asks WndProc to show the count. For any other status the flag stays 0.
    ''' </summary>
    Private Shared Function callback_s5f1(ByVal end_status As Integer, ByVal alid As UInteger, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_s5f1 callback() end_status = " & end_status.ToString() & vbCrLf)
        If end_status = 0 Then
            s5f1_end_flag = 1
            s5f1_count += 1
            WinAPI.SendMessage(h_alarm, wm_msg.WM_s5f1_count, 0, 0)
        Else
        End If
        Return 0
    End Function
    
    ''' <summary>
    ''' Toggles repeat mode. Starting resets the count and sets s5f1_end_flag to 1, so the first
    ''' tick sends at once. Stopping only disables the timer.
    ''' </summary>
    Private Sub btnContS5F1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContS5F1.Click
        If s5f1_loop_flag = 1 Then
            timer1.Enabled = False
            s5f1_loop_flag = 0
            btnContS5F1.Text = "連続送信開始"
        Else
            s5f1_count = 0
            txtS5F1Count.Text = s5f1_count.ToString()
            btnContS5F1.Text = "連続送信停止"
            s5f1_loop_flag = 1
            s5f1_end_flag = 1
            timer1.Interval = 100
            timer1.Enabled = True
        End If
    End Sub
    
    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer1.Tick
        Dim id As UInteger
        ' A tick sends only after the previous report has completed, so at most one repeated S5F1
        ' is outstanding. After a failed send the flag stays 0, and ticks do nothing until repeat
        ' mode is started again.
        If s5f1_end_flag = 1 AndAlso s5f1_loop_flag = 1 Then
            s5f1_end_flag = 0
            ' Steps through the ids in a cycle: with id_count 3, index 2 wraps to 0 and index 0
            ' moves to 1. Setting SelectedIndex also runs cbId_SelectedIndexChanged, which
            ' refreshes obj_info and the text boxes.
            If cbId.SelectedIndex >= (id_count - 1) Then
                cbId.SelectedIndex = 0
            Else
                cbId.SelectedIndex += 1
            End If
            id = id_list(cbId.SelectedIndex)
            btnNAlarm_Click(sender, e)
        End If
    End Sub
    
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 3009 re-enables the buttons locked by btnShowDgv_Click and drops the f_dgv
        ' reference. The count message copies s5f1_count into the text box on the UI thread.
        Select Case m.Msg
            Case 3009
                btnNAlarm.Enabled = True
                btnShowDgv.Enabled = True
                f_dgv = Nothing
            Case wm_msg.WM_s5f1_count
                txtS5F1Count.Text = s5f1_count.ToString()
        End Select
        MyBase.WndProc(m)
    End Sub
    
    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        Dim id As UInteger
        id = get_id()
        disp_info()
    End Sub
    
    ''' <summary>
    ''' Shows the alarm code, and the alarm text in quotes, from obj_info, so get_id must have run
    ''' first.
    ''' </summary>
    Private Sub disp_info()
        txtAlcd.Text = obj_info.alcd.ToString()
        txtAltx.Text = """"c & obj_info.altx & """"c
    End Sub
    
    ''' <summary>
    ''' Opens one grid window at a time: the button stays disabled until message 3009 arrives in
    ''' WndProc.
    ''' </summary>
    Private Sub btnShowDgv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv()
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_AL)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
    
    Private Sub post_closing()
        ' Sets close_flag on the grid window opened by btnShowDgv_Click, if it is still
        ' referenced.
        If f_dgv IsNot Nothing Then
            f_dgv.close_flag = 1
        End If
    End Sub
    
    ''' <summary>
    ''' Builds a two-entry S5F6 list locally from one s5f6_info instance, whose fields are changed
    ''' between the two += calls.
    ''' </summary>
    Private Sub button1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim al_s5f6_list As TAL_S5F6_LIST = New TAL_S5F6_LIST()
        Dim s5f6_info As TAL_S5F6_INFO = New TAL_S5F6_INFO()
        s5f6_info.alcd = 10
        s5f6_info.altx = "12345678901234567890"
        s5f6_info.alid = 100
        al_s5f6_list.list += s5f6_info
        s5f6_info.alcd = 19
        s5f6_info.altx = "22345678901234567890"
        s5f6_info.alid = 101
        al_s5f6_list.list += s5f6_info
    End Sub
    
End Class
