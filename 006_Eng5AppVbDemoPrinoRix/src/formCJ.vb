' A Windows Forms test panel for control jobs. It fills combo boxes from the engine's control job,
' carrier, process job and collection event lists, and builds a TCJ_INFO attribute by attribute
' from the form's fields. It stores, reads and deletes jobs through EngAPI.M_CJ, and sends S14F9,
' S14F11 and S16F27, either with a callback or by waiting for the reply. Callback replies arrive
' in shared functions, which reach the form only through the shared handle h_this and two private
' window messages handled in WndProc. Repeated S14F9 sending uses timer1 with the shared cont_flag
' and ready_flag: each tick sends once and stops the timer, and the reply path raises a message
' that restarts it.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports CYVADOR

Public Partial Class formCJ
    ''' <summary>
    ''' Caps every list read from the engine: each array below is sized to it, and it is passed with
    ''' each get_id_list call as the array's capacity.
    ''' </summary>
    Private Const MAX_ID As Integer = 512
    Public eqid As Integer
    ''' <summary>
    ''' id_list entry i is the same ID as cbId item i, because setup_list adds them in order, so
    ''' handlers index id_list with cbId.SelectedIndex.
    ''' </summary>
    Private id_list As String() = New String(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    Private carid_list As String() = New String(MAX_ID - 1) {}
    Private carname_list As String() = New String(MAX_ID - 1) {}
    Private prjid_list As String() = New String(MAX_ID - 1) {}
    Private prjname_list As String() = New String(MAX_ID - 1) {}
    ''' <summary>
    ''' ceid_list and cename_list are filled in parallel by one call; cbCeid shows the names, and
    ''' setup_cj_info reads the numeric CEID at the same index.
    ''' </summary>
    Private ceid_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private cename_list As String() = New String(MAX_ID - 1) {}
    Private fm As formMain
    ''' <summary>
    ''' Working control job shared by the Set, Get, state and timer paths; Load replaces it with a
    ''' fresh instance before the lists are filled.
    ''' </summary>
    Private obj_info As CYVADOR.TCJ_INFO = New TCJ_INFO()
    ''' <summary>
    ''' Each count is the number of valid entries from the last list read; array slots at or past
    ''' the count hold nothing current.
    ''' </summary>
    Private id_count As Integer
    Private carid_count As Integer
    Private prjid_count As Integer
    Private ceid_count As Integer
    ''' <summary>
    ''' errinfo9 and errinfo11 receive the reply in wait mode; erinfo27 is created anew before each
    ''' S16F27 send.
    ''' </summary>
    Private errinfo9 As CYVADOR.TOBJ_S14_ERR_INFO
    Private errinfo11 As CYVADOR.TOBJ_S14_ERR_INFO
    Private erinfo27 As CYVADOR.TCJ_CMD_ERR_INFO
    Public Sub New()
        InitializeComponent()
    End Sub
    
    ''' <summary>
    ''' Places the form at the top of the screen, next to the right edge of the main form, and
    ''' disables every send control when fm.ck_equip() returns True. It then fills all combo boxes
    ''' and selects the fifth interval entry as the default.
    ''' </summary>
    Private Sub formCJ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' Shared callbacks and the wait path post messages to h_this, so it must be set before any
        ' send; it stays zero until Load runs.
        h_this = Me.Handle
        If fm.ck_equip() Then
            btnS14F9.Enabled = False
            btnS14F11.Enabled = False
            gbS16F27.Enabled = False
            btnCont.Enabled = False
        End If
        obj_info = New CYVADOR.TCJ_INFO()
        setup_list()
        setup_state_list()
        setup_cj_cmd_list()
        cbInterval.SelectedIndex = 4
    End Sub
    
    ''' <summary>
    ''' Clears the form reference in class_formid and re-enables the main form's button, so another
    ''' CJ form can be opened later.
    ''' </summary>
    Private Sub formCJ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fCJ = Nothing
        fm.btnCj.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_CJ)
    End Sub
    
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub
    
    ''' <summary>
    ''' Appends a line feed so that each OutLog call ends its own line in the log.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        DshLog.log((str & vbLf))
    End Sub
    
    Private Sub disp_obj_info()
        disp_cj_info.disp_class_CJ(obj_info)
        OutLog("")
    End Sub
    
    ''' <summary>
    ''' Returns "" when no ID is selected, and callers treat "" as a reason to stop. Otherwise it
    ''' returns the displayed text rather than the id_list entry.
    ''' </summary>
    Private Function get_id() As String
        If cbId.SelectedIndex = -1 Then
            OutLog(" no cjid")
            Return ""
        End If
        Return cbId.Text
    End Function
    
    ''' <summary>
    ''' Rereads all four lists from the engine and rebuilds their combo boxes. An empty list leaves
    ''' its boxes cleared with "----" shown and no selection; a non-empty list selects its first
    ''' entry. Called after allocate, get-list and delete, so those leave the first ID selected
    ''' unless the caller reselects.
    ''' </summary>
    Private Sub setup_list()
        id_count = CYVADOR.EngAPI.M_CJ.get_id_list(id_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        ''' CARRID
        carid_count = CYVADOR.EngAPI.M_CAR.get_id_list(carid_list, MAX_ID)
        cbCaridInput.Items.Clear()
        cbCaridInput.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCaridInput.Items.Add(carid_list(i))
            Next
            cbCaridInput.SelectedIndex = 0
        End If
        cbCaridStatus.Items.Clear()
        cbCaridStatus.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCaridStatus.Items.Add(carid_list(i))
            Next
            cbCaridStatus.SelectedIndex = 0
        End If
        cbCaridSrc.Items.Clear()
        cbCaridSrc.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCaridSrc.Items.Add(carid_list(i))
            Next
            cbCaridSrc.SelectedIndex = 0
        End If
        cbCaridDst.Items.Clear()
        cbCaridDst.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCaridDst.Items.Add(carid_list(i))
            Next
            cbCaridDst.SelectedIndex = 0
        End If
        ''' PRJOBID
        prjid_count = CYVADOR.EngAPI.M_PRJ.get_id_list(prjid_list, MAX_ID)
        cbPrjidCurrent.Items.Clear()
        cbPrjidCurrent.Text = "----"
        If prjid_count > 0 Then
            For i As Integer = 0 To prjid_count - 1
                cbPrjidCurrent.Items.Add(prjid_list(i))
            Next
            cbPrjidCurrent.SelectedIndex = 0
        End If
        cbPrjidProc.Items.Clear()
        cbPrjidProc.Text = "----"
        If prjid_count > 0 Then
            For i As Integer = 0 To prjid_count - 1
                cbPrjidProc.Items.Add(prjid_list(i))
            Next
            cbPrjidProc.SelectedIndex = 0
        End If
        cbPrjidState.Items.Clear()
        cbPrjidState.Text = "----"
        If prjid_count > 0 Then
            For i As Integer = 0 To prjid_count - 1
                cbPrjidState.Items.Add(prjid_list(i))
            Next
            cbPrjidState.SelectedIndex = 0
        End If
        ''' CEID
        ceid_count = CYVADOR.EngAPI.M_CE.get_id_name_list(ceid_list, cename_list, MAX_ID)
        ' cbCeid gets no placeholder text; it lists names only, and the CEID value is looked up by
        ' index in setup_cj_info.
        cbCeid.Items.Clear()
        If ceid_count > 0 Then
            For i As Integer = 0 To ceid_count - 1
                cbCeid.Items.Add(cename_list(i))
            Next
            cbCeid.SelectedIndex = 0
        End If
    End Sub
    
    ''' <summary>
    ''' The dialog returns 0 when an ID was entered, with "CJID001" offered as the default. After
    ''' allocation the lists are reread and the new ID is selected by matching id_list; if it is not
    ''' found, the first entry stays selected.
    ''' </summary>
    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim ei As Integer
        Dim new_id As String = ""
        ei = dlg_id.DlgBox("Allocate CJID ", "AllocateするCJIDを入力してください。", "CJID001", new_id)
        If ei = 0 Then
            CYVADOR.EngAPI.M_CJ.allocate_id(new_id)
            OutLog("  obj_info.alloc_id() ei = " & ei.ToString())
            setup_list()
            For i As Integer = 0 To id_count - 1
                If id_list(i) = new_id Then
                    cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub
    
    ''' <summary>
    ''' Logs each ID with its index padded to three columns, so index 7 prints as "  7. = ID", then
    ''' rebuilds the combo boxes, which reads the list again.
    ''' </summary>
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        id_count = CYVADOR.EngAPI.M_CJ.get_id_list(id_list, MAX_ID)
        OutLog("  GetList() id_count = " & id_count.ToString())
        For i As Integer = 0 To id_count - 1
            OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i) & vbLf)
        Next
        setup_list()
    End Sub
    
    ''' <summary>
    ''' Nothing is stored when setup_cj_info returns -1, meaning no CJ IDs exist. Otherwise the
    ''' built job is stored under its own cjid and displayed.
    ''' </summary>
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        Dim ei As Integer
        ei = setup_cj_info()
        If ei <> 0 Then
            Return
        End If
        ei = CYVADOR.EngAPI.M_CJ.[set](obj_info.cjid, obj_info)
        OutLog("  obj_info.set()  ei=" & ei.ToString())
        disp_obj_info()
    End Sub
    
    ''' <summary>
    ''' Reads the job for the selected id_list entry into obj_info; a negative ei means failure and
    ''' skips the display.
    ''' </summary>
    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim ei As Integer
        If cbId.SelectedIndex < 0 Then
            Return
        End If
        ei = CYVADOR.EngAPI.M_CJ.[get](id_list(cbId.SelectedIndex), obj_info)
        OutLog("  obj_info.get() ei=" & ei.ToString())
        If ei >= 0 Then
            disp_obj_info()
        End If
    End Sub
    
    ''' <summary>
    ''' After deletion the lists are reread, so the selection moves to the first remaining ID, or to
    ''' "----" when none remain.
    ''' </summary>
    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        If cbId.SelectedIndex < 0 Then
            Return
        End If
        CYVADOR.EngAPI.M_CJ.delete(id_list(cbId.SelectedIndex))
        OutLog("  obj_info.delete() ")
        setup_list()
    End Sub
    
    ''' <summary>
    ''' The combo index becomes the state number, in the order setup_state_list adds the names, so
    ''' Queued is 0 and Completed is 5. Only the in-memory obj_info changes.
    ''' </summary>
    Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        obj_info.state = System.Convert.ToInt32(cbState.SelectedIndex)
    End Sub
    
    ''' <summary>
    ''' Shows the state held in obj_info as last read or built, not a fresh value from the engine.
    ''' </summary>
    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetState.Click
        Dim state As Integer
        state = obj_info.state
        OutLog("    prjid = " & cbId.Text & "  state = " & state.ToString())
    End Sub
    
    ''' <summary>
    ''' Returns -1 when no CJ IDs are loaded and 0 otherwise. One TOBJ_ATTR_INFO is reused for every
    ''' attribute: each block sets attr_index, derives attrid from it with GetSubstAttrIdByIndex,
    ''' fills one field, calls add_attr and clears the object, so the next block starts from a
    ''' cleared object.
    ''' </summary>
    Private Function setup_cj_info() As Integer
        ''' cj_list入力
        If id_count = 0 Then
            Return -1
        End If
        ' id_count > 0 means setup_list selected index 0, so cbId has a selection here unless the
        ' user cleared it.
        Dim kcjid As String = id_list(cbId.SelectedIndex)
        Dim kobjspec As String = txtObjspec.Text
        ''' objspec
        Dim kobjtype As String = txtObjtype.Text
        ''' objtype
        obj_info.init_set(kcjid, kobjspec, kobjtype)
        ' init_set keeps the attributes of the job set before; this job's own are added below.
        obj_info.attr_count = 0
        ''' attr_index 0 : ObjID
        Dim attr As TOBJ_ATTR_INFO = New TOBJ_ATTR_INFO()
        Dim i As Integer
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_CJID
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.cjid = kcjid
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 1 : Carrier Input Spec
        Dim kcarid As String = cbCaridInput.Text
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_CAR_IN_SPEC_LIST
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        ' A fresh TOBJ_TEXT_INFO holds only this carrier ID; the log shows its text_count after
        ' the text is appended.
        attr.car_input_spec_list = New TOBJ_TEXT_INFO()
        attr.car_input_spec_list.text = attr.car_input_spec_list.text + kcarid
        OutLog(" carid_input = " & kcarid & "  count=" & attr.car_input_spec_list.text_count.ToString())
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 2 : CurrentPrjobID
        Dim kprjid As String = cbPrjidCurrent.Text
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_CURR_PRJOB_LIST
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.curr_prjob_list = New TOBJ_TEXT_INFO()
        attr.curr_prjob_list.text = attr.curr_prjob_list.text + kprjid
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 3 : Set Data Collection Plan
        Dim kdata_collect_plan As String
        kdata_collect_plan = txtCollect.Text
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_DC_PLAN
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.data_collect_plan = kdata_collect_plan
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 4 : Set MtrlOutByStatusReport
        Dim kcarid_status As String = cbCaridStatus.Text
        Dim kmtrl_status As Integer = cbMtrlStatus.SelectedIndex
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_MTRL_OUT_STATE_LIST
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        ' One material-out status entry. The loop adds slot IDs 1 to 25, as i + 1 for i = 0 to 24.
        attr.mtrl_out_state_list = New TMTRL_OUT_STAT_LIST()
        attr.mtrl_out_state_list.mtr_list = New TMTRL_OUT_STAT(0) {}
        attr.mtrl_out_state_list.count = 1
        attr.mtrl_out_state_list.mtr_list(0) = New TMTRL_OUT_STAT()
        attr.mtrl_out_state_list.mtr_list(0).initial_set(kmtrl_status, kcarid_status)
        attr.mtrl_out_state_list.mtr_list(0).slotid_list = New Integer(24) {}
        For i = 0 To 24
            attr.mtrl_out_state_list.mtr_list(0).add_slotid_list(i + 1)
        Next
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 5 : List Of MtrlOutSpec
        Dim src_carid As String = cbCaridSrc.Text
        Dim dst_carid As String = cbCaridDst.Text
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_MTRL_OUT_SPEC_LIST
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.mtrl_out_spec_list = New TMTRL_OUT_SPEC_LIST()
        ' New X(-1) {} creates zero-length arrays, so each list starts empty and grows through
        ' add. Source slots become 3 to 27 (i + 3) and destination slots 5 to 29 (i + 5).
        attr.mtrl_out_spec_list.mtrs_list = New TMTRL_OUT_SPEC(-1) {}
        Dim one_spec As TMTRL_OUT_SPEC = New TMTRL_OUT_SPEC()
        one_spec.initial_set(src_carid, dst_carid)
        one_spec.src_slotid_list = New Integer(-1) {}
        For i = 0 To 24
            one_spec.add_src_slotid_list(i + 3)
        Next
        one_spec.dst_slotid_list = New Integer(-1) {}
        For i = 0 To 24
            one_spec.add_dst_slotid_list(i + 5)
        Next
        attr.mtrl_out_spec_list.add(one_spec)
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 6 : PauseEvent
        Dim kceid As UInteger = ceid_list(cbCeid.SelectedIndex)
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_PAUSE_EVENTS
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.pause_event_list = New TPAUSE_EVENT()
        attr.pause_event_list.ceid = attr.pause_event_list.ceid + kceid
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 7 : ProcessingCtrlSpec		///
        Dim kprjid_pcs As String
        Dim kctrl_rule_name As String
        Dim kctrl_value As String
        Dim koutput_state As Integer
        Dim koutput_val As String
        kprjid_pcs = cbPrjidProc.Text
        kctrl_rule_name = txtControlName.Text
        kctrl_value = txtControlVal.Text
        koutput_state = cbOutputStatus.SelectedIndex
        koutput_val = txtOutputVal.Text
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_CTRL_SPEC_LIST
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        Dim one_cspec As TCTRL_SPEC
        one_cspec = New TCTRL_SPEC()
        one_cspec.prjid = kprjid_pcs
        Dim one_rule As TCTRL_RULE
        one_rule = New TCTRL_RULE()
        ' The control value and output value are copied as ANSI bytes into CoTaskMem, and each is
        ' passed to set with its byte length from get_str_byte_length.
        Dim ptr As IntPtr = Marshal.StringToCoTaskMemAnsi(kctrl_value)
        Dim ctrl_val_count As Integer = CYVADOR.class_str.get_str_byte_length(kctrl_value)
        one_rule.[set](kctrl_rule_name, 16, ptr, ctrl_val_count)
        one_cspec.add_ctrl_rule(one_rule)
        one_rule.clear()
        Dim one_outrule As TOUT_RULE
        one_outrule = New TOUT_RULE()
        Dim optr As IntPtr = Marshal.StringToCoTaskMemAnsi(koutput_val)
        Dim otcount As Integer = CYVADOR.class_str.get_str_byte_length(koutput_val)
        one_outrule.[set](koutput_state, 16, optr, otcount)
        one_cspec.add_out_rule(one_outrule)
        one_outrule.clear()
        attr.ctrl_spec_list = New TCTRL_SPEC_LIST()
        ' The list holds a single control spec for one process job, with one control rule and one
        ' output rule.
        attr.ctrl_spec_list.add(one_cspec)
        one_cspec.clear()
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 8 : Processing Order Mgmt		///
        Dim kpo_mgmt As Integer
        ' The index is stored directly: 0 is "---", 1 ARRIVAL (the default), 2 the optimize entry
        ' and 3 LIST.
        kpo_mgmt = cbOrderMgmt.SelectedIndex
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_PRCS_ORDER_MGMT
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.processing_order_mgmt = kpo_mgmt
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 10 : JobStartMethod		///
        Dim kjob_start As Integer
        ' The index is stored directly, so FALSE is 0 and TRUE is 1.
        kjob_start = cbJobStart.SelectedIndex
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_START_METHOD
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        attr.start_method = kjob_start
        obj_info.add_attr(attr)
        attr.clear()
        ''' attr_index 9 : Set PrJob 状態 lIST
        Dim kprjid_prj As String
        Dim kstate_prj As Integer
        kprjid_prj = cbPrjidState.Text
        kstate_prj = cbPrjState.SelectedIndex
        ' This attribute is added after IX_START_METHOD, so it is the last one passed to add_attr.
        attr.attr_index = CYVADOR.TCJ_INFO_DEFINE.IX_PRJOB_STATE
        attr.attrid = CYVADOR.class_ObjTab.GetSubstAttrIdByIndex(attr.attr_index)
        Dim one_prj_state As TPRJ_STATE
        one_prj_state = New TPRJ_STATE()
        one_prj_state.prjid = kprjid_prj
        one_prj_state.state = kstate_prj
        attr.prj_state_list = New TPRJ_STATE_LIST()
        attr.prj_state_list.add(one_prj_state)
        obj_info.add_attr(attr)
        attr.clear()
        Return 0
    End Function
    
    ''' <summary>
    ''' cbState holds fixed state names. The three numeric lists hold 0 to 9, so a selected index
    ''' equals the value it shows.
    ''' </summary>
    Private Sub setup_state_list()
        cbState.Items.Clear()
        cbState.Items.Add("Queued")
        cbState.Items.Add("Selected")
        cbState.Items.Add("WaitingForHost")
        cbState.Items.Add("Executing")
        cbState.Items.Add("Paused")
        cbState.Items.Add("Completed")
        cbState.SelectedIndex = 0
        cbMtrlStatus.Items.Clear()
        For i As Integer = 0 To 9
            cbMtrlStatus.Items.Add(i.ToString())
        Next
        cbMtrlStatus.SelectedIndex = 0
        cbOutputStatus.Items.Clear()
        For i As Integer = 0 To 9
            cbOutputStatus.Items.Add(i.ToString())
        Next
        cbOutputStatus.SelectedIndex = 0
        cbPrjState.Items.Clear()
        For i As Integer = 0 To 9
            cbPrjState.Items.Add(i.ToString())
        Next
        cbPrjState.SelectedIndex = 0
        cbOrderMgmt.Items.Clear()
        cbOrderMgmt.Items.Add("---")
        cbOrderMgmt.Items.Add("ARRIVAL")
        cbOrderMgmt.Items.Add("OPTOIMIZE")
        cbOrderMgmt.Items.Add("LIST")
        cbOrderMgmt.SelectedIndex = 1
        cbJobStart.Items.Clear()
        cbJobStart.Items.Add("FALSE")
        cbJobStart.Items.Add("TRUE")
        cbJobStart.SelectedIndex = 0
    End Sub
    
    ''' <summary>
    ''' The selected index is sent as the command code, so the order fixes the codes: CjStart is 0
    ''' and CJHOQ is 7. cbCount 0 sends no parameter and 1 attaches the name and value from the two
    ''' text boxes.
    ''' </summary>
    Private Sub setup_cj_cmd_list()
        cbCjCmd.Items.Clear()
        cbCjCmd.Items.Add("CjStart")
        cbCjCmd.Items.Add("CjPause")
        cbCjCmd.Items.Add("CjResume")
        cbCjCmd.Items.Add("CjCancel")
        cbCjCmd.Items.Add("CjDeselect")
        cbCjCmd.Items.Add("CjStop")
        cbCjCmd.Items.Add("CjAbort")
        cbCjCmd.Items.Add("CJHOQ")
        cbCjCmd.SelectedIndex = 0
        cbCount.Items.Clear()
        cbCount.Items.Add("0")
        cbCount.Items.Add("1")
        cbCount.SelectedIndex = 0
        txtParaname.Text = "S16F27Para"
        txtParaval.Text = "123456"
    End Sub
    
    ''' <summary>
    ''' Fetches the job and sends it as S14F9. In SEND mode the send is asynchronous with user
    ''' parameter 1409, and the button stays disabled until the callback posts WM_btnS14F9. In any
    ''' other mode it waits for the reply, displays errinfo9 and, in continuous mode, counts the
    ''' send. A negative ei re-enables the button.
    ''' </summary>
    Private Sub btnS14F9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS14F9.Click
        Dim send_class As CYVADOR.class_SendS14F9
        Dim ei As Integer
        Dim cjid As String = get_id()
        If cjid = "" Then
            Return
        End If
        ' This local copy hides the field, so sending never changes the form's working obj_info.
        Dim obj_info As TCJ_INFO = New TCJ_INFO()
        ei = CYVADOR.EngAPI.M_CJ.[get](cjid, obj_info)
        If ei < 0 Then
            OutLog("  ?? id not found")
        Else
            btnS14F9.Enabled = False
            send_class = New CYVADOR.class_SendS14F9()
            errinfo9 = New TOBJ_S14_ERR_INFO()
            If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
                ei = send_class.SendS14F9(obj_info, cback_s14f9, 1409)
            Else
                ei = send_class.SendS14F9_wait(obj_info, errinfo9)
                OutLog("  S14F9 send_wait() ei = " & ei.ToString())
                If ei = 0 Then
                    disp_cj_info.disp_TOBJ_S14_ERR_INFO(10, errinfo9)
                    errinfo9.Dispose()
                    If cont_flag = 1 Then
                        send_count += 1
                        ' SendMessage delivers synchronously, so WndProc has updated txtCount,
                        ' re-enabled the timer and set ready_flag before this line returns.
                        WinAPI.SendMessage(h_this, WM_s14f9_count, 0, 0)
                    End If
                End If
                btnS14F9.Enabled = True
            End If
            OutLog("  send_class.send_S14F9() ei = " & ei.ToString())
            If ei < 0 Then
                btnS14F9.Enabled = True
                OutLog("    ! CJ情報が送信できませんでした。")
            Else
                OutLog("    cjid = " & obj_info.cjid)
            End If
            obj_info.Dispose()
        End If
    End Sub
    
    ''' <summary>
    ''' The delegate lives in a shared field, so it stays alive for the class's lifetime while a
    ''' reply may still be pending.
    ''' </summary>
    Private Shared cback_s14f9 As CYVADOR.class_CALLBACK.callback_S14F10 = New CYVADOR.class_CALLBACK.callback_S14F10(AddressOf callback_S14F9)
    ''' <summary>
    ''' Shared, so it reaches the form only by SendMessage to h_this. On end_status 0 it shows the
    ''' reply and, in continuous mode, counts the send and posts WM_s14f9_count to restart the
    ''' timer. It then posts WM_btnS14F9 with wParam 1 to re-enable the button, whatever the status,
    ''' and disposes errinfo.
    ''' </summary>
    Private Shared Function callback_S14F9(ByVal end_status As Integer, ByVal errinfo As CYVADOR.TOBJ_S14_ERR_INFO, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S14F9 Callback() end_status = " & end_status.ToString() & vbLf)
        DshLog.log("    upara = " & upara.ToString() & vbLf)
        If end_status = 0 Then
            Try
                disp_cj_info.disp_TOBJ_S14_ERR_INFO(10, errinfo)
                If cont_flag = 1 Then
                    send_count += 1
                    WinAPI.SendMessage(h_this, WM_s14f9_count, 0, 0)
                    ready_flag = 1
                End If
            Catch ex As Exception
                DshLog.log("ERROR-callback !!!!!")
                Throw ex
            End Try
        End If
        WinAPI.SendMessage(h_this, WM_btnS14F9, 1, 0)
        errinfo.Dispose()
        Return 0
    End Function
    
    ''' <summary>
    ''' S14F11 sends only the cjid. The fetched job is used to confirm that the ID exists and to log
    ''' its cjid. In SEND mode the user parameter is 14011; in any other mode the reply is waited
    ''' for and displayed.
    ''' </summary>
    Private Sub btnS14F11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS14F11.Click
        Dim send_class As CYVADOR.class_SendS14F11
        Dim ei As Integer
        Dim cjid As String = get_id()
        If cjid = "" Then
            Return
        End If
        Dim obj_info As TCJ_INFO = New TCJ_INFO()
        ei = CYVADOR.EngAPI.M_CJ.[get](cjid, obj_info)
        If ei < 0 Then
            OutLog("  ?? id not found")
        Else
            send_class = New CYVADOR.class_SendS14F11()
            errinfo11 = New TOBJ_S14_ERR_INFO()
            If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
                ei = send_class.SendS14F11(cjid, cback_s14f11, 14011)
                OutLog("  send_class.send_s14f11() ei = " & ei.ToString())
                If ei < 0 Then
                    OutLog("    ! CJ情報が得られませんでした。")
                Else
                    OutLog("    cjid = " & obj_info.cjid)
                End If
            Else
                ei = send_class.SendS14F11_wait(cjid, errinfo11)
                OutLog("  S14F11 send_wait() ei = " & ei.ToString())
                If ei = 0 Then
                    disp_cj_info.disp_TOBJ_S14_ERR_INFO(12, errinfo11)
                    errinfo11.Dispose()
                End If
            End If
            obj_info.Dispose()
        End If
    End Sub
    
    Private Shared cback_s14f11 As CYVADOR.class_CALLBACK.callback_S14F12 = New CYVADOR.class_CALLBACK.callback_S14F12(AddressOf callback_S14F11)
    Private Shared Function callback_S14F11(ByVal end_status As Integer, ByVal errinfo As CYVADOR.TOBJ_S14_ERR_INFO, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S14F11 Callback() end_status = " & end_status.ToString() & vbLf)
        DshLog.log("    upara = " & upara.ToString() & vbLf)
        If end_status = 0 Then
            disp_cj_info.disp_TOBJ_S14_ERR_INFO(12, errinfo)
        End If
        errinfo.Dispose()
        Return 0
    End Function
    
    ''' <summary>
    ''' Builds a control job command from the selected command code and optional parameter. It
    ''' always sends asynchronously with user parameter 16027, whatever the send mode.
    ''' </summary>
    Private Sub btnS16F27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnS16F27.Click
        Dim ei As Integer
        Dim cjid As String = get_id()
        If cjid = "" Then
            Return
        End If
        Dim cmd_info As TCJ_CMD_INFO = New TCJ_CMD_INFO()
        Dim cmd As Integer
        cmd = cbCjCmd.SelectedIndex
        If cbCount.SelectedIndex = 0 Then
            cmd_info.[set](cjid, cmd)
        Else
            Dim cmd_para As TCMD_PARA = New TCMD_PARA()
            cmd_para.set_para(txtParaname.Text, txtParaval.Text)
            cmd_info.[set](cjid, cmd, cmd_para)
        End If
        Dim send_class As CYVADOR.class_SendS16F27 = New CYVADOR.class_SendS16F27()
        erinfo27 = New TCJ_CMD_ERR_INFO()
        ei = send_class.SendS16F27(cmd_info, cback_s16f27, 16027)
        OutLog("  send_class.send_S16F27() ei = " & ei.ToString())
        cmd_info.Dispose()
    End Sub
    
    Private Shared cback_s16f27 As CYVADOR.class_CALLBACK.callback_S16F28 = New CYVADOR.class_CALLBACK.callback_S16F28(AddressOf callback_S16F27)
    ''' <summary>
    ''' Shows the command reply on end_status 0, then clears errinfo whatever the status.
    ''' </summary>
    Private Shared Function callback_S16F27(ByVal end_status As Integer, ByVal errinfo As CYVADOR.TCJ_CMD_ERR_INFO, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S16F27 Callback() end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            disp_cj_info.disp_TCJ_CMD_ERR_INFO(errinfo)
        End If
        errinfo.clear()
        Return 0
    End Function
    
    ''' <summary>
    ''' Starting resets the count and takes the timer interval in milliseconds from cbInterval;
    ''' Convert.ToInt32 throws if that text is not an integer. ready_flag = 1 lets the first tick
    ''' send. Stopping clears both flags and stops the timer.
    ''' </summary>
    Private Sub btnCont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCont.Click
        If cont_flag = 0 Then
            send_count = 0
            txtCount.Text = send_count.ToString()
            cont_flag = 1
            Dim ss As String = cbInterval.Text
            timer1.Interval = Convert.ToInt32(cbInterval.Text.Trim())
            timer1.Enabled = True
            btnCont.Text = "S14F9送信停止"
            ready_flag = 1
        Else
            cont_flag = 0
            ready_flag = 0
            timer1.Enabled = False
            btnCont.Text = "S14F9連続送信"
        End If
    End Sub
    
    ''' <summary>
    ''' Shared so the shared callbacks can read it; 1 means continuous sending is on.
    ''' </summary>
    Private Shared cont_flag As Integer = 0
    ''' <summary>
    ''' Sends only when continuous mode is on and no reply is pending. It moves the selection back
    ''' to the first ID when the index is past the count. When get_id returns "" or the job cannot
    ''' be read, it returns with the timer still running, so the next tick retries. Otherwise it
    ''' clears ready_flag and stops the timer before sending; the reply path restarts both.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        If cont_flag = 1 Then
            If ready_flag = 1 Then
                Try
                    If cbId.SelectedIndex >= id_count Then
                        cbId.SelectedIndex = 0
                    End If
                    OutLog("* timer1_Tick-1 new class_CJ" & vbLf)
                    Dim cjid As String = get_id()
                    If cjid = "" Then
                        Return
                    End If
                    Dim ei As Integer = CYVADOR.EngAPI.M_CJ.[get](cjid, obj_info)
                    If ei < 0 Then
                        Return
                    End If
                    ready_flag = 0
                    timer1.Enabled = False
                    btnS14F9_Click(sender, e)
                Catch ex As Exception
                    DshLog.log("ERROR-timer_1_tick !!!!!")
                    Throw ex
                End Try
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' ready_flag 1 lets the next tick send; it is 0 while an S14F9 reply is outstanding.
    ''' send_count is the number of completed sends shown in txtCount.
    ''' </summary>
    Private Shared ready_flag As Integer = 0
    Private Shared send_count As Integer = 0
    ''' <summary>
    ''' Private message IDs sent to h_this and handled only in WndProc below.
    ''' </summary>
    Private Const WM_s14f9_count As Integer = 3000
    Private Const WM_btnS14F9 As Integer = 3001
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case WM_s14f9_count
                Try
                    txtCount.Text = send_count.ToString()
                    timer1.Enabled = True
                    ready_flag = 1
                Catch ex As Exception
                    DshLog.log("ERROR-WM_s14f9_count !!!!!")
                    Throw ex
                End Try
            Case WM_btnS14F9
                Try
                    If m.WParam = System.IntPtr.Zero Then
                        btnS14F9.Enabled = False
                    Else
                        btnS14F9.Enabled = True
                    End If
                Catch ex As Exception
                    DshLog.log("ERROR-WM_btnS14F9 !!!!!")
                    Throw ex
                End Try
            Case Else
        End Select
        MyBase.WndProc(m)
    End Sub
    
    ''' <summary>
    ''' The form's window handle, shared so the shared callbacks can send it messages; it is set in
    ''' Load.
    ''' </summary>
    Public Shared h_this As IntPtr
    Private Sub btnClearCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearCount.Click
    End Sub
    
    Private Sub btnGetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetCount.Click
    End Sub
    
    Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.Click
    End Sub
    
End Class
