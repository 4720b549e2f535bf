' A Windows Forms test panel for the equipment constants (ECs) held by EngAPI.M_EC. On load it
' reads every EC id and name into parallel arrays and a combo box. Most buttons first call get_id
' or get_idx, which loads the selected EC into the shared ec_class buffer; the handler then logs,
' checks, sets or resizes that EC. A second part collects EC ids into vid_list and sends S2F13,
' S2F15 or S2F29, either waiting for the reply or through shared callbacks. Each callback reports
' back by sending WM_btn to the window handle kept in h_this, and go_flag lets the timer start a
' new send only after the previous one has finished.
Imports System.Runtime.InteropServices
Imports CYVADOR

Partial Public Class formEC
	Inherits Form

	Dim fm As formMain

	''' <summary>
	''' Number of entries get_id_name_list put into id_list and name_list; 0 means no EC is defined
	''' and the combo box stays empty.
	''' </summary>
	Dim id_count As Integer
	Const MAX_ID As Integer = 4096
	''' <summary>
	''' Parallel arrays: cbId item i shows name_list(i), and id_list(i) is its EC id, so
	''' cbId.SelectedIndex is used directly as an index into id_list.
	''' </summary>
	Dim id_list(MAX_ID - 1) As UInteger, name_list(MAX_ID - 1) As String
	''' <summary>
	''' Single shared buffer for the EC currently loaded; get_id clears and refills it, and every
	''' handler below reads its fields afterwards.
	''' </summary>
	Dim ec_class As New TV_INFO
	''' <summary>
	''' Sentinel returned by get_id when nothing is selected or the EC lookup is not valid.
	''' </summary>
	Dim UNDEFID As UInteger = UInteger.MaxValue

    ''' <summary>
    ''' Ids gathered with btnAdd for the S2F13/S2F15/S2F29 requests. They are Shared, so the list
    ''' belongs to the class rather than to one open form.
    ''' </summary>
    Private Shared vid_count As Integer = 0
    Private Shared vid_list(MAX_ID - 1) As UInteger

    Private Shared rsp_info213 As New TV_VALUE_LIST
    Private Shared send_class As New class_SendS2F13


    ''' <summary>
    ''' Kept Shared so the Shared callbacks, which have no form instance, can address this window
    ''' with SendMessage.
    ''' </summary>
    Private Shared h_this As IntPtr


    '配列変数ハンドリング用
    Dim MAX_ARRAY_SIZE As Integer = 256    '固定長
    ''' <summary>
    ''' Element count written by btnSetArrayVal; it starts at 256 and btnChangeSize sets it to 100.
    ''' </summary>
    Dim new_asize As Integer = MAX_ARRAY_SIZE

    '変数値リスト定義
    Dim v_list As TEC_NAME_LIST     '送信と応答は同じclassを指す

    '応答後処理
    Const WM_btn As Integer = 3000
    Const BTN_S2F13 As Integer = 0
    Const BTN_S2F15 As Integer = 1
    Const BTN_S2F29 As Integer = 2

    ''' <summary>
    ''' Open table form, or Nothing; WndProc clears it when that form reports closing (message 3009)
    ''' or on WM_btn.
    ''' </summary>
    Dim f_dgv As formDgv = Nothing

    ''' <summary>
    ''' Source values for btnSetArrayVal, filled by setup_int4_list.
    ''' </summary>
    Dim int4_list(MAX_ARRAY_SIZE - 1) As Int32

    Private Sub formEC_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The main form supplies the send mode, the ck_equip switch and the btnEc button that
        ' closing re-enables.
        fm = formMain.fm                    'parent access
        h_this = Me.Handle
        Me.Top = 0
        ' Places this form at the top of the screen, directly right of the main form.
        Me.Left = fm.Left + fm.Width

        If fm.ck_equip Then
            Me.gbS2Fx.Enabled = False       'EC_Update無効
        End If
        ' The arrays are sized MAX_ID and that bound is passed along, so at most 4096 ids are
        ' loaded.
        id_count = EngAPI.M_EC.get_id_name_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            ' Selecting index 0 raises SelectedIndexChanged, which already calls refresh_val.
            cbId.SelectedIndex = 0
        End If
        cbSelMsg.SelectedIndex = 0
        ' The repeat-send timer stays off until btnEnable starts it.
        timer1.Enabled = False              'false when Load event
        ' With no ids defined, refresh_val is skipped and txtVal stays as designed.
        If id_count > 0 Then refresh_val()
    End Sub

    Private Sub formEC_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Releases the EC buffer, asks any open table form to close, then clears the global form
        ' reference and re-enables the main form's button so the panel can be opened again.
        ec_class.Dispose()
        post_closing()
        class_formid.fEC = Nothing
        fm.btnEc.Enabled = True
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_EC)
    End Sub
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Same result as get_id, and it also logs the loaded EC's name and id when the lookup
    ''' succeeded.
    ''' </summary>
    Private Function get_idx() As UInteger
        get_idx = get_id()
        If get_idx <> UNDEFID Then
            OutLog("  vid : " + ec_class.name + " (" + ec_class.vid.ToString + ")")
        End If
    End Function

    '戻り値はID(vid)、エラー時はUNDEFID
    Private Function get_id() As UInteger
        Dim ii As Integer

        ' Cleared first, so on any failure the handlers see valid = False instead of stale data
        ' from a previous EC.
        ec_class.clear()
        If cbId.SelectedIndex < 0 Then Return UNDEFID
        Dim ecid As UInteger = id_list(cbId.SelectedIndex)
        ' The return code is not used; validity is judged only by ec_class.valid after the call.
        ii = EngAPI.M_EC.get(ecid, ec_class)
        If Not ec_class.valid Then
            OutLog("!! ecid invalid")
            Return UNDEFID
        End If
        Return (ecid)
    End Function


    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        Dim i, num As Integer
        Dim ecid As UInteger
        OutLog("----- ECID List -----")

        ecid = get_idx()
        ' Refills id_list and name_list, the same arrays that cbId indexes, then prints each entry
        ' as index, id and name. For example, with the defaults the first line reads index 0
        ' padded to 3 characters and the id padded to 5.
        num = EngAPI.M_EC.get_id_name_list(id_list, name_list, MAX_ID)
        For i = 0 To num - 1
            OutLog("   " + i.ToString.PadLeft(3) + ". = " + id_list(i).ToString.PadLeft(5) + " " + name_list(i) + vbLf)
        Next
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetAll.Click
        Dim ecid As UInteger
        ecid = get_idx()
        disp_v_info.disp_class_EC(ec_class)
    End Sub

    Private Sub btnGetName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetName.Click
        Dim ecid As UInteger
        ecid = get_idx()
        If ec_class.valid = False Then
            Exit Sub
        End If
        OutLog("    vname = " & ec_class.name)
    End Sub

    '上位 --->設備へ値設定
    Private Sub btnSetVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetVal.Click
        Dim ecid As UInteger
        ecid = get_idx()
        If ec_class.valid = False Then
            Exit Sub
        End If
        Dim str As String = txtVal.Text

        ' StringToFormatData converts the text into unmanaged data in the EC's own format; the
        ' pointer is freed with FreeCoTaskMem at the end, after both set_value calls have used it.
        Dim ptr_val As IntPtr = class_dsh_lib.StringToFormatData(str, ec_class.format)
        ' A negative result from the local set_value stops the value from being sent to EngAPI;
        ' otherwise the same buffer is written to the EC by id.
        If (ec_class.set_value(ptr_val) < 0) Then      '変数保存にset_value()必要 r_p
            OutLog("  !! set error")
        Else
            EngAPI.M_EC.set_value(ecid, ptr_val)
            OutLog("  set OK")
        End If
        Global.System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr_val)
    End Sub

    '設備 ---> 上位PCへ値取得
    Private Sub btnGetVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetVal.Click
        Dim ecid As UInteger
        Dim ei As Integer
        ecid = get_idx()

        Dim str As String = ""
        ' Formats the loaded EC's current value into str according to its data format.
        ei = class_V_LIB.get_value_by_format(ec_class, str)
        OutLog(str)

        ' ECs with link entries also list the ids of their linked variables.
        If ec_class.link_v_count > 0 Then           'リスト内容
            OutLog("      - LIST items - v count = " + ec_class.link_v_count.ToString)
            disp_v_info.disp_linked_var(ec_class.link_v_count, ec_class.link_vid_list, 0)
        End If
    End Sub

    Private Sub btnGetNominal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetNominal.Click
        get_idx()
        ' asize is passed so that array-valued ECs print every element of the nominal value, not
        ' just the first.
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(ec_class.nominal, ec_class.format, ec_class.asize)
        OutLog("    nominal = " & str)
    End Sub

    Private Sub btnGetMin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMin.Click
        get_idx()
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(ec_class.min, ec_class.format, ec_class.asize)
        OutLog("    min     = " & str)
    End Sub

    Private Sub btnGetMax_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMax.Click
        get_idx()
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(ec_class.max, ec_class.format, ec_class.asize)
        OutLog("    max     = " & str)
    End Sub

    Private Sub btnGetFormat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetFormat.Click
        '変数選択配列内にない場合
        If ec_class.valid = False Then
            Exit Sub
        End If
        get_idx()
        OutLog("    vname = " & ec_class.name)
        ' The numeric format code is turned into its item-code name for the log.
        OutLog("    fmt   = " & HSMS.get_ic_name(ec_class.format))
    End Sub

    Private Sub btnGetArraySize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetArraySize.Click
        get_idx()
        OutLog("    size    = " & ec_class.asize.ToString)
    End Sub

    Private Sub btnCheckVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckVal.Click
        Dim ecid As UInteger
        Dim ei As Integer
        ecid = get_idx()
        If ec_class.valid = False Then Exit Sub
        Dim str As String = txtVal.Text
        ' The text is converted the same way as in btnSetVal, so the range check sees the value
        ' exactly as it would be stored.
        Dim ptr_val As IntPtr = class_dsh_lib.StringToFormatData(str, ec_class.format)
        ' Return codes: 0 in range, -2 below min, -3 above max; any other value is reported as an
        ' id error.
        ei = ec_class.check_value(ptr_val)
        If ei = 0 Then
            OutLog("        min >= val <= max")
        ElseIf ei = -2 Then
            OutLog("        min < val")
        ElseIf ei = -3 Then
            OutLog("        val > max")
        Else
            OutLog("  !! id error")
        End If
        Global.System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr_val)
    End Sub

    Private Sub btnGetUnits_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetUnits.Click
        get_idx()
        OutLog("    units = " + ec_class.units)
    End Sub


    'Send2F13
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        ' Empties the collection of request ids; vid_list entries are simply overwritten by later
        ' btnAdd calls.
        lstId.Items.Clear()
        vid_count = 0
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        If cbId.SelectedIndex < 0 Then Exit Sub
        ' Stores the EC id, not the name; lstId only shows the names.
        Dim ecid As UInteger = id_list(cbId.SelectedIndex)
        lstId.Items.Add(cbId.Text)
        ' Entries go in order of btnAdd clicks, one per click, and duplicates are kept.
        vid_list(vid_count) = ecid
        vid_count += 1
    End Sub

    Private Sub btnS2F13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F13.Click
        Dim ei, i As Integer

        'S2F13 IDﾘｽﾄ設定
        Dim id_class As New TVID_LIST
        id_class.count = vid_count
        ' Sized to exactly vid_count entries; with no ids added, ReDim to -1 yields an empty array
        ' and the request carries count 0.
        ReDim id_class.id_list(vid_count - 1)
        For i = 0 To vid_count - 1
            id_class.id_list(i) = vid_list(i)
        Next

        Dim send_class As New class_SendS2F13
        ' In SEND mode the request returns at once and callback_S2F13 handles the reply; in the
        ' other mode SendS2F13_wait blocks until the reply has been written into rsp_info213.
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ei = send_class.SendS2F13(id_class, cback_s2f13, 213)
            If ei < 0 Then
                ' A failed send never reaches the callback, so go_flag is cleared here to let the
                ' timer try again.
                go_flag = 0
            End If
            OutLog("  send_class.send_S2F13() ei = " + ei.ToString)
        Else
            rsp_info213 = New TV_VALUE_LIST
            ei = send_class.SendS2F13_wait(id_class, rsp_info213)
            OutLog("  S2F13 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_v_info.disp_TV_VALUE_LIST("----- EC value list -----", rsp_info213)
                ' The reply list is disposed once it has been shown; on a non-zero result it is
                ' left as received.
                rsp_info213.Dispose()
            End If
            ' The waiting call has finished either way, so the next timer tick may send again.
            go_flag = 0
        End If
    End Sub

    'Callback
    Private Shared cback_s2f13 As New class_CALLBACK.callback_S2F14(AddressOf callback_S2F13)
    ''' <summary>
    ''' Runs when the S2F14 reply arrives. It shows the value list only on end_status 0, always
    ''' disposes it, clears go_flag and asks the form, through WM_btn, to re-enable btnS2F13.
    ''' </summary>
    Private Shared Function callback_S2F13(ByVal end_status As Integer, ByVal rsp_info As TV_VALUE_LIST, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F13 Callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    upara = " + upara.ToString + vbLf)
        If end_status = 0 Then
            disp_v_info.disp_TV_VALUE_LIST("----- EC value list -----", rsp_info)
        End If
        rsp_info.Dispose()
        go_flag = 0
        WinAPI.SendMessage(h_this, WM_btn, BTN_S2F13, 1)
        Return (0)
    End Function

    'Send2F15
    Private Sub btnS2F15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F15.Click
        Dim ei, i As Integer
        Dim LinkID As New TVID_VAL_LIST
        Dim send_class As New class_SendS2F15
        ' An empty id list is refused before anything is built, and go_flag is cleared so the
        ' repeat timer does not stall.
        If vid_count = 0 Then
            OutLog("  !! no ID setting")
            go_flag = 0
            Exit Sub
        End If
        For i = 0 To vid_count - 1
            ' Each id is loaded into the shared ec_class, added to LinkID and then disposed, so
            ' one buffer is reused for every entry.
            EngAPI.M_EC.get(vid_list(i), ec_class)
            LinkID.add(ec_class)
            ec_class.Dispose()
        Next

        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ei = send_class.Send2F15(LinkID, cback_s2f15, 215)
            If ei < 0 Then
                go_flag = 0
                btnS2F15.Enabled = True
            End If
            OutLog("  send_class.send_S2F15() ei = " + ei.ToString)
        Else
            Dim eac As Integer = 0
            ' eac receives the reply's acknowledge code and is logged only when the wait returns
            ' 0.
            ei = send_class.SendS2F15_wait(LinkID, eac)
            OutLog("  S2F15 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                OutLog("    eac = " + eac.ToString)
            End If
            go_flag = 0
        End If
        ' LinkID is disposed after the call returns in both modes.
        LinkID.Dispose()
    End Sub

    Private Shared cback_s2f15 As New class_CALLBACK.callback_S2F16(AddressOf callback_S2F15)
    ''' <summary>
    ''' Reply handler for S2F15; it logs eac only on end_status 0, then clears go_flag and
    ''' re-enables btnS2F15 through WM_btn.
    ''' </summary>
    Private Shared Function callback_S2F15(ByVal end_status As Integer, ByVal eac As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F15 Callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    upara = " + upara.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("    eac   = " + eac.ToString)
        End If
        go_flag = 0
        WinAPI.SendMessage(h_this, WM_btn, BTN_S2F15, 1)
        Return (0)
    End Function

    'Send2F29
    Private Sub btnS2F29_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F29.Click
        Dim ei, i As Integer

        'S2F29 IDﾘｽﾄ設定
        Dim id_class As New TVID_LIST
        id_class.count = vid_count
        ReDim id_class.id_list(vid_count - 1)
        For i = 0 To vid_count - 1
            id_class.id_list(i) = vid_list(i)
        Next

        Dim send_class As New class_SendS2F29

        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ei = send_class.SendS2F29(id_class, cback_s2f29, 229)
            If ei < 0 Then
                go_flag = 0
                btnS2F29.Enabled = True
            End If
            OutLog("  send_class.send_S2F29() ei = " + ei.ToString)
        Else
            ' The synchronous reply goes into the v_list field, which is disposed once it has been
            ' shown.
            ei = send_class.SendS2F29_wait(id_class, v_list)
            OutLog("  S2F29 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_v_info.disp_TEC_NAME_LIST(v_list)
                v_list.Dispose()
            End If
            go_flag = 0
        End If
    End Sub

    Private Shared cback_s2f29 As New class_CALLBACK.callback_S2F30(AddressOf callback_S2F29)
    ''' <summary>
    ''' Reply handler for S2F29; its v_list parameter hides the form field of the same name, so
    ''' disposing and clearing it has no effect on that field.
    ''' </summary>
    Private Shared Function callback_S2F29(ByVal end_status As Integer, ByVal v_list As TEC_NAME_LIST, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F29 Callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    upara = " + upara.ToString + vbLf)
        If end_status = 0 Then
            disp_v_info.disp_TEC_NAME_LIST(v_list)
        End If
        v_list.Dispose()
        v_list = Nothing
        go_flag = 0
        WinAPI.SendMessage(h_this, WM_btn, BTN_S2F29, 1)
        Return (0)
    End Function

    '--- send button disable ===
    Private Sub btnDisable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDisable.Click
        ' Stops repeat sending; a send already in progress still finishes and clears go_flag.
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub

    '--- send button enable ===
    Private Sub btnEnable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnable.Click
        t_count = 0
        ' The timer checks every 10 ms whether the previous send has finished; t_count restarts
        ' from 0.
        timer1.Interval = 10    'msec
        timer1.Enabled = True
        btnEnable.Enabled = False
        btnDisable.Enabled = True
    End Sub

    '---連続送信 =========================
    Private Shared go_flag As Integer = 0
    Private Shared t_count As Integer = 0

    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer1.Tick
        Dim sel As Integer
        ' The timer is stopped while a send may block (wait mode), so the next 10 ms interval
        ' counts from the end of this handler.
        timer1.Enabled = False
        ' Only one request at a time: while go_flag is 1, a tick just re-arms the timer.
        If go_flag = 0 Then
            go_flag = 1
            t_count += 1
            txtCount.Text = t_count.ToString
            ' Index 0 sends S2F13, index 1 sends S2F15, and any other value sends S2F29.
            sel = cbSelMsg.SelectedIndex
            If sel = 0 Then       'btnS2F13
                btnS2F13_Click(sender, e)
            ElseIf sel = 1 Then       'btnS2F15
                btnS2F15_Click(sender, e)
            Else
                btnS2F29_Click(sender, e)       'btnS2F29
            End If

        End If
        timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles the WM_btn messages from the callbacks here, so the button changes are made by the
    ''' form's own message loop.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_btn
                Me.btnShowDgv.Enabled = True
                f_dgv = Nothing
                Dim ok_flag As Boolean = True
                ' LParam 0 disables the named button; the callbacks always pass 1, which enables
                ' it.
                If CInt(m.LParam) = 0 Then ok_flag = False
                Select Case CInt(m.WParam)
                    Case BTN_S2F13
                        btnS2F13.Enabled = ok_flag
                    Case BTN_S2F15
                        btnS2F15.Enabled = ok_flag
                    Case BTN_S2F29
                        btnS2F29.Enabled = ok_flag
                End Select
                ' Refreshes the displayed count after each completed asynchronous send.
                Me.txtCount.Text = t_count.ToString
            Case 3009       ' the table form closed (formDgv)
                Me.btnShowDgv.Enabled = True
                f_dgv = Nothing
        End Select

        MyBase.WndProc(m)
    End Sub


    Private Sub button1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ei As Integer
        Dim s1 As Single = 1.234567F
        Dim d1 As Double = 9.543

        ' Writes a Single and a Double through the typed set_value overloads and logs each return
        ' code.
        ei = EngAPI.M_EC.set_value(1028UI, s1)
        OutLog("  !! EC_Singletest. ei=" + ei.ToString)
        ei = EngAPI.M_EC.set_value(1029UI, d1)
        OutLog("  !! EC_Doubletest. ei=" + ei.ToString)

    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        Dim ecid As UInteger
        ecid = get_id()
        If ecid = UNDEFID Then Exit Sub
        ' Shows the loaded EC's current value in txtVal in its own format, ready for editing and
        ' sending back with btnSetVal.
        txtVal.Text = class_dsh_lib.ptr_to_string_by_format(ec_class.value, ec_class.format)
    End Sub

    Private Sub btnShowDgv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowDgv.Click
        ' Each click creates a new table form in EC mode that can report back to this form as its
        ' caller.
        f_dgv = New formDgv()
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_EC)
        ' The button stays disabled until message 3009 (or a WM_btn message) re-enables it.
        Me.btnShowDgv.Enabled = False

        f_dgv.Show()
    End Sub
    Private Sub post_closing()
        If f_dgv IsNot Nothing Then
            ' Signals the table form to close itself, rather than closing it directly from here.
            f_dgv.close_flag = 1
        End If
    End Sub

    Private Sub btnGetArrayVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetArrayVal.Click
        Dim ecid As UInteger
        ecid = get_idx()
        If ec_class.valid = False Then
            Exit Sub
        End If
        ' Runs only for a valid EC, because the formatter reads ec_class.value and asize.
        get_array_value_by_format()
    End Sub

    Private Sub setup_int4_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            ' Gives a recognisable ramp: element i holds i + 5, so the 256 entries run from 5 to
            ' 260.
            int4_list(i) = i + 5
        Next
    End Sub
    '設定
    Private Sub btnSetArrayVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetArrayVal.Click
        setup_int4_list()
        Dim ecid As UInteger
        ecid = get_idx()
        If ec_class.valid = False Then
            Exit Sub
        End If

        ' Each element is written in the variable's own format, a 0 byte after the last one.
        Dim pt As IntPtr = class_dsh_lib.IntsToFormatData(int4_list, new_asize, ec_class.format)
        ' After btnChangeSize, new_asize is 100, so only the first 100 values (5 to 104) are
        ' converted and written.
        If (ec_class.set_value(pt) < 0) Then      '変数保存にset_value()必要 r_p
            OutLog("  !! set error")
        Else
            EngAPI.M_EC.set_value(ecid, pt)
            OutLog("  set OK")
        End If
        Marshal.FreeCoTaskMem(pt)
    End Sub

    Private Sub get_array_value_by_format()
        Dim asz As Integer = ec_class.asize

        ' List (L) and ASCII (A) formats are not element arrays of numbers, so they are skipped.
        If ec_class.format = HSMS.ICODE_L OrElse ec_class.format = HSMS.ICODE_A Then
            OutLog("!! this variable : L or A , no operation")
            Exit Sub
        End If
        If ec_class.value = IntPtr.Zero Then
            OutLog(" !! no data")
            Exit Sub
        End If
        ' asz elements are formatted from the value buffer; for example, after a 100-element write
        ' the log shows 100 values.
        OutLog("    value = " + class_dsh_lib.FormatDataToString(ec_class.value, asz, ec_class.format))
    End Sub

    '配列ｻｲｽﾞ = 100 変更
    Private Sub btnChangeSize_Click(sender As Object, e As EventArgs) Handles btnChangeSize.Click
        ' new_asize is changed before the resize call and stays 100 even if the resize returns an
        ' error.
        new_asize = 100
        Dim ecid As UInteger
        Dim ei As Integer
        ecid = get_idx()
        ei = EngAPI.M_EC.resize_V_array(ecid, new_asize)
        If ei < 0 Then
            OutLog("!! ec_class.resize_array() error")
        End If
    End Sub

    Private Sub btnChangeSizeZero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeSizeZero.Click
        Dim ecid As UInteger
        Dim ei As Integer
        ecid = get_idx()
        ' Resizing to 0 leaves the EC with no array elements; get_array_value_by_format may then
        ' find no data to show.
        ei = EngAPI.M_EC.resize_V_array(ecid, 0)
        If ei < 0 Then
            OutLog("!! ec_class.resize_array_ZERO() error")
        End If
    End Sub

    'Link List(vid list) - 最大リスト長 = 8
    Dim max_list_size As Integer = 8
    ''' <summary>
    ''' Eight-entry id table used by the link-list buttons; index 7 is the highest a count can
    ''' reach.
    ''' </summary>
    Dim list_vid(7) As UInteger
    Private Sub setup_vid_list()
        '対象vid
        list_vid(0) = 1608UI
        list_vid(1) = 1607UI
        list_vid(2) = 1606UI
        list_vid(3) = 1605UI
        list_vid(4) = 1604UI
        list_vid(5) = 1603UI
        list_vid(6) = 1602UI
        list_vid(7) = 1601UI
        ' Writes fixed values to the eight listed ECs, so every linked entry has known contents
        ' when it is read back.
        EngAPI.M_EC.set_value(1601UI, 201UI)
        EngAPI.M_EC.set_value(1602UI, 200UI)
        EngAPI.M_EC.set_value(1603UI, 3111UI)
        EngAPI.M_EC.set_value(1604UI, 15829UI)
        EngAPI.M_EC.set_value(1605UI, 15859UI)
        EngAPI.M_EC.set_value(1606UI, 15812UI)
        EngAPI.M_EC.set_value(1607UI, 15826UI)
        EngAPI.M_EC.set_value(1608UI, 15808UI)
    End Sub

    Private Sub btnVidListSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVidListSize.Click
        Dim ei As Integer
        Dim str As String = txtListSize.Text.Trim
        ' Integer.Parse throws FormatException on text that is not a whole number.
        Dim li As Integer = Integer.Parse(str)
        max_list_size = li

        setup_vid_list()

        ' Acts on the EC currently held in ec_class, the last one loaded by get_id, not
        ' necessarily the current selection.
        ei = EngAPI.M_EC.resize_V_Linklist(ec_class.vid, max_list_size)
        If ei < 0 Then
            OutLog("resize_L_VidList() error")
        Else
            ' Reloading ec_class makes link_v_count and link_vid_list show the new size.
            EngAPI.M_EC.get(ec_class.vid, ec_class)    '読込し直し
            OutLog("resize_L_VidList() OK")
        End If
    End Sub

    Private Sub btnVidListSizeZero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVidListSizeZero.Click
        Dim ei As Integer
        max_list_size = 0
        ei = EngAPI.M_EC.resize_V_Linklist(ec_class.vid, max_list_size)
        If ei < 0 Then
            OutLog("resize_L_VidListZero() error")
        Else
            EngAPI.M_EC.get(ec_class.vid, ec_class)    '読込し直し
            txtListSize.Text = "0"
            OutLog("resize_V_Linklist() OK")
        End If
    End Sub

    Private Sub btnSetListOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetListOne.Click
        ' Starting at 1 means that when the count is 0, no element is set, and neither the reload
        ' nor the OK message happens.
        Dim ei As Integer = 1
        setup_vid_list()
        Dim str As String = txtVidCount.Text.Trim
        Dim li As Integer = Integer.Parse(str)

        For i As Integer = 0 To li - 1
            ' Sets one link at a time: position i receives list_vid(i); for a count of 3, the ids
            ' at indexes 0, 1 and 2 fill positions 0 to 2.
            ei = EngAPI.M_EC.set_V_Linklist(ec_class.vid, list_vid(i), i)
            If ei < 0 Then
                OutLog("set_L_VidList() error  i=" + i.ToString)
                Exit For
            End If
        Next
        ' Only a final return code of exactly 0 reloads ec_class; a negative code has already
        ' ended the loop.
        If ei = 0 Then
            EngAPI.M_EC.get(ec_class.vid, ec_class)    'Link vid 読込
            OutLog("set_L_VidList() OK")
        End If
    End Sub

    Private Sub btnSetListAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetListAll.Click
        Dim ei As Integer

        Dim str As String = txtVidCount.Text.Trim
        Dim li As Integer = Integer.Parse(str)
        setup_vid_list()
        ' Sets the first li entries of list_vid in one call rather than element by element.
        ei = EngAPI.M_EC.set_V_Linklist_all(ec_class.vid, list_vid, li)
        If ei < 0 Then
            OutLog("set_L_VidList() error")
        Else
            EngAPI.M_EC.get(ec_class.vid, ec_class)    'Link vid 読込
            OutLog("set_V_Linklist_all() OK")
        End If
    End Sub
End Class
