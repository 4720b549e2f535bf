' Drives a substrate-information test form: it loads the ID list from EngAPI.M_SUBST into a fixed
' array and the cbId combo, and each action button works on the chosen ID. The shared obj_info
' record is the hub: get_id reloads it for the selected ID, Set rebuilds it from every control
' plus the location history gathered in h_list and sends it to the engine, Get copies a fetched
' record into it, and the per-field buttons only read or write its fields in memory. Every result
' is written to DshLog through OutLog.
Option Strict On
Option Explicit On
Option Infer Off

Imports System

Imports CYVADOR

Partial Public Class formSUBST
    ''' <summary>
    ''' Assigned in Load and used only to place this form beside fm and, on closing, to re-enable
    ''' fm.btnSubst.
    ''' </summary>
    Private fm As formMain
    ''' <summary>
    ''' Shared, so the counter keeps rising across every instance of this form: the first form
    ''' opened shows LOCID-1, and a second one opened later shows LOCID-2.
    ''' </summary>
    Private Shared loc_no As Integer = 0
    '===============================================================================
    '  Form OnLoad / Onclose
    '===============================================================================
    Private Sub formSUBST_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This must come before the two position lines, which read fm's Left and Width to place
        ' this form at the top edge, just to the right of fm.
        fm = PrinoRix.formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width

        ' Replaces the record made by the field initializer, so obj_info is never Nothing when any
        ' button handler reads it.
        obj_info = New CYVADOR.TSUBST_INFO(" ")
        ' setup_state_list has to run before the seeding calls below, because it selects LOC-2 in
        ' cbHLocId, and txtHLocId_DoubleClick then overwrites that text with LOCID-n.
        setup_list()
        setup_state_list()

        ' These three handlers have no Handles clause, so Load calls them directly to fill the
        ' history inputs with a fresh location name and two GetTime values.
        Me.txtHLocId_DoubleClick(sender, e)
        Me.txtTimeIn_DoubleClick(sender, e)
        Me.txtTimeOut_DoubleClick(sender, e)
    End Sub
    Private Sub formSUBST_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the reference kept in class_formid and re-enables the main form's button, so both
        ' show that this form is closed.
        class_formid.fSUBST = Nothing
        fm.btnSubst.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_SUBST)
    End Sub
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    '===============================================================================
    '  ComboBox IDリストの設定
    '===============================================================================
    Private Const MAX_ID As Integer = 256
    ''' <summary>
    ''' Holds at most 256 names, and get_id_list is told this bound. Only the first id_count slots
    ''' are ever read.
    ''' </summary>
    Private id_list(MAX_ID - 1) As String       ' id_list[] はここで宣言する
    Private id_count As Integer                 ' id_list[] の要素数
    Private Sub setup_list()
        ' The returned count drives both the combo fill and get_id's empty check. When it is 0 the
        ' combo stays empty and shows the "----" placeholder.
        id_count = EngAPI.M_SUBST.get_id_list(id_list, MAX_ID)
        Me.cbId.Items.Clear()
        Me.cbId.Text = "----"
        If (id_count > 0) Then
            For i As Integer = 0 To id_count - 1
                Me.cbId.Items.Add(id_list(i))
            Next
            ' Selecting the first item replaces the "----" text set above, so cbId.Text becomes a
            ' real ID whenever at least one ID exists.
            Me.cbId.SelectedIndex = 0
        End If
    End Sub
    '===============================================================================
    '  ID選択
    '===============================================================================
    Private Function get_id() As String
        ' With no IDs the placeholder "----" is never sent to the engine: obj_info is reset to a
        ' blank record and the empty string tells the callers to stop.
        If (id_count = 0) Then
            obj_info = New CYVADOR.TSUBST_INFO
            Return ""
        End If

        ' Clearing the record before the engine call keeps fields from the previously selected ID
        ' out of obj_info. substid is then forced to the combo text, whatever the get call
        ' returns.
        obj_info.clear()
        EngAPI.M_SUBST.[get](Me.cbId.Text, obj_info)
        obj_info.substid = Me.cbId.Text
        Return Me.cbId.Text
    End Function
    '===============================================================================
    '  Log出力
    '===============================================================================
    Private Sub OutLog(ByVal str As String)
        ' The line feed is appended here, so a caller that adds its own vbLf produces an extra
        ' blank line in the log.
        DshLog.log(str & vbLf)
    End Sub
    Private Sub disp_obj_info()
        disp_substrate_info.disp_TSUBST_INFO(obj_info)
        ' Logs an empty line to separate the record dump from later log output.
        OutLog("")
    End Sub
    '  IDの新規登録
    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim id As String = ""
        Dim ei As Integer
        ' A nonzero return means the dialog was cancelled. SUBSTID001 is the default text offered,
        ' and id holds the name used in the steps below.
        ei = dlg_id.DlgBox("Allocate SUBSTID ", "AllocateY?SUBSTID?e?WfO`UD" & ChrW(2), "SUBSTID001", id)

        ' OKかCancel
        If (ei <> 0) Then Return

        ' The result is only logged. The list is reloaded whether or not the allocation succeeded.
        ei = EngAPI.M_SUBST.allocate_id(id)
        OutLog("  obj_info.alloc_id() ei = " & ei.ToString)

        ' ComboBoxを更新
        setup_list()

        ' 新規登録したID を選択する
        For i As Integer = 0 To id_count - 1
            ' If the new ID is in the reloaded list it is selected and the handler stops.
            ' Otherwise the code below still points obj_info at that ID, so the per-field buttons
            ' act on it.
            If id_list(i) = id Then
                Me.cbId.SelectedIndex = i
                Return
            End If
        Next

        ' 該当するID がない
        obj_info.clear()
        ' obj_info now carries only this ID with cleared fields, and nothing is sent to the engine
        ' at this step.
        obj_info.substid = id
    End Sub
    '===============================================================================
    '  IDリストの取得
    '===============================================================================
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        ' This fetch is only for logging. setup_list below fetches the list again and rebuilds the
        ' combo.
        id_count = EngAPI.M_SUBST.get_id_list(id_list, MAX_ID)
        OutLog("  GetList() id_count = " & id_count.ToString)
        For i As Integer = 0 To id_count - 1
            ' With id_count = 3 this logs "    0. = name" through "    2. = name", the index
            ' padded to width 3. The extra vbLf leaves a blank line after each entry.
            OutLog("   " & i.ToString.PadLeft(3) & ". = " & id_list(i) & vbLf)
        Next i

        ' ComboBoxを更新
        setup_list()
    End Sub
    '===============================================================================
    '  set,get
    '===============================================================================
    Private obj_info As New CYVADOR.TSUBST_INFO
    '  set
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        Dim ei As Integer
        ' get_id's return value is only used for the empty check here, because the record it
        ' loaded is discarded on the next line.
        Dim id As String = Me.get_id()
        ' ID がなければ終わる
        If id = "" Then
            OutLog(" !! no ID available")
            Return
        End If

        ' A fresh record is built before setup_subst_info fills it, so any values typed earlier
        ' through the single-field Set buttons are replaced by what the controls show now.
        obj_info = New CYVADOR.TSUBST_INFO(id)
        setup_subst_info()
        ' Sends the whole record built from the controls, including the history list when h_count
        ' > 0, and logs the engine result.
        ei = EngAPI.M_SUBST.[set](id, obj_info)
        OutLog("  set()  ei=" & ei.ToString)
        disp_obj_info()
    End Sub
    '  get
    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim ei As Integer
        ' get_id already reloads obj_info, but the record shown in the end comes from the separate
        ' fetch into tmp below.
        Dim id As String = Me.get_id()
        If id = "" Then
            OutLog(" !! no ID available")
            Return
        End If

        ' EngAPI.M_SUBST.get(id, obj_info) とはしないこと。
        ' 仮にデータがなかった場合 obj_info には、以前取得済みの値が残ってしまう

        Dim tmp As New TSUBST_INFO
        ' A negative result means the ID is unknown. obj_info then holds only the ID that get_id
        ' set.
        ei = EngAPI.M_SUBST.[get](id, tmp)
        ' Only a non-negative result reaches obj_info.
        If (ei < 0) Then
            OutLog(" !! " & id & " not found")
            Return
        End If

        ' Both a zero and a positive result are copied into obj_info. Only zero also prints the
        ' record, so a positive result updates obj_info without showing it.
        obj_info.clear()
        TSUBST_INFO.copy(obj_info, tmp)
        If (ei = 0) Then disp_obj_info()
    End Sub
    '  削除
    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        ' Takes the combo text directly, without get_id's empty-list check, and ignores the engine
        ' result. obj_info keeps whatever it held before.
        EngAPI.M_SUBST.delete(Me.cbId.Text)
        OutLog("  " & Me.cbId.Text & "  obj_info.delete()  ")

        ' Reloads the combo so the deleted ID disappears and the first remaining ID, if any, is
        ' selected.
        setup_list()
    End Sub
    '===============================================================================
    '  個別データのget/set
    '===============================================================================
    Private Sub btnSetAcqID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetAcqID.Click
        ' The single-field Set buttons change only the local obj_info. Nothing reaches the engine
        ' until Set, and Set rebuilds the record from the controls anyway.
        obj_info.acquired_id = Me.txtAcqID.Text
        OutLog("  obj_info.acquired_id(set) = " & obj_info.acquired_id)
    End Sub
    Private Sub btnGetAcqID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetAcqID.Click
        ' Shows what obj_info holds now, which may come from get_id, Get, or an earlier
        ' single-field Set.
        OutLog("  obj_info.acquired_id(get) = " & obj_info.acquired_id)
    End Sub

    Private Sub btnSetLotId_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetLotId.Click
        obj_info.lotid = Me.txtLotId.Text
        OutLog("  obj_info.lot_id(set) = " & obj_info.lotid)
    End Sub
    Private Sub btnGetLotId_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetLotId.Click
        OutLog("  obj_info.lot_id(get) = " & obj_info.lotid)
    End Sub

    Private Sub btnSetLocId_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetLocId.Click
        ' Location, source and destination take the combo text, so a value typed by the user is
        ' stored as it stands, even if it is not in the LOC-n list.
        obj_info.location = Me.cbSubstLoc.Text
        OutLog("  obj_info.location(set) = " & obj_info.location)
    End Sub
    Private Sub btnGetLocId_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetLocId.Click
        OutLog("  obj_info.location(get) = " & obj_info.location)
    End Sub

    Private Sub btnSetSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetSource.Click
        obj_info.source = Me.cbSource.Text
        OutLog("  obj_info.source(set) = " & obj_info.source)
    End Sub
    Private Sub btnGetSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetSource.Click
        OutLog("  obj_info.source(get) = " & obj_info.source)
    End Sub

    Private Sub btnSetDest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetDest.Click
        obj_info.destination = Me.cbDest.Text
        OutLog("  obj_info.destination(set) = " & obj_info.destination)
    End Sub
    Private Sub btnGetDest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetDest.Click
        OutLog("  obj_info.destination(get) = " & obj_info.destination)
    End Sub

    Private Sub btnSetBatchLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetBatchLoc.Click
        obj_info.batch_location = Me.txtBatchLocID.Text
        OutLog("  obj_info.batch_location(set) = " & obj_info.batch_location)
    End Sub
    Private Sub btnGetBatchLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetBatchLoc.Click
        OutLog("  obj_info.batch_location(get) = " & obj_info.batch_location)
    End Sub

    Private Sub btnSetPosInBat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetPosInBat.Click
        ' Stored as the raw text box string, with no numeric check.
        obj_info.pos_in_batch = Me.txtPosInBatch.Text
        OutLog("  obj_info.pos_in_batch(set) = " & obj_info.pos_in_batch)
    End Sub
    Private Sub btnGetPosInBat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetPosInBat.Click
        OutLog("  obj_info.pos_in_batch(get) = " & obj_info.pos_in_batch)
    End Sub

    Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        ' The enum-like fields store the combo's SelectedIndex, so the item order in
        ' setup_state_list defines the values. For example, choosing AtDestination stores 2, and a
        ' combo with nothing selected stores -1.
        obj_info.state = Me.cbStatus.SelectedIndex
        OutLog("  obj_info.state(set) = " & obj_info.state.ToString)
    End Sub
    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetState.Click
        OutLog("  obj_info.state(get) = " & obj_info.state.ToString)
    End Sub

    Private Sub btnSetIdStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetIdStatus.Click
        obj_info.id_status = Me.cbIdStatus.SelectedIndex
        OutLog("  obj_info.id_status(set) = " & obj_info.id_status.ToString)
    End Sub
    Private Sub btnGetIdStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIdStatus.Click
        OutLog("  obj_info.id_status(get) = " & obj_info.id_status.ToString)
    End Sub

    Private Sub btnSetMateStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetMateStat.Click
        obj_info.material_status = Me.cbMaterialStatus.SelectedIndex
        OutLog("  obj_info.material_status(set) = " & obj_info.material_status.ToString)
    End Sub
    Private Sub btnGetMateStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetMateStat.Click
        OutLog("  obj_info.material_status(get) = " & obj_info.material_status.ToString)
    End Sub

    Private Sub btnSetProcState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetProcState.Click
        ' With the items added in setup_state_list, choosing Processed stores 2 and choosing Lost
        ' stores 6.
        obj_info.proc_state = Me.cbProcState.SelectedIndex
        OutLog("  obj_info.proc_state(set) = " & obj_info.proc_state.ToString)
    End Sub
    Private Sub btnGetProcState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetProcState.Click
        OutLog("  obj_info.proc_state(get) = " & obj_info.proc_state.ToString)
    End Sub

    Private Sub btnSetLocStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetLocStat.Click
        obj_info.loc_state = Me.cbLocState.SelectedIndex
        OutLog("  obj_info.loc_state(set) = " & obj_info.loc_state.ToString)
    End Sub
    Private Sub btnGetLocStat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetLocStat.Click
        OutLog("  obj_info.loc_state(get) = " & obj_info.loc_state.ToString)
    End Sub

    Private Sub btnSetType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetType.Click
        ' Choosing Mask stores 3, its position in the Wafer, FlatPanel, CD, Mask list.
        obj_info.type = Me.cbType.SelectedIndex
        OutLog("  obj_info.type(set) = " & obj_info.type.ToString)
    End Sub
    Private Sub btnGetType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetType.Click
        OutLog("  obj_info.type(get) = " & obj_info.type.ToString)
    End Sub

    Private Sub btnSetUsage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetUsage.Click
        obj_info.usage = Me.cbUsage.SelectedIndex
        OutLog("  obj_info.usage(set) = " & obj_info.usage.ToString)
    End Sub
    Private Sub btnGetUsage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetUsage.Click
        OutLog("  obj_info.usage(get) = " & obj_info.usage.ToString)
    End Sub
    '===============================================================================
    '  LocHistの設定
    '===============================================================================
    Private h_count As Integer = 0
    ''' <summary>
    ''' An upper bound of -1 gives a zero-length array, so h_count always equals the array's length.
    ''' </summary>
    Private h_list(-1) As CYVADOR.TSUBST_LOC_HIST
    Private Sub btnResetLocHist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetLocHist.Click
        h_count = 0
        ' Only the pending list is emptied. obj_info keeps any history it already holds until the
        ' next Set or Get replaces the record.
        ReDim h_list(-1)
    End Sub
    Private Sub btnAddLocHist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddLocHist.Click
        Dim loc As String = Me.cbHLocId.Text
        Dim time_in As String = Me.txtTimeIn.Text
        Dim time_out As String = Me.txtTimeOut.Text

        ' Grows the array by exactly one slot. With h_count = 2 the upper bound becomes 2, the new
        ' entry goes at index 2, and h_count then becomes 3.
        ReDim Preserve h_list(h_count)
        ' Each slot gets its own new object, so later entries never share or overwrite an earlier
        ' entry's fields.
        h_list(h_count) = New CYVADOR.TSUBST_LOC_HIST
        h_list(h_count).location = loc
        h_list(h_count).time_in = time_in
        h_list(h_count).time_out = time_out

        h_count += 1
    End Sub
    Private Sub btnGetLocHist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetLocHist.Click
        ' Prints the history held in obj_info, not the pending h_list, so entries added here show
        ' only after Set or Get brings them into obj_info.
        disp_substrate_info.disp_TSUBST_LOC_HIST(obj_info)
        OutLog("")
    End Sub


    Private Sub btnGetHistCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetHistCount.Click
        OutLog("  obj_info.hist_count = " & obj_info.hist_count.ToString)
    End Sub
    '===============================================================================
    '  LocHistの時間入力
    '===============================================================================
    Private Sub txtTimeIn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A throwaway history object is created only to call GetTime. The result fills the text
        ' box for the next Add.
        Dim h As New CYVADOR.TSUBST_LOC_HIST
        Me.txtTimeIn.Text = h.GetTime()
    End Sub
    Private Sub txtTimeOut_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim h As New CYVADOR.TSUBST_LOC_HIST
        Me.txtTimeOut.Text = h.GetTime()
    End Sub
    ''' <summary>
    ''' Not wired to an event, so it runs only from Load. Each call raises the shared counter by one
    ''' before building the name.
    ''' </summary>
    Private Sub txtHLocId_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        loc_no += 1
        Me.cbHLocId.Text = "LOCID-" & loc_no.ToString
    End Sub
    '===============================================================================
    '  Subst情報の設定
    '===============================================================================
    Private Sub setup_subst_info()
        ' All controls are read first and then copied into obj_info. The caller must have created
        ' obj_info already, because the record is filled in place.
        Dim acquired_id As String = Me.txtAcqID.Text
        Dim lotid As String = Me.txtLotId.Text
        Dim substloc As String = Me.cbSubstLoc.Text
        Dim source As String = Me.cbSource.Text
        Dim destination As String = Me.cbDest.Text
        Dim batch_loc As String = Me.txtBatchLocID.Text
        Dim pos_in_batch As String = Me.txtPosInBatch.Text
        ' These are combo indexes rather than text, and they hold -1 if a combo has no selection.
        Dim state As Integer = Me.cbStatus.SelectedIndex
        Dim material_status As Integer = Me.cbMaterialStatus.SelectedIndex
        Dim proc_state As Integer = Me.cbProcState.SelectedIndex
        Dim loc_state As Integer = Me.cbLocState.SelectedIndex
        Dim usage As Integer = Me.cbUsage.SelectedIndex
        Dim type As Integer = Me.cbType.SelectedIndex
        Dim id_status As Integer = Me.cbIdStatus.SelectedIndex

        obj_info.acquired_id = acquired_id
        obj_info.lotid = lotid
        obj_info.location = substloc
        obj_info.source = source
        obj_info.destination = destination
        obj_info.batch_location = batch_loc
        obj_info.pos_in_batch = pos_in_batch
        obj_info.state = state
        obj_info.material_status = material_status
        obj_info.proc_state = proc_state
        obj_info.loc_state = loc_state
        obj_info.usage = usage
        obj_info.type = type
        obj_info.id_status = id_status

        ' The history is attached only when entries exist. After a reset, Set sends a record
        ' without history, because obj_info was just rebuilt fresh.
        If (h_count > 0) Then obj_info.set_TSUBST_LOC_HIST_list(h_list, h_count)
    End Sub
    '===============================================================================
    '  State情報の設定
    '===============================================================================
    Private Sub setup_state_list()
        ' Each list is cleared before items are added, so calling this again does not duplicate
        ' entries. The first item is selected so no index starts at -1.
        Me.cbStatus.Items.Clear()
        Me.cbStatus.Items.Add("AtSource")
        Me.cbStatus.Items.Add("AtWork")
        Me.cbStatus.Items.Add("AtDestination")
        Me.cbStatus.SelectedIndex = 0

        Me.cbMaterialStatus.Items.Clear()
        Me.cbMaterialStatus.Items.Add("State-0")
        Me.cbMaterialStatus.Items.Add("State-1")
        Me.cbMaterialStatus.Items.Add("State-2")
        Me.cbMaterialStatus.SelectedIndex = 0

        Me.cbProcState.Items.Clear()
        Me.cbProcState.Items.Add("NeedsProcessing")
        Me.cbProcState.Items.Add("InProcess")
        Me.cbProcState.Items.Add("Processed")
        Me.cbProcState.Items.Add("Aborted")
        Me.cbProcState.Items.Add("Stopped")
        Me.cbProcState.Items.Add("Rejected")
        Me.cbProcState.Items.Add("Lost")
        Me.cbProcState.SelectedIndex = 0

        Me.cbLocState.Items.Clear()
        Me.cbLocState.Items.Add("Unoccupied")
        Me.cbLocState.Items.Add("Occupied")
        Me.cbLocState.SelectedIndex = 0

        Me.cbUsage.Items.Clear()
        Me.cbUsage.Items.Add("Product")
        Me.cbUsage.Items.Add("Test")
        Me.cbUsage.Items.Add("Filler")
        Me.cbUsage.SelectedIndex = 0

        Me.cbType.Items.Clear()
        Me.cbType.Items.Add("Wafer")
        Me.cbType.Items.Add("FlatPanel")
        Me.cbType.Items.Add("CD")
        Me.cbType.Items.Add("Mask")
        Me.cbType.SelectedIndex = 0

        Me.cbIdStatus.Items.Clear()
        Me.cbIdStatus.Items.Add("NotConfirmed")
        Me.cbIdStatus.Items.Add("WaitingForHost")
        Me.cbIdStatus.Items.Add("Confirmed")
        Me.cbIdStatus.Items.Add("ConfirmationFailed")
        Me.cbIdStatus.SelectedIndex = 0

        Me.cbSubstLoc.Items.Clear()
        ' Ten names, LOC-0 through LOC-9. Index 2 selects LOC-2 as the default substrate location.
        For i As Integer = 0 To 9
            Me.cbSubstLoc.Items.Add("LOC-" & i.ToString)
        Next i
        Me.cbSubstLoc.SelectedIndex = 2

        Me.cbHLocId.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbHLocId.Items.Add("LOC-" & i.ToString)
        Next i
        Me.cbHLocId.SelectedIndex = 2

        Me.cbSource.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbSource.Items.Add("LOC-" & i.ToString)
        Next i
        Me.cbSource.SelectedIndex = 0

        Me.cbDest.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbDest.Items.Add("LOC-" & i.ToString)
        Next i
        ' Defaults differ per combo: source starts at LOC-0 and destination at LOC-3.
        Me.cbDest.SelectedIndex = 3
    End Sub
    '===============================================================================
    '  時間の更新ボタン
    '===============================================================================
    Private Function get_and_set_time() As String
        ' Returns GetTime's text from a temporary object. Despite the name, it sets nothing
        ' itself, and the callers put the value into a text box.
        Dim h As New CYVADOR.TSUBST_LOC_HIST
        Return h.GetTime()
    End Function
    Private Sub btnUpdateIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateIn.Click
        Me.txtTimeIn.Text = get_and_set_time()
    End Sub
    Private Sub btnUpdateOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateOut.Click
        Me.txtTimeOut.Text = get_and_set_time()
    End Sub
    ''' <summary>
    ''' This handler is wired to the double-click event. The unwired txtTimeIn_DoubleClick above
    ''' does the same work for Load.
    ''' </summary>
    Private Sub txtTimeIn_DoubleClick_1(sender As Object, e As EventArgs) Handles txtTimeIn.DoubleClick
        Me.txtTimeIn.Text = get_and_set_time()
    End Sub

    Private Sub txtTimeOut_DoubleClick_1(sender As Object, e As EventArgs) Handles txtTimeOut.DoubleClick
        Me.txtTimeOut.Text = get_and_set_time()
    End Sub
End Class
