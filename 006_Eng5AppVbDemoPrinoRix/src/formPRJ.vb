' Drives a test form for the PRJ objects kept by EngAPI.M_PRJ. It fills combo boxes from the PRJ,
' carrier, recipe and CE lists, and lets the user allocate, read, build, write, delete and change
' the state of the selected PRJID. It also sends the S16F5, F11, F15, F17, F19 and F21 messages.
' Handlers that act on one object start with get_id and stop when it returns an empty string. Each
' send either runs asynchronously, with a shared delegate that logs and shows the reply, or waits
' and shows a form field at once, depending on formMain's send mode. A timer repeats S16F11 sends,
' gated by the shared go_flag so a tick starts no new send until the previous one has cleared the
' flag.
Imports CYVADOR
Imports CYVADOR.class_CALLBACK

Partial Public Class formPRJ

    Dim fm As formMain
    ''' <summary>
    ''' Size of every id and name buffer below; it is passed with each buffer to the EngAPI list
    ''' calls.
    ''' </summary>
    Private Const MAX_ID As Integer = 512

    ''' <summary>
    ''' Count of valid leading entries in id_list, refreshed by setup_list and btnGetList; btnS16F15
    ''' and btnS16F17 do nothing while it is zero.
    ''' </summary>
    Private id_count As Integer
    Private id_list As String() = New String(MAX_ID - 1) {}

    Private carid_count As Integer
    Private carid_list As String() = New String(MAX_ID - 1) {}
    Private carname_list As String() = New String(MAX_ID - 1) {}

    Private rcpid_count As Integer
    Private rcpid_list As String() = New String(MAX_ID - 1) {}
    Private rcpname_list As String() = New String(MAX_ID - 1) {}

    Private ceid_count As Integer
    ''' <summary>
    ''' Numeric CE ids filled in the same call and order as cename_list. cbCeid shows the names, and
    ''' set_prj_info uses the combo's SelectedIndex to pick the matching id here, so the arrays and
    ''' the combo items must stay aligned.
    ''' </summary>
    Private ceid_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private cename_list As String() = New String(MAX_ID - 1) {}

    ''' <summary>
    ''' Working object shared by btnSetInfo, btnGetInfo and set_prj_info; btnS16F11 declares a local
    ''' of the same name and leaves this one alone.
    ''' </summary>
    Dim obj_info As New TPRJ_INFO

    Dim cmd_info As TPRJ_CMD_INFO

    ''' <summary>
    ''' Reply holders for the waiting sends; each is replaced by a new object just before its send
    ''' and is displayed only when the wait returns 0.
    ''' </summary>
    Dim erinfo5 As TPRJ_ERR_INFO
    Dim erinfo11 As TPRJ_ERR_INFO
    Dim erinfo15 As TMPRJ_ERR_INFO
    Dim erinfo17 As TMPRJ_ERR_INFO

    Dim list19 As TPRJ_STATE_LIST
    ''' <summary>
    ''' Passed to SendS16F21_wait and logged afterwards when that call returns 0.
    ''' </summary>
    Dim prj_space As Integer = 0
    ''' <summary>
    ''' The delegates are Shared fields built once, so the same instances stay referenced while
    ''' asynchronous sends are pending; each delegate type is named after the reply while its
    ''' handler is named after the request, and the Shared handlers reach only shared state such as
    ''' go_flag.
    ''' </summary>
    Private Shared cback_s16f5 As New callback_S16F6(AddressOf callback_S16F5)

    Private Shared cback_s16f11 As New callback_S16F12(AddressOf callback_S16F11)
    Private Shared cback_s16f15 As New callback_S16F16(AddressOf callback_S16F15)
    Private Shared cback_s16f17 As New callback_S16F18(AddressOf callback_S16F17)
    Private Shared cback_s16f19 As New callback_S16F20(AddressOf callback_S16F19)
    Private Shared cback_s16f21 As New callback_S16F22(AddressOf callback_S16F21)

    Private Sub formPRJ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Places the form at the top, just right of the main form; when fm.ck_equip() is true,
        ' both send group boxes and both timer buttons are disabled.
        fm = formMain.fm
        Top = 0
        Left = formMain.fm.Left + formMain.fm.Width
        If fm.ck_equip() Then
            gbS16Fx.Enabled = False
            gbS16F5.Enabled = False
            btnEnable.Enabled = False
            btnDisable.Enabled = False
        End If

        ' Replaces the object made by the field initializer with a fresh one at every load.
        obj_info = New TPRJ_INFO

        setup_list()
        setup_state_list()
        ' Setting cbMF raises cbMF_SelectedIndexChanged, which for index 0 enables the carrier
        ' controls and disables the MID controls.
        cbMF.SelectedIndex = 0
        cbCount.SelectedIndex = 0
    End Sub



    Private Sub formPRJ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the form registry entry and re-enables formMain's btnPrj, then resets the stored
        ' info for FX_PRJ.
        class_formid.fPRJ = Nothing
        formMain.fm.btnPrj.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_PRJ)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads all four combos from EngAPI. Each returned count bounds its loop, so stale entries
    ''' past it in the reused arrays are ignored. With a count of zero a combo stays empty with no
    ''' selection, which get_id and set_prj_info treat as missing.
    ''' </summary>
    Private Sub setup_list()

        Dim i As Integer

        id_count = EngAPI.M_PRJ.get_id_list(id_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            ' Selecting index 0 puts the first id into cbId.Text, the value get_id returns.
            cbId.SelectedIndex = 0
        End If

        Dim car_info As New TCAR_INFO
        carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID)
        cbCarid.Items.Clear()
        cbCarid.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCarid.Items.Add(carid_list(i))
            Next
            cbCarid.SelectedIndex = 0
        End If

        Dim rcp_info As New TRCP_INFO
        rcpid_count = EngAPI.M_RCP.get_id_list(rcpid_list, MAX_ID)
        cbRcpid.Items.Clear()
        cbRcpid.Text = "----"
        If rcpid_count > 0 Then
            For i = 0 To rcpid_count - 1
                cbRcpid.Items.Add(rcpid_list(i))
            Next
            cbRcpid.SelectedIndex = 0
        End If

        Dim ce_info As New TCE_INFO
        ceid_count = EngAPI.M_CE.get_id_name_list(ceid_list, cename_list, MAX_ID)
        ' Unlike the other combos this one gets no "----" placeholder and lists names rather than
        ' ids.
        cbCeid.Items.Clear()

        If ceid_count > 0 Then
            For i = 0 To ceid_count - 1
                cbCeid.Items.Add(cename_list(i))
            Next
            cbCeid.SelectedIndex = 0
        End If

    End Sub


    ''' <summary>
    ''' Appends a line feed to each message; disp_obj_info passes an empty string to leave a blank
    ''' line after the dump.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Sub disp_obj_info()
        disp_prj_info.disp_class_PRJ(obj_info)
        OutLog("")
    End Sub


    ''' <summary>
    ''' Returns cbId.Text whenever any item is selected; the empty string is the "no id" signal
    ''' every caller checks before acting.
    ''' </summary>
    Private Function get_id() As String
        Dim ret As String
        Dim dlg_ret As Integer
        Dim new_id As String

        If cbId.SelectedIndex = -1 Then
            OutLog(" no id available")
            Return ""
        End If
        Return cbId.Text
    End Function

    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim ret As Integer
        Dim new_id As String = ""
        Dim dlg_ret As Integer
        ' Only a dialog result of 0 continues, with new_id holding the id to allocate.
        dlg_ret = dlg_id.DlgBox("Allocate PRJID ", "AllocateY?PRJID?e?WfO`UD" + Chr(2), "PRJID001", new_id)
        If dlg_ret <> 0 Then
            Return
        End If
        ' The result code is only logged; the lists are refreshed either way.
        ret = EngAPI.M_PRJ.allocate_id(new_id)
        OutLog("  obj_info.alloc_id() ei = " + ret.ToString())
        setup_list()
        ' Selects the new id if it is now listed; if it is absent, the first entry chosen by
        ' setup_list stays selected.
        For i As Integer = 0 To id_count - 1
            If id_list(i) = new_id Then
                cbId.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        id_count = EngAPI.M_PRJ.get_id_list(id_list, MAX_ID)
        OutLog("  GetList() id_count = " + id_count.ToString())
        For i As Integer = 0 To id_count - 1
            ' Pads the zero-based index to width 3, e.g. index 7 gives "  7", so the line reads "
            ' 7. = id"; OutLog adds a second line feed after the one appended here.
            OutLog("   " + i.ToString.PadLeft(3) + ". = " + id_list(i) + vbLf)
        Next
        setup_list()
    End Sub

    ''' <summary>
    ''' Clears obj_info, loads the stored object, rebuilds it with set_prj_info, writes it back with
    ''' set, shows it and clears it again; a non-zero set_prj_info result stops before set, so
    ''' nothing is written.
    ''' </summary>
    Private Sub btnSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        Dim id As String
        Dim ret As Integer

        id = get_id()
        If id = "" Then
            Return
        End If

        obj_info.clear()
        EngAPI.M_PRJ.[get](id, obj_info)
        ret = set_prj_info()
        If ret <> 0 Then
            Return
        End If

        ret = EngAPI.M_PRJ.[set](id, obj_info)
        OutLog("  obj_info.set()  ei=" + ret.ToString)
        disp_obj_info()
        obj_info.clear()

    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim id As String
        Dim ret As Integer

        id = get_id()
        If id = "" Then
            Return
        End If

        ' obj_info is not cleared first here, and it is shown only when get returns a non-negative
        ' code.
        ret = EngAPI.M_PRJ.[get](id, obj_info)
        OutLog("  obj_info.get() ei=" + ret.ToString())
        If ret >= 0 Then disp_obj_info()
    End Sub

    Private Sub btnDelIno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        Dim id As String

        id = get_id()
        If id = "" Then
            Return
        End If

        ' The delete result is not checked; setup_list reloads the combos so the first remaining
        ' id becomes selected.
        EngAPI.M_PRJ.delete(id)
        OutLog("  obj_info.delete()")
        setup_list()

    End Sub

    Private Sub btnSetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        Dim id As String
        Dim state As Integer

        id = get_id()
        If id = "" Then
            Return
        End If

        ' The combo index is the state number: QUEUED is 0, (RESERVED) is 5 and PAUSING is 6, in
        ' the order setup_state_list adds them.
        state = cbState.SelectedIndex
        EngAPI.M_PRJ.set_state(id, state)
    End Sub

    Private Sub btnGetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetState.Click
        Dim id As String
        Dim state As Integer

        id = get_id()
        If id = "" Then
            Return
        End If

        state = EngAPI.M_PRJ.get_state(id)
        OutLog("    prjid = " + id + "  state = " + state.ToString)
    End Sub

    ''' <summary>
    ''' Index 0 gives 13, index 1 gives 14 and no selection gives 0; set_prj_info tests only for 14,
    ''' so 13 and 0 both take the carrier path.
    ''' </summary>
    Private Function get_MF() As Integer
        Select Case cbMF.SelectedIndex
            Case 0
                Return 13
            Case 1
                Return 14
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Fills obj_info from the form controls for the selected PRJID and returns 0, or -1 after a
    ''' failed selection or lookup. init_set runs first, then the recipe is attached, then carriers
    ''' or MIDs and the CE id are appended. So a recipe failure leaves obj_info partly built, while
    ''' a carrier failure clears it. Callers must not write obj_info back on a non-zero result.
    ''' </summary>
    Private Function set_prj_info() As Integer
        Dim carcount As Integer
        Dim carid As String()
        Dim ei As Integer
        Dim chcount As Integer
        Dim pri As Integer
        Dim start_flag As Integer
        Dim mf As Integer
        Dim ceid As UInteger
        Dim mid_count As Integer
        Dim mid As String()
        Dim index As Integer
        Dim recipe_id As String
        Dim rcp_info As TRCP_INFO

        Dim id As String

        id = get_id()
        If id = "" Then
            Return -1
        End If


        ei = EngAPI.M_PRJ.[get](id, obj_info)
        If ei < 0 Then
            Return -1
        End If

        ' Convert.ToInt32 throws on text that is not an integer and nothing here catches it, so
        ' cbPr and cbStart must hold integer items.
        pri = Convert.ToInt32(cbPr.Text)
        start_flag = Convert.ToInt32(cbStart.Text)
        ' Fixed at 1, so the loop at the end appends the selected CE id exactly once.
        chcount = 1

        If cbCeid.SelectedIndex = -1 Then
            OutLog(" !! ceid not set")
            Return -1
        End If
        ceid = ceid_list(cbCeid.SelectedIndex)
        mf = get_MF()

        carcount = 0
        mid_count = 0
        carid = New String(MAX_ID - 1) {}
        ' New String(24) gives 25 slots, indexes 0 to 24, matching the 25 MID-n items that
        ' setup_state_list puts in cbMid.
        mid = New String(24) {}

        recipe_id = ""

        ' For any mf but 14, the first carcount items of cbCarid are taken in list order,
        ' regardless of which one is selected: a count of 2 with items A, B, C gives A and B. A
        ' count above the item count is rejected.
        If mf <> 14 Then
            carcount = Convert.ToInt32(txtCarCount.Text)
            If cbCarid.SelectedIndex = -1 Or carcount > cbCarid.Items.Count Then
                OutLog(" !! carrier not set")
                Return -1
            End If
            index = 0
            While index < carcount
                carid(index) = cbCarid.Items(index).ToString()
                index = index + 1
            End While
        Else
            ' With mf 14 the first mid_count items are taken, e.g. 3 gives MID-0, MID-1, MID-2;
            ' rejecting counts above the item count also keeps writes inside the 25-slot mid
            ' array.
            mid_count = Convert.ToInt32(txtMidCount.Text)
            If mid_count > cbMid.Items.Count Then
                OutLog(" !! mid not set")
                Return -1
            End If
            index = 0
            While index < mid_count
                [mid](index) = cbMid.Items(index).ToString()
                index = index + 1
            End While
        End If

        If cbRcpid.SelectedIndex = -1 Then
            OutLog(" !! recipe not found")
            Return -1
        End If

        recipe_id = cbRcpid.Text

        ' Uses cbId.Text, the same text get_id returned above.
        obj_info.init_set(cbId.Text, mf, pri, recipe_id, start_flag)

        rcp_info = New TRCP_INFO
        ei = EngAPI.M_RCP.[get](recipe_id, rcp_info)
        If ei < 0 Then
            Return -1
        End If

        ' The local rcp_info is disposed once it has been passed to set_rcp_info, and each
        ' car_info below is likewise disposed after being added.
        obj_info.set_rcp_info(rcp_info)
        rcp_info.Dispose()

        index = 0
        ' Carriers are appended in carid order; if one cannot be fetched, obj_info is cleared and
        ' the whole build fails.
        While index < carcount
            Dim car_info As New TCAR_INFO
            ei = EngAPI.M_CAR.[get](carid(index), car_info)
            If ei < 0 Then
                obj_info.clear()
                Return -1
            End If
            obj_info.car_list += car_info
            car_info.Dispose()
            index = index + 1
        End While
        For index = 0 To mid_count - 1
            obj_info.add_mid_list([mid](index))
        Next

        index = 0
        While index < chcount
            obj_info.ceid_list += ceid_list(cbCeid.SelectedIndex)
            index = index + 1
        End While
        Return 0

    End Function

    ''' <summary>
    ''' Fills the fixed combos: the cbState order is the state number sent by btnSetState, and the
    ''' cbCmd text becomes the command name in S16F5.
    ''' </summary>
    Private Sub setup_state_list()
        cbState.Items.Clear()
        cbState.Items.Add("QUEUED")
        cbState.Items.Add("SETTING_UP")
        cbState.Items.Add("WAITING_FOR_START")
        cbState.Items.Add("PROCESSING")
        cbState.Items.Add("PROCESS_COMPLETE")
        cbState.Items.Add("(RESERVED)")
        cbState.Items.Add("PAUSING")
        cbState.SelectedIndex = 0

        Dim i As Integer

        cbMid.Items.Clear()
        For i = 0 To 24
            cbMid.Items.Add("MID-" + i.ToString())
        Next
        cbMid.SelectedIndex = 0


        '------------

        cbStart.SelectedIndex = 0
        ' cbPr and cbStart keep their designer-set items; this selects the second priority entry.
        cbPr.SelectedIndex = 1

        cbCmd.Items.Clear()
        cbCmd.Items.Add("ABORT")
        cbCmd.Items.Add("STOP")
        cbCmd.Items.Add("CANCEL")
        cbCmd.Items.Add("PAUSE")
        cbCmd.Items.Add("RESUME")
        cbCmd.Items.Add("START")
        cbCmd.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Index 0 enables the carrier controls; any other index, including -1, enables the MID
    ''' controls instead.
    ''' </summary>
    Private Sub cbMF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMF.SelectedIndexChanged
        Dim ix As Integer
        ix = cbMF.SelectedIndex
        If ix = 0 Then
            label4.Enabled = True
            txtCarCount.Enabled = True
            label5.Enabled = True
            cbCarid.Enabled = True
            label22.Enabled = False
            txtMidCount.Enabled = False
            label21.Enabled = False
            cbMid.Enabled = False
        Else
            label4.Enabled = False
            txtCarCount.Enabled = False
            label5.Enabled = False
            cbCarid.Enabled = False
            label22.Enabled = True
            txtMidCount.Enabled = True
            label21.Enabled = True
            cbMid.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a command for the selected PRJID named by cbCmd.Text; the parameter pair is added
    ''' only when cbCount is past its first item, so index 0 sends no parameters.
    ''' </summary>
    Private Sub btnS16F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F5.Click
        Dim ret As Integer
        Dim para_index As Integer
        Dim prjid As String

        prjid = get_id()
        If prjid = "" Then
            Return
        End If

        cmd_info = New TPRJ_CMD_INFO(prjid, cbCmd.Text)

        para_index = cbCount.SelectedIndex

        If para_index > 0 Then
            cmd_info.add_para(txtParacmd.Text, txtParavalue.Text)
        End If

        Dim send_class As New CYVADOR.class_SendS16F5


        erinfo5 = New TPRJ_ERR_INFO
        ' In SEND mode callback_S16F5 shows the result later; otherwise SendS16F5_wait blocks, and
        ' erinfo5 is displayed with 6 when it returns 0.
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F5(cmd_info, cback_s16f5, 1605)
            OutLog("  send_class.send_S16F5() ei = " + ret.ToString())
        Else
            ret = send_class.SendS16F5_wait(cmd_info, erinfo5)
            OutLog("  S16F5 send_wait() ei = " + ret.ToString())
            If ret = 0 Then
                disp_prj_info.disp_TPRJ_ERR_INFO(6, erinfo5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs the end status, shows the error info only for status 0, and disposes it on every path,
    ''' so it must not be kept past this call; upara is not read.
    ''' </summary>
    Private Shared Function callback_S16F5(ByVal end_status As Integer, ByVal errinfo As TPRJ_ERR_INFO, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S16F5 Callback() end_status = " + end_status.ToString + vbLf)

        If end_status = 0 Then
            disp_prj_info.disp_TPRJ_ERR_INFO(6, errinfo)
        End If
        errinfo.Dispose()
        Return 0
    End Function


    ''' <summary>
    ''' Sends the stored object for the selected PRJID; each early return resets go_flag so the
    ''' repeat timer is not left waiting forever.
    ''' </summary>
    Private Sub btnS16F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F11.Click
        Dim ret As Integer
        Dim prjid As String

        prjid = get_id()
        If prjid = "" Then
            go_flag = 0
            Return
        End If

        ' This local hides the form field, so a timer-driven send never disturbs the object being
        ' edited.
        Dim obj_info As New TPRJ_INFO
        ret = EngAPI.M_PRJ.[get](prjid, obj_info)
        If ret < 0 Then
            OutLog("prj_info.get error")
            go_flag = 0
            Return
        End If


        erinfo11 = New TPRJ_ERR_INFO
        Dim send_class As New CYVADOR.class_SendS16F11
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F11(obj_info, cback_s16f11, 1611)
            OutLog("  send_class.send_S16F11() ei = " + ret.ToString())
            ' A negative result means no callback will come, so go_flag is cleared here.
            If ret < 0 Then
                go_flag = 0
            End If
        Else
            ret = send_class.SendS16F11_wait(obj_info, erinfo11)
            OutLog("  S16F11 send_wait() ei = " + ret.ToString())
            ' The waiting send has already finished, so the flag is released whatever its result.
            go_flag = 0
            If ret = 0 Then
                disp_prj_info.disp_TPRJ_ERR_INFO(12, erinfo11)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the repeat-send gate: the timer sets it to 1 before each S16F11, and
    ''' callback_S16F11 (or the waiting send, or a try that sent nothing) sets it back to 0.
    ''' </summary>
    Private Shared go_flag As Integer = 0
    ''' <summary>
    ''' Disposes the reply and then clears go_flag, so the next timer tick may send again.
    ''' </summary>
    Private Shared Function callback_S16F11(ByVal end_status As Integer, ByVal errinfo As TPRJ_ERR_INFO, ByVal upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S16F11 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_prj_info.disp_TPRJ_ERR_INFO(12, errinfo)
        End If
        errinfo.Dispose()
        go_flag = 0
        Return 0
    End Function

    Private Sub btnS16F15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F15.Click
        ' Returns at once when no ids were listed; otherwise wraps the one selected object in a
        ' single-entry TPRJ_LIST, passing count 1 to set, and sends it.
        If id_count = 0 Then
            Return
        End If

        Dim ret As Integer
        Dim prjid As String
        Dim prj_info As TPRJ_INFO

        Dim send_class As New class_SendS16F15
        Dim list As New TPRJ_LIST

        prjid = get_id()
        If prjid = "" Then
            Return
        End If

        prj_info = New TPRJ_INFO
        ret = EngAPI.M_PRJ.[get](prjid, prj_info)
        If ret < 0 Then
            OutLog(" prjid = " + prjid + " not found")
            Return
        End If

        Dim info_list(0) As TPRJ_INFO
        info_list(0) = prj_info
        list.[set](info_list, 1)

        erinfo15 = New TMPRJ_ERR_INFO

        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F15(list, cback_s16f15, 1615)
            OutLog("  send_class.send_S16F15() ei = " + ret.ToString)
        Else
            ret = send_class.SendS16F15_wait(list, erinfo15)
            OutLog("  S16F15 send_wait() ei = " + ret.ToString())
            If ret = 0 Then
                disp_prj_info.disp_TMPRJ_ERR_INFO(16, erinfo15)
            End If
        End If
    End Sub

    Private Shared Function callback_S16F15(ByVal end_status As Integer, ByVal errinfo As TMPRJ_ERR_INFO, ByVal upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S16F15 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_prj_info.disp_TMPRJ_ERR_INFO(16, errinfo)
        End If
        errinfo.Dispose()
        Return 0
    End Function

    Private Sub btnS16F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F17.Click
        ' Sends a one-id TPRJ_DEQ_INFO built from cbId.Text without calling get_id, so it relies
        ' on id_count > 0 and the selection made by setup_list.
        If id_count = 0 Then
            Return
        End If

        Dim ret As Integer


        Dim send_class As New CYVADOR.class_SendS16F17

        erinfo17 = New TMPRJ_ERR_INFO
        Dim id_list As New TPRJ_DEQ_INFO

        ' This local id_list hides the form's string array of the same name.
        id_list.[add](cbId.Text)
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F17(id_list, cback_s16f17, 1617)
            OutLog("  send_class.send_S16F17() ei = " + ret.ToString)
        Else
            ret = send_class.SendS16F17_wait(id_list, erinfo17)
            OutLog("  S16F17 send_wait() ei = " + ret.ToString())
            If ret = 0 Then
                disp_prj_info.disp_TMPRJ_ERR_INFO(18, erinfo17)
            End If
        End If
    End Sub

    Private Shared Function callback_S16F17(ByVal end_status As Integer, ByVal errinfo As TMPRJ_ERR_INFO, ByVal upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S16F17 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_prj_info.disp_TMPRJ_ERR_INFO(18, errinfo)
        End If
        errinfo.Dispose()
        Return 0
    End Function

    Private Sub btnS16F19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F19.Click
        Dim ret As Integer
        Dim send_class As New class_SendS16F19

        ' Takes no id; list19 is replaced before each send, and only the waiting mode fills and
        ' shows it.
        list19 = New TPRJ_STATE_LIST
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F19(cback_s16f19, 1619)
            OutLog("  send_class.send_S16F19() ei = " + ret.ToString)
        Else
            ret = send_class.SendS16F19_wait(list19)
            OutLog("  S16F19 send_wait() ei = " + ret.ToString())
            If ret = 0 Then
                disp_prj_info.disp_TPRJ_STATE_LIST(list19)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the state list only for status 0 and disposes it on every path.
    ''' </summary>
    Private Shared Function callback_S16F19(ByVal end_status As Integer, ByVal list As TPRJ_STATE_LIST, ByVal upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S16F19 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_prj_info.disp_TPRJ_STATE_LIST(list)
        End If
        list.Dispose()
        Return 0
    End Function

    Private Sub btnS16F21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F21.Click
        Dim ret As Integer
        Dim send_class As New class_SendS16F21

        ' The asynchronous reply count only reaches the log in callback_S16F21; prj_space is used
        ' only in waiting mode.
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ret = send_class.SendS16F21(cback_s16f21, 1621)
            OutLog("  send_class.send_S16F21() ei = " + ret.ToString)
        Else
            ret = send_class.SendS16F21_wait(prj_space)
            OutLog("  S16F21 send_wait() ei = " + ret.ToString())
            If ret = 0 Then
                OutLog("    prj space = " + prj_space.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other callbacks it gets a plain Integer count, so there is nothing to dispose.
    ''' </summary>
    Private Shared Function callback_S16F21(ByVal end_status As Integer, ByVal count As Integer, ByVal upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S16F21 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("       prj space = " + count.ToString)
        End If
        Return 0
    End Function

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        ' Restarts the visible send counter at zero.
        t_count = 0
        ' The timer ticks every 1000 ms, but a tick sends only when the previous S16F11 reply (or
        ' a try that sent nothing) has cleared go_flag.
        timer1.Interval = 1000
        timer1.Enabled = True
        btnEnable.Enabled = False
        btnDisable.Enabled = True

    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' Stops further ticks; an S16F11 already sent still clears go_flag when it completes.
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub

    ''' <summary>
    ''' Shared count of timer-started S16F11 attempts, shown in txtCount.
    ''' </summary>
    Private Shared t_count As Integer = 0

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' The timer is disabled for the length of the handler, so no further tick fires while
        ' btnS16F11_Click runs, and it is enabled again at the end whether or not a send started.
        timer1.Enabled = False
        If go_flag = 0 Then
            ' The flag is set before the call so that every path inside btnS16F11_Click can clear
            ' it; t_count counts attempts, not successful replies.
            go_flag = 1
            t_count = t_count + 1
            txtCount.Text = t_count.ToString()
            btnS16F11_Click(sender, e)
        End If
        timer1.Enabled = True
    End Sub
End Class
