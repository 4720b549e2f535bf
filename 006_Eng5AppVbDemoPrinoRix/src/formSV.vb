' A Windows form for inspecting and editing the status variables an equipment engine keeps, and
' for sending HSMS S1F3 and S1F11 requests built from a user-chosen id list. Picking an id in cbId
' reloads sv_class through get_id, and almost every button handler reloads it the same way before
' reading its name, format, limits, units or value, or writing a new value back through
' EngAPI.M_SV. Sends run either asynchronously, replying through Shared callbacks, or by waiting
' for the reply, depending on the main form's send mode. In continuous mode a timer fires each
' send, and a completed send posts a private window message whose WndProc handling updates the
' counter and sets ready_flag so the next tick may send again.
Option Strict Off
Option Explicit On

Imports CYVADOR
Imports DshDgvLib64.DshDgvLib
Imports System.Runtime.InteropServices
Imports System.Security.Permissions


Public Class formSV

    ''' <summary>
    ''' Main form, taken from formMain.fm on load; it is used for placement, the equipment check,
    ''' the send mode and re-enabling its btnSv on close.
    ''' </summary>
    Private fm As formMain

    ''' <summary>
    ''' Number of entries get_id_name_list filled; combo box index i maps to id_list(i) and
    ''' name_list(i), which are parallel arrays of MAX_ID slots.
    ''' </summary>
    Dim id_count As Integer
    Const MAX_ID As Integer = 4096
    Dim id_list(MAX_ID - 1) As UInt32
    Dim name_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Info for the currently selected variable; get_id disposes it and replaces it with a fresh
    ''' TV_INFO on every call, so handlers always read engine state as of the click.
    ''' </summary>
    Dim sv_class As New TV_INFO
    ''' <summary>
    ''' All-ones sentinel returned by get_id when the engine reports the variable as invalid.
    ''' </summary>
    Dim UNDEFID As UInt32 = &HFFFFFFFFUI

    ''' <summary>
    ''' Ids queued by btnAdd for S1F3/S1F11 requests; Shared, so the queue outlives one instance of
    ''' the form until btnReset sets the count to 0.
    ''' </summary>
    Private Shared vid_count As Integer = 0
    Private Shared vid_list(4096 - 1) As UInt32

    'callback fuction
    Private Shared cback_s1f3 As New class_CALLBACK.callback_S1F4(AddressOf callback_S1F3)
    ''' <summary>
    ''' 1 means the previous send has completed and the next timer tick may send; the timer clears
    ''' it before sending, and WndProc, btnCont and callback_S1F11 set it again.
    ''' </summary>
    Private Shared ready_flag As Integer = 0
    ''' <summary>
    ''' 1 while continuous sending is on; only btnCont changes it.
    ''' </summary>
    Private Shared cont_flag As Integer = 0
    ''' <summary>
    ''' Completed sends in continuous mode, shown in txtCount when WndProc receives WM_s1fx_count.
    ''' </summary>
    Private Shared send_count As Integer = 0
    ''' <summary>
    ''' Held in a Shared field, like cback_s1f3, so the delegate stays referenced for as long as the
    ''' type is loaded, not only during the send call.
    ''' </summary>
    Private Shared cback_s1f11 As New class_CALLBACK.callback_S1F12(AddressOf callback_S1F11)


    ''' <summary>
    ''' Handle and instance recorded on load so the Shared callbacks can message this window and
    ''' read its timer.
    ''' </summary>
    Private Shared h_this As IntPtr
    Private Shared fsv As formSV

    ''' <summary>
    ''' Records the shared references, places the form beside the main form, disables the S1Fx group
    ''' when fm.ck_equip() is true, and fills cbId with the variable names.
    ''' </summary>
    Private Sub formSV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fsv = Me
        fm = formMain.fm
        h_this = Me.Handle

        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        If (fm.ck_equip()) Then
            gbS1Fx.Enabled = (False)
        End If

        ' Fills id_list and name_list with at most MAX_ID entries and returns how many were
        ' filled.
        id_count = EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If (0 < id_count) Then
            For i As Integer = 0 To (id_count - 1)
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = (0)
        End If
        cbSelMsg.SelectedIndex = 0
        ' The text of the chosen interval item is parsed by btnCont as the timer interval in
        ' milliseconds.
        cbInterval.SelectedIndex = 1

        If (0 < id_count) Then refresh_val()

    End Sub

    ''' <summary>
    ''' Disposes the current variable info, flags any open grid form to close, stops the timer and
    ''' releases this form's registration in the shared form tables.
    ''' </summary>
    Private Sub formSV_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        sv_class.Dispose()

        Me.post_closing()
        timer1.Enabled = False
        class_formid.fSV = Nothing
        fm.btnSv.Enabled = True
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_SV)

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Same as get_id, but also logs the fetched variable's name and vid when it is valid.
    ''' </summary>
    Private Function get_idx() As UInt32

        Dim idx As UInt32
        idx = Me.get_id()
        If (idx <> Me.UNDEFID) Then
            Me.OutLog("  vid : " & sv_class.name & " (" & sv_class.vid.ToString() & ")")
        End If
        Return idx
    End Function

    ''' <summary>
    ''' Needs a selected item in cbId, since its index is used directly into id_list. Validity is
    ''' judged from sv_class.valid after the engine fills it; the status returned by get is not
    ''' checked.
    ''' </summary>
    Private Function get_id() As UInt32
        If (sv_class IsNot Nothing) Then
            sv_class.Dispose()
        End If
        sv_class = New TV_INFO
        Dim sts As Integer

        Dim id As UInt32 = Me.id_list(cbId.SelectedIndex)
        sts = EngAPI.M_SV.get(id, sv_class)
        If (sv_class.valid = False) Then
            Me.OutLog("!! svid invalid")
            Return Me.UNDEFID
        End If
        Return id
    End Function

    ''' <summary>
    ''' Refreshes id_list/name_list and logs each entry; for i=7 and id 1001 the line reads "    7.
    ''' =  1001 name", the index padded to 3 characters and the id to 5.
    ''' </summary>
    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        Me.OutLog("----- SVID List -----")

        Dim idx_sts As UInt32 = get_idx()
        Dim cnt As Integer = EngAPI.M_SV.get_id_name_list(id_list, name_list, MAX_ID)
        Dim i As Integer = 0
        While (i < cnt)
            Me.OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i).ToString().PadLeft(5) & " " & name_list(i) & vbCrLf)
            i = i + 1
        End While
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAll.Click
        Dim idx_sts As UInt32 = get_idx()
        disp_v_info.disp_class_SV(sv_class)
    End Sub

    Private Sub btnGetName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetName.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        If (Me.sv_class.valid = False) Then
            Return
        End If
        Me.OutLog("    vname = " & sv_class.name)
    End Sub

    ''' <summary>
    ''' Converts the text to a native buffer in the variable's format, lets the local TV_INFO accept
    ''' or reject it (negative status), and only then writes it to the engine under the selected id;
    ''' the buffer is freed on both paths.
    ''' </summary>
    Private Sub btnSetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVal.Click
        Dim idx_sts As UInt32 = Me.get_idx()

        Dim txt As String = txtVal.Text
        Dim ptr As IntPtr
        Dim sts As Integer
        ptr = class_dsh_lib.StringToFormatData(txt, Me.sv_class.format)
        sts = sv_class.set_value(ptr)
        If (sts < 0) Then
            Me.OutLog("  !! set error")
            Marshal.FreeCoTaskMem(ptr)
            Return
        End If
        EngAPI.M_SV.set_value(idx_sts, ptr)
        Me.OutLog("  set OK")
        Marshal.FreeCoTaskMem(ptr)
    End Sub

    ''' <summary>
    ''' Formats the value by the variable's format; when the variable links other variables, their
    ''' ids are listed as well.
    ''' </summary>
    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        Dim idx_sts As UInt32 = Me.get_idx()

        Dim sts As Integer
        Dim s As String = ""
        sts = class_V_LIB.get_value_by_format(sv_class, s)
        Me.OutLog(s)
        If (0 < sv_class.link_v_count) Then
            Me.OutLog("      - LIST items - v count = " & sv_class.link_v_count.ToString())
            disp_v_info.disp_linked_var(sv_class.link_v_count, sv_class.link_vid_list, 0)
        End If
        Return
    End Sub

    ''' <summary>
    ''' nominal, min and max are native pointers, turned into text by the variable's format and
    ''' array size.
    ''' </summary>
    Private Sub btnGetNominal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNominal.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(sv_class.nominal, sv_class.format, sv_class.asize)
        Me.OutLog("    nominal = " & str)
    End Sub

    Private Sub btnGetMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMin.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(sv_class.min, sv_class.format, sv_class.asize)
        Me.OutLog("    min     = " & str)
    End Sub

    Private Sub btnGetMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMax.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(sv_class.max, sv_class.format, sv_class.asize)
        Me.OutLog("    max     = " & str)
    End Sub

    Private Sub btnGetFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFormat.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Me.OutLog("    vname = " & sv_class.name)
        Me.OutLog("    fmt   = " & HSMS.get_ic_name(sv_class.format))
    End Sub

    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArraySize.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Me.OutLog("    size    = " & sv_class.asize.ToString())
    End Sub

    ''' <summary>
    ''' check_value status: 0 means within limits, -2 below min, -3 above max; any other status is
    ''' logged as an id error. The converted buffer is freed afterwards in every case.
    ''' </summary>
    Private Sub btnCheckVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckVal.Click
        Dim idx_sts As UInt32 = Me.get_idx()

        Dim txt As String = txtVal.Text
        Dim ptr As IntPtr
        Dim sts As Integer
        ptr = class_dsh_lib.StringToFormatData(txt, Me.sv_class.format)
        sts = sv_class.check_value(ptr)
        If (sts = 0) Then
            Me.OutLog("        min >= val <= max")
        ElseIf (sts = -2) Then
            Me.OutLog("        min < val")
        ElseIf (sts = -3) Then
            Me.OutLog("        val > max")
        Else
            Me.OutLog("  !! id error")
        End If
        Marshal.FreeCoTaskMem(ptr)

    End Sub

    Private Sub btnGetUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetUnits.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        Me.OutLog("    units = " & sv_class.units)
    End Sub


    ''' <summary>
    ''' Only the count is reset; later adds overwrite vid_list from index 0.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        lstId.Items.Clear()
        vid_count = 0
    End Sub

    ''' <summary>
    ''' Appends the selected id; lstId and vid_list stay in step, growing by one per click.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim idx As UInt32 = id_list(cbId.SelectedIndex)
        lstId.Items.Add(cbId.Text)
        vid_list(vid_count) = idx
        vid_count = (vid_count + 1)
    End Sub

    ''' <summary>
    ''' Reply holder for wait mode; created new for each send and disposed once it is displayed.
    ''' </summary>
    Private rsp_info103 As TV_VALUE_LIST

    ''' <summary>
    ''' Private window message sent to this form after each completed continuous send; WndProc then
    ''' shows send_count and sets ready_flag.
    ''' </summary>
    Private Const WM_s1fx_count As Integer = &HBB8
    ''' <summary>
    ''' Copies the queued ids into the request; with vid_count 0, ReDim to -1 gives an empty array.
    ''' In SEND mode the call returns at once and callback_S1F3 receives the reply with upara 13;
    ''' otherwise it blocks until the reply, which is shown and disposed here.
    ''' </summary>
    Private Sub btnS1f3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1f3.Click
        Dim sts As Integer
        Dim v_idx As Integer

        Dim msg As New TVID_LIST
        msg.count = vid_count
        ReDim msg.id_list(vid_count - 1)
        For v_idx = 0 To (vid_count - 1)
            msg.id_list(v_idx) = vid_list(v_idx)
        Next

        'send_S1F3
        Dim send_class As New class_SendS1F3
        If (formMain.fm.get_send_mode = COMMON_SEND_MODE.SEND) Then
            sts = send_class.SendS1F3(msg, cback_s1f3, 13)
            Me.OutLog("  send_class.send_S1F3() ei = " & sts.ToString())
        Else
            rsp_info103 = New TV_VALUE_LIST
            sts = send_class.SendS1F3_wait(msg, Me.rsp_info103)
            Me.OutLog("  S1F3 send_wait() ei = " & sts.ToString())
            If (sts = 0) Then
                disp_v_info.disp_TV_VALUE_LIST("----- SV value list -----", Me.rsp_info103)
                Me.rsp_info103.Dispose()
                If (cont_flag = 1) Then
                    send_count = send_count + 1
                    ' SendMessage is synchronous, so txtCount and ready_flag are already updated
                    ' when this call returns.
                    WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared because it is bound to a Shared delegate. On a nonzero end_status nothing is posted,
    ''' so ready_flag stays 0 and the timer sends nothing more until continuous mode is stopped and
    ''' started again.
    ''' </summary>
    Private Shared Function callback_S1F3(ByVal end_status As Integer, ByVal rsp_info As TV_VALUE_LIST, ByVal upara As UInt32) As Integer
        DshLog.log("  ! send_class send_S1F3 Callback() end_status = " & end_status.ToString() & vbLf)
        DshLog.log("    upara = " & upara.ToString() & vbLf)
        If (end_status = 0) Then
            ' OK
            disp_v_info.disp_TV_VALUE_LIST("----- SV value list -----", rsp_info)
            rsp_info.Dispose()

            If (cont_flag = 1) Then
                send_count = send_count + 1
                WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0)
            End If
        Else
            'error
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same flow as btnS1f3 but for S1F11: the reply is a TSV_NAME_LIST and async sends carry upara
    ''' 111.
    ''' </summary>
    Private Sub btnS1F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1F11.Click
        Dim sts As Integer
        Dim v_idx As Integer

        Dim msg As New TVID_LIST
        msg.count = vid_count
        ReDim msg.id_list(vid_count - 1)
        For v_idx = 0 To (vid_count - 1)
            msg.id_list(v_idx) = vid_list(v_idx)
        Next

        'send_S1F11
        Dim send_class As New class_SendS1F11
        Dim v_list As New TSV_NAME_LIST
        If (formMain.fm.get_send_mode = COMMON_SEND_MODE.SEND) Then
            sts = send_class.SendS1F11(msg, cback_s1f11, 111)
            Me.OutLog("  send_class.send_S1F11() ei = " & sts.ToString())
        Else
            sts = send_class.SendS1F11_wait(msg, v_list)
            Me.OutLog("  S1F11 send_wait() ei = " & sts.ToString())
            If (sts = 0) Then
                disp_v_info.disp_TSV_NAME_LIST(v_list)
                v_list.Dispose()
                If (cont_flag = 1) Then
                    send_count = send_count + 1
                    WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike callback_S1F3, it counts the send when the form's timer is enabled rather than
    ''' checking cont_flag, sets ready_flag itself as well, and disposes the reply on every end
    ''' status.
    ''' </summary>
    Private Shared Function callback_S1F11(ByVal end_status As Integer, ByVal v_list As TSV_NAME_LIST, ByVal upara As UInt32) As Integer
        DshLog.log("  ! send_class send_S1F11 Callback() end_status = " & end_status.ToString() & vbLf)
        DshLog.log("    upara = " & upara.ToString() & vbLf)
        If (end_status = 0) Then
            'OK
            disp_v_info.disp_TSV_NAME_LIST(v_list)

            If (fsv.timer1.Enabled) Then
                send_count = send_count + 1
                WinAPI.SendMessage(h_this, WM_s1fx_count, 0, 0)
                ready_flag = 1
            End If
        Else
            'error
        End If
        v_list.Dispose()
        Return 0

    End Function

    ''' <summary>
    ''' Sends only when the previous send has completed; clearing ready_flag first makes later ticks
    ''' wait. With a 1000 ms interval and a 2500 ms reply, the ticks at 1000 and 2000 do nothing and
    ''' the next send goes at 3000. cbSelMsg index 0 selects S1F3, any other index S1F11.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        If (cont_flag = 1) Then
            If (ready_flag = 1) Then
                ready_flag = 0
                If (cbSelMsg.SelectedIndex = 0) Then
                    btnS1f3_Click(sender, e)
                Else
                    btnS1F11_Click(sender, e)
                End If
            Else
                'nop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starting resets the count and sets ready_flag to 1, so the first tick sends at once. A
    ''' non-numeric interval text makes Convert.ToInt32 throw before the timer is enabled. Stopping
    ''' clears both flags and the timer.
    ''' </summary>
    Private Sub btnCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCont.Click
        If (cont_flag = 0) Then
            send_count = 0
            txtCount.Text = send_count.ToString()
            cont_flag = 1
            Dim s As String = cbInterval.Text
            timer1.Interval = Convert.ToInt32(cbInterval.Text.Trim())
            timer1.Enabled = True
            btnCont.Text = "連続送信中 (停止で中断)"
            ready_flag = 1
        Else
            cont_flag = 0
            ready_flag = 0
            timer1.Enabled = False
            btnCont.Text = "連続送信開始"

        End If
    End Sub

    ''' <summary>
    ''' Message 3009 re-enables btnShowDgv and drops the grid form reference; every message is still
    ''' passed on to the base WndProc.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        If (m.Msg = 3009) Then
            Me.btnShowDgv.Enabled = True
            Me.f_dgv = Nothing
        ElseIf (m.Msg = WM_s1fx_count) Then
            Me.txtCount.Text = send_count.ToString()
            ready_flag = 1
        Else
            'nop
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    ''' <summary>
    ''' Reloads the selected variable and shows its value in txtVal; an invalid variable leaves
    ''' txtVal unchanged.
    ''' </summary>
    Private Sub refresh_val()
        Dim idx_sts As UInt32 = Me.get_id()
        If (idx_sts = Me.UNDEFID) Then
            Return
        End If
        txtVal.Text = class_dsh_lib.ptr_to_string_by_format(sv_class.value, sv_class.format)
    End Sub

    ''' <summary>
    ''' Opens the grid form for SVs with this form as caller; the button stays disabled until
    ''' message 3009 arrives.
    ''' </summary>
    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_SV)
        btnShowDgv.Enabled = (False)
        f_dgv.Show()
    End Sub

    ''' <summary>
    ''' Only sets the grid form's close_flag; the grid form is not closed from here.
    ''' </summary>
    Private Sub post_closing()
        If (f_dgv IsNot Nothing) Then
            f_dgv.close_flag = 1
        End If
    End Sub

    Private Sub btnGetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArrayVal.Click
        Dim idx_sts As UInt32 = Me.get_idx()
        If (Me.sv_class.valid = False) Then
            Return
        End If
        get_array_value_by_format()
    End Sub

    ''' <summary>
    ''' new_asize is the element count btnSetArrayVal writes; it starts at 256 and btnChangeSize
    ''' sets it to 100.
    ''' </summary>
    Dim MAX_ARRAY_SIZE As Integer = 256   'array max size
    Dim new_asize As Integer = MAX_ARRAY_SIZE
    Private f_dgv As formDgv = Nothing
    Dim int4_list(MAX_ARRAY_SIZE - 1) As Integer

    ''' <summary>
    ''' Test data: element i holds i+5, so 5, 6, ... up to 260 at index 255.
    ''' </summary>
    Private Sub setup_int4_list()

        For i As Integer = 0 To (MAX_ARRAY_SIZE - 1)
            int4_list(i) = i + 5
        Next

    End Sub

    ''' <summary>
    ''' Writes the first new_asize test values in the variable's format, first to the local info
    ''' and, if accepted, to the engine; the buffer is freed either way.
    ''' </summary>
    Private Sub btnSetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArrayVal.Click
        setup_int4_list()
        Dim idx_sts As UInt32 = Me.get_idx()
        If (Me.sv_class.valid = False) Then
            Return
        End If

        Dim ptr As IntPtr
        ' Each element is written in the variable's own format, a 0 byte after the last one.
        ptr = class_dsh_lib.IntsToFormatData(int4_list, new_asize, sv_class.format)

        If (sv_class.set_value(ptr) < 0) Then
            Me.OutLog("  !! set error")
        Else
            EngAPI.M_SV.set_value(idx_sts, ptr)
            Me.OutLog("  set OK")
        End If

        Marshal.FreeCoTaskMem(ptr)

    End Sub

    ''' <summary>
    ''' L and A formats are refused, and a null value pointer means there is no data; otherwise
    ''' asize elements are formatted.
    ''' </summary>
    Private Sub get_array_value_by_format()
        Dim size As Integer = sv_class.asize

        If (sv_class.format = HSMS.ICODE_L) Or (sv_class.format = HSMS.ICODE_A) Then
            Me.OutLog("!! this variable : L or A , no operation")
            Return
        End If

        If (sv_class.value = IntPtr.Zero) Then
            Me.OutLog(" !! no data")
            Return
        End If

        Me.OutLog("    value = " & class_dsh_lib.FormatDataToString(sv_class.value, size, sv_class.format))

    End Sub

    ''' <summary>
    ''' Resizes the selected variable's engine array to 100 and keeps new_asize at 100 for the next
    ''' array write. sv_class was loaded before the resize, so its asize shows the old size until
    ''' the next reload.
    ''' </summary>
    Private Sub btnChangeSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSize.Click
        Dim sts As Integer
        new_asize = 100
        Dim idx_sts As UInt32 = Me.get_idx()
        sts = EngAPI.M_SV.resize_V_array(idx_sts, Me.new_asize)
        If (sts < 0) Then
            Me.OutLog("!! sv_class.resize_array() error")
        End If
        Return

    End Sub

    ''' <summary>
    ''' Resizes the engine array to 0; new_asize keeps its previous value.
    ''' </summary>
    Private Sub btnChangeSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSizeZero.Click
        Dim sts As Integer
        Dim idx_sts As UInt32 = Me.get_idx()
        sts = EngAPI.M_SV.resize_V_array(idx_sts, 0)
        If (sts < 0) Then
            Me.OutLog("!! sv_class.resize_array_ZERO() error")
        End If
        Return
    End Sub

    ''' <summary>
    ''' Enabled collection event ids are gathered in ceid_list; ceidx_list and ce_name_list hold
    ''' every event id and name from the engine.
    ''' </summary>
    Const MAX_CEID As Integer = 512
    Private ceid_list(MAX_CEID - 1) As Int32
    Dim enabled_count As Integer = 0
    Private ceidx_list(MAX_CEID - 1) As UInt32
    Private ce_name_list(MAX_CEID - 1) As String
    Dim ceid_count As Integer = 0

    ''' <summary>
    ''' Uses sv_class.vid of the variable loaded earlier. Resizes its array to the number of enabled
    ''' events and reloads sv_class so the new size applies, then copies the ids as 4-byte integers:
    ''' 3 enabled events give a 12-byte buffer.
    ''' </summary>
    Private Sub btnSetupEventEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetupEventEnabled.Click

        ceid_count = EngAPI.M_CE.get_id_name_list(Me.ceidx_list, Me.ce_name_list, MAX_CEID)

        enabled_count = 0
        Dim i As Integer
        For i = 0 To (ceid_count - 1)
            Dim ce_info As TCE_INFO = EngAPI.M_CE.get_TCE_INFO(Me.ceidx_list(i))
            If (ce_info.enabled) Then
                Me.ceid_list(enabled_count) = Me.ceidx_list(i)
                enabled_count = enabled_count + 1
            End If
        Next

        EngAPI.M_SV.resize_V_array(Me.sv_class.vid, enabled_count)
        EngAPI.M_SV.get(sv_class.vid, sv_class)

        Dim ptr As IntPtr
        ptr = Marshal.AllocCoTaskMem(enabled_count * 4)
        Marshal.Copy(ceid_list, 0, ptr, enabled_count)

        If (sv_class.set_value(ptr) < 0) Then
            Me.OutLog("  !! set error")
        Else
            Me.OutLog("  set OK")
        End If

        Marshal.FreeCoTaskMem(ptr)

    End Sub
    ''' <summary>
    ''' list_vid holds 8000 slots, of which setup_vid_list fills the first 5000 with 20000 through
    ''' 24999.
    ''' </summary>
    Dim max_list_size As Integer = 8
    Private list_vid(7999) As UInt32


    Private Sub setup_vid_list()
        Dim i As Integer
        For i = 0 To (5000 - 1)
            list_vid(i) = 20000 + i
        Next
    End Sub

    ''' <summary>
    ''' Integer.Parse throws on non-numeric text. On success sv_class is reloaded so its linked-list
    ''' data reflect the new size.
    ''' </summary>
    Private Sub btnVidListSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSize.Click
        Dim sts As Integer

        Dim i As Integer
        i = Integer.Parse(txtListSize.Text.Trim())
        max_list_size = i

        setup_vid_list()
        sts = EngAPI.M_SV.resize_V_Linklist(sv_class.vid, max_list_size)

        If (sts < 0) Then
            Me.OutLog("resize_L_VidList() error")
        Else
            'refresh sv_calss
            EngAPI.M_SV.get(sv_class.vid, sv_class)
            Me.OutLog("resize_L_VidList() OK")
        End If
    End Sub


    ''' <summary>
    ''' Empties the linked list, reloads sv_class and shows 0 in txtListSize.
    ''' </summary>
    Private Sub btnVidListSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSizeZero.Click
        max_list_size = 0

        Dim sts As Integer
        sts = EngAPI.M_SV.resize_V_Linklist(sv_class.vid, max_list_size)
        If (sts < 0) Then
            Me.OutLog("resize_L_VidListZero() error")
        Else
            'refresh sv_calss
            EngAPI.M_SV.get(sv_class.vid, sv_class)
            Me.txtListSize.Text = "0"
            Me.OutLog("resize_V_Linklist() OK")
        End If
    End Sub

    ''' <summary>
    ''' Sets the link at position i to list_vid(i): a count of 3 sets 20000, 20001 and 20002 at
    ''' positions 0 to 2. It stops at the first negative status. With a count of 0 the loop never
    ''' runs and sts stays 1, so nothing is reloaded or logged.
    ''' </summary>
    Private Sub btnSetListOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListOne.Click
        Dim sts As Integer = 1

        setup_vid_list()
        Dim i As Integer
        Dim check_count As Integer = Integer.Parse(txtVidCount.Text.Trim())

        For i = 0 To (check_count - 1)
            sts = EngAPI.M_SV.set_V_Linklist(sv_class.vid, list_vid(i), i)
            If (sts < 0) Then
                Me.OutLog("set_L_VidList() error  i=" & i.ToString())
                Exit For
            End If
        Next

        If (sts = 0) Then
            EngAPI.M_SV.get(sv_class.vid, sv_class)
            Me.OutLog("set_L_VidList() OK")
        End If

    End Sub

    ''' <summary>
    ''' Sets the first check_count links in one call, then reloads sv_class on success.
    ''' </summary>
    Private Sub btnSetListAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListAll.Click
        Dim sts As Integer

        Dim check_count As Integer = Integer.Parse(txtVidCount.Text.Trim())

        setup_vid_list()
        sts = EngAPI.M_SV.set_V_Linklist_all(sv_class.vid, list_vid, check_count)

        If (sts < 0) Then
            Me.OutLog("set_L_VidList() error")
        Else
            'refresh sv_calss
            EngAPI.M_SV.get(sv_class.vid, sv_class)
            Me.OutLog("set_V_Linklist_all() OK")
        End If

    End Sub

    ''' <summary>
    ''' Resizes the engine array to 3, then writes the array with 2; only the first two elements, 2
    ''' and 1, are filled. The logged status is that of the write, since it replaces the status of
    ''' the resize.
    ''' </summary>
    Private Sub btnSetArray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArray.Click
        Dim sts As Integer = 0
        Dim svid As UInt32
        Dim work_size As Integer = 3
        svid = &H2002 'SV_ControlState
        sts = EngAPI.M_SV.resize_V_array(svid, work_size)

        Dim send_data(work_size - 1) As UInt16
        send_data(0) = 2
        send_data(1) = 1

        sts = EngAPI.M_SV.set_value(svid, send_data, 2)

        Me.OutLog("SetArraySize-1  SV_ControlState 設定値=2, 1   ei =" & sts.ToString())

    End Sub

    ''' <summary>
    ''' Reads into a 3-element buffer and logs the first two elements with the read status.
    ''' </summary>
    Private Sub btnGetArray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArray.Click
        Dim sts As Integer = 0
        Dim svid As UInt32
        Dim work_size As Integer = 3
        Dim recv_data(work_size - 1) As UInt16
        svid = &H2002 'SV_ControlState
        sts = EngAPI.M_SV.get_value(svid, recv_data, 2)

        Me.OutLog("SetArraySize-1  SV_ControlState  ei =" & sts.ToString() & " val = " & recv_data(0).ToString() + "  " + recv_data(1).ToString())

    End Sub

    ''' <summary>
    ''' Writes the same two values one position at a time, at 0 and 1; the log shows only the status
    ''' of the second write.
    ''' </summary>
    Private Sub btnSetArrayPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArrayPos.Click
        Dim sts As Integer = 0
        Dim svid As UInt32
        Dim work_size As Integer = 3
        svid = &H2002 'SV_ControlState
        sts = EngAPI.M_SV.resize_V_array(svid, work_size)

        Dim send_data(work_size - 1) As UInt16
        send_data(0) = 2
        send_data(1) = 1

        sts = EngAPI.M_SV.set_value(svid, send_data(0), 0)
        sts = EngAPI.M_SV.set_value(svid, send_data(1), 1)

        Me.OutLog("SetArrayPos-1  SV_ControlState 設定値, 1   ei =" & sts.ToString())

    End Sub

    ''' <summary>
    ''' Resizes to 3 first, then reads positions 0 and 1 separately; the logged status is that of
    ''' the second read.
    ''' </summary>
    Private Sub btnGetArrayPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArrayPos.Click
        Dim sts As Integer = 0
        Dim svid As UInt32
        Dim work_size As Integer = 3
        Dim recv_data(work_size - 1) As UInt16
        svid = &H2002 'SV_ControlState
        sts = EngAPI.M_SV.resize_V_array(svid, work_size)

        sts = EngAPI.M_SV.get_value(svid, recv_data(0), 0)
        sts = EngAPI.M_SV.get_value(svid, recv_data(1), 1)

        Me.OutLog("GetArraPos-1  SV_ControlState  ei =" & sts.ToString() & " val = " & recv_data(0).ToString() + ", " + recv_data(1).ToString())

    End Sub

End Class
