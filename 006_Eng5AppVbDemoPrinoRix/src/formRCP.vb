Imports CYVADOR

''' <summary>
''' Local recipe (RCP) objects in EngAPI.M_RCP: allocate, set, get, delete, list and state, the
''' same set of local jobs formPP offers for process programs.
''' </summary>
Public Partial Class formRCP
    ''' <summary>
    ''' Upper bound on the number of IDs. The same value sizes id_list and is passed to get_id_list,
    ''' so the engine writes only within the array.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    Private id_list As String() = New String(MAX_ID - 1) {}
    Private id_count As Integer
    ''' <summary>
    ''' A single info object shared by the set and get handlers. The form owns it and disposes of it
    ''' when closing.
    ''' </summary>
    Private rcp_info As TRCP_INFO = New TRCP_INFO()
    Private fm As formMain

    Private Sub formRCP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' Both btnSetInfo_Click and btnSetState_Click read this index, so a state is selected from
        ' the start rather than -1.
        cbState.SelectedIndex = 0
        Me.setup_list()
    End Sub

    Private Sub formRCP_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fRCP = Nothing
        formMain.fm.btnRcp.Enabled = True
        ' The form owns rcp_info, so it is released here, once no handler can still use it.
        rcp_info.Dispose()
        class_form_info.reset_form_info(class_form_info.FX_RCP)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub setup_list()
        ' The returned count becomes id_count. The array is reused, so entries at or beyond that
        ' count are left over from earlier calls and are never read.
        id_count = EngAPI.M_RCP.get_id_list(id_list, MAX_ID)
        cbId.Items.Clear()
        ' This placeholder shows only while the list is empty. With any IDs, the selection below
        ' replaces it with the first ID.
        cbId.Text = "----"
        For i As Integer = 0 To id_count - 1
            cbId.Items.Add(id_list(i))
        Next
        If id_count > 0 Then cbId.SelectedIndex = 0
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ' "" when the engine has no RCPID; otherwise the combo text.
    Private Function get_id() As String
        ' The guard checks id_count rather than the text, so the "----" placeholder is never
        ' passed to the engine.
        If id_count = 0 Then
            OutLog("  !! no RCPID")
            Return ""
        End If
        Return cbId.Text
    End Function

    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        setup_list()
        OutLog("----- RCPID list -----")
        OutLog("    count = " & id_count.ToString())
        For i As Integer = 0 To id_count - 1
            OutLog("      " & i.ToString() & ". " & id_list(i))
        Next
        OutLog("")
    End Sub

    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlloc.Click
        Dim id As String = ""
        Dim ei As Integer = dlg_id.DlgBox("Allocate RCPID ", "AllocateするRCPIDを入力してください。", "RCPID001", id)
        ' Any nonzero dialog result returns before the engine is called.
        If ei <> 0 Then Return
        ei = EngAPI.M_RCP.allocate_id(id)
        OutLog("  M_RCP.allocate_id() ei = " & ei.ToString())
        Me.setup_list()
        ' Reselects the new ID after the refresh. Math.Max keeps the search count from going
        ' negative. An ID missing from the list gives -1, which clears the selection. For example,
        ' after allocating RCPID002 into a list of RCPID001 and RCPID002, the index is 1.
        cbId.SelectedIndex = Array.IndexOf(id_list, id, 0, Math.Max(id_count, 0))
    End Sub

    ' rcpbody and one parameter (when a name is given) from the screen, stored under the RCPID.
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetInfo.Click
        Dim id As String = Me.get_id()
        If id = "" Then Return
        ' Clearing first keeps parameters left from an earlier get or set from being stored again
        ' under this ID.
        rcp_info.clear()
        rcp_info.set_rcpbody(txtRcpbody.Text)
        If txtParaName.Text <> "" Then rcp_info.add_para(txtParaName.Text, txtParaVal.Text)
        ' The combo index itself is stored as the state number.
        rcp_info.state = cbState.SelectedIndex
        Dim ei As Integer = EngAPI.M_RCP.set(id, rcp_info)
        OutLog("  M_RCP.set() ei = " & ei.ToString())
        ' Shows what was sent, whatever ei the set returned.
        disp_rcp_info.disp_TRCP_INFO(rcp_info)
    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetInfo.Click
        Dim id As String = Me.get_id()
        If id = "" Then Return
        Dim ei As Integer = EngAPI.M_RCP.get(id, rcp_info)
        OutLog("  M_RCP.get() ei = " & ei.ToString())
        If ei = 0 Then disp_rcp_info.disp_TRCP_INFO(rcp_info)
    End Sub

    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelIno.Click
        Dim id As String = Me.get_id()
        If id = "" Then Return
        EngAPI.M_RCP.delete(id)
        OutLog("  M_RCP.delete() " & id)
        ' Reloading after the delete lets cbId reflect the IDs the engine now holds.
        Me.setup_list()
    End Sub

    Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetState.Click
        Dim id As String = Me.get_id()
        If id = "" Then Return
        Dim ei As Integer = EngAPI.M_RCP.set_state(id, cbState.SelectedIndex)
        OutLog("  M_RCP.set_state() ei = " & ei.ToString())
    End Sub

    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetState.Click
        Dim id As String = Me.get_id()
        If id = "" Then Return
        ' Receives the state by reference. get_state_name turns the number into text for the log.
        Dim state As Integer = 0
        Dim ei As Integer = EngAPI.M_RCP.get_state(id, state)
        OutLog("  M_RCP.get_state() ei = " & ei.ToString() & "  state = " & state.ToString() & " " & TRCP_INFO.get_state_name(state))
    End Sub
End Class
