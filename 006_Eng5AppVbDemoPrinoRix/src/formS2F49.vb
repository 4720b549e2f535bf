' Builds an S2F49 remote command from user input and sends it, either asynchronously with a
' callback or by waiting for the reply. Choosing a command fills cbCpName with its parameter names
' and creates a fresh cmd_info. Each btnCpName click reads the text boxes for the selected name,
' appends that parameter to cmd_info and moves nextx to the next name. btnSend_Click sends only
' once nextx, shown in txtCountX, equals the number of names; it then resets nextx and clears
' cmd_info. The string fields keep the last values entered, so the text boxes show them again when
' a name is redisplayed.
Imports System.Runtime.InteropServices

Imports CYVADOR

Public Partial Class formS2F49

    Public eqid As Integer = 0
    Const MAX_ID As Integer = 256
    Dim carid_count As Integer
    ''' <summary>
    ''' Filled by setup_list with at most MAX_ID carrier IDs at indices 0 to MAX_ID - 1. Only the
    ''' first carid_count entries are meaningful.
    ''' </summary>
    Dim carid_list(MAX_ID - 1) As String
    Dim objspec As String = ""
    Dim cmd_string As String = ""
    ''' <summary>
    ''' Selected command index. setup_cp_name, set_cp_val and set_para_info each branch on it, so
    ''' their Select Case numbers must stay in step with the order of cbCmd's items.
    ''' </summary>
    Dim cmd_index As Integer
    Dim cp_count As Integer
    ''' <summary>
    ''' Parameter values seeded by init_cmd_para and written back by set_para_info when a parameter
    ''' is added; set_cp_val copies them into the text boxes. carid is also reloaded from cbCarid on
    ''' each set_cp_val.
    ''' </summary>
    Dim carid As String
    Dim command_id As String
    Dim priority As String
    Dim replace As String
    Dim source_port, dest_port As String
    Dim no_blocking_time As String
    Dim expected_duration As String
    Dim wait_timeout As String
    Dim stage_id1 As String
    Dim stage_id2 As String
    Dim stage_id3 As String
    ''' <summary>
    ''' Count of parameter names already added to cmd_info, which is also the index of the next name
    ''' to add. It is mirrored in txtCountX, which btnSend_Click parses back.
    ''' </summary>
    Dim nextx As Integer
    Dim rsp_info As TRCMD_ERR_INFO
    ''' <summary>
    ''' The command being assembled. setup_cp_name replaces it on every command change, and it is
    ''' disposed when the form closes.
    ''' </summary>
    Dim cmd_info As New TERCMD_INFO

    Public Sub New()
        MyBase.New()

        '
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Held in a Shared field, so one delegate instance serves every asynchronous send and stays
    ''' referenced after btnSend_Click returns.
    ''' </summary>
    Private Shared cback_s2f49 As CYVADOR.class_CALLBACK.callback_S2F50 = New CYVADOR.class_CALLBACK.callback_S2F50(AddressOf callback_s2f49)

    ''' <summary>
    ''' Shared so the Shared callback can log too. It depends on formMain.fm being set.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str)
        formMain.fm.CrLf()
    End Sub

    ''' <summary>
    ''' Order matters here. setup_list must fill cbCarid and init_cmd_para must seed the fields
    ''' before setup_cp_name runs, because set_cp_val copies cbCarid.Text and those fields into the
    ''' text boxes.
    ''' </summary>
    Private Sub formS2F49_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = formMain.fm.Left + formMain.fm.Width
        setup_list()
        clear_cp_val()
        init_cmd_para()
        txtObjSpec.Text = "ObjSpec"
        ' Setting SelectedIndex can raise SelectedIndexChanged, which runs btnCmdSet_Click.
        ' txtObjSpec is filled first so the TERCMD_INFO created there gets "ObjSpec".
        cbCmd.SelectedIndex = 7 'transfer
        cmd_index = 7
        setup_cp_name(cmd_index)
    End Sub

    ''' <summary>
    ''' get_id_list writes into carid_list, limited to MAX_ID entries, and returns the number
    ''' written. The combo then lists those IDs and selects the first.
    ''' </summary>
    Private Sub setup_list()
        Dim info As New TCAR_INFO
        carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID)
        cbCarid.Items.Clear()
        cbCarid.Text = "----"
        ' A count of zero or less leaves the list empty with the text "----", which set_cp_val
        ' then takes as carid.
        If (carid_count > 0) Then
            For i = 0 To carid_count - 1
                cbCarid.Items.Add(carid_list(i))
            Next
            cbCarid.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Releases the command being built and undoes the open-form bookkeeping kept on formMain,
    ''' class_formid and class_form_info.
    ''' </summary>
    Private Sub formS2F49_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        cmd_info.Dispose()
        class_formid.fS2F41 = Nothing
        formMain.fm.btnS2F49.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_S2F49)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The numeric-looking defaults for priority, replace, duration, blocking time and timeout are
    ''' later converted to U2 items by set_para_info, so they must stay parseable numbers.
    ''' </summary>
    Private Sub init_cmd_para()
        command_id = "command_id"
        priority = "2"
        replace = "3"
        source_port = "source_port"
        dest_port = "dest_port"
        no_blocking_time = "234"
        expected_duration = "200"

        wait_timeout = "300"
        stage_id1 = "stage_id1"
        stage_id2 = "stage_id2"
        stage_id3 = "stage_id3"
    End Sub

    ''' <summary>
    ''' Re-reads the chosen command and rebuilds its name list and cmd_info, which drops any
    ''' parameters already added.
    ''' </summary>
    Private Sub btnCmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCmdSet.Click
        objspec = txtObjSpec.Text.Trim()
        cmd_index = cbCmd.SelectedIndex
        setup_cp_name(cmd_index)
        ' With the counter back at 0, the next btnCpName click clears cmd_info and starts from the
        ' first name.
        nextx = 0
        txtCountX.Text = nextx.ToString()
        OutLog("  ** cmd  = " & cbCmd.Text)
    End Sub

    ''' <summary>
    ''' Fills cbCpName with the parameter names of command x. For example, x = 7 gives COMMANDINFO,
    ''' TRANSFERINFO and STAGEIDLIST, so txtCount shows "3". COMMANDINFO is selected and set_cp_val
    ''' shows commandid, priority and replace with "command_id", "2" and "3".
    ''' </summary>
    Private Sub setup_cp_name(ByVal x As Integer)
        cbCpName.Items.Clear()
        clear_cp_val()
        cp_count = 0
        Select Case x
            Case 0 'ABORT
                cbCpName.Items.Add("COMMANDID")
                labV.Visible = True
                txtCpVal.Text = "commandid10"
                cp_count = 1
            Case 1
                cbCpName.Items.Add("COMMANDID")
                labV.Visible = True
                txtCpVal.Text = "commandid10"
                cp_count = 1
            Case 2
                cbCpName.Items.Add("CARRIERID")
                cp_count = 1
            Case 3
            Case 4
            Case 5 'stage
                cbCpName.Items.Add("STAGEINFO")
                cbCpName.Items.Add("TRANSFERINFO")
            Case 6 'stagedelete
                cbCpName.Items.Add("STAGEID")
            Case 7 'transfer
                cbCpName.Items.Add("COMMANDINFO")
                cbCpName.Items.Add("TRANSFERINFO")
                cbCpName.Items.Add("STAGEIDLIST")
            Case 8 'pp-select
                cbCpName.Items.Add("CARRIERID")
                cp_count = 1
            Case 9 'start
                cbCpName.Items.Add("CARRIERID")
                cp_count = 1
            Case 10 'stop
                cbCpName.Items.Add("CARRIERID")
                cp_count = 1
        End Select
        Dim i As Integer = cbCpName.Items.Count
        ' cp_count is taken from the list size, which overrides the per-case assignments above.
        ' For commands 3 and 4 it is 0.
        cp_count = cbCpName.Items.Count
        txtCount.Text = i.ToString()
        If (i > 0) Then
            cbCpName.SelectedIndex = 0
        End If
        ' cmd_index must be a valid index into cbCmd.Items. This call uses the untrimmed
        ' txtObjSpec text, which btnCpName_Click later replaces with the trimmed text.
        cmd_info = New TERCMD_INFO(txtObjSpec.Text, cbCmd.Items(cmd_index).ToString())
        Call set_cp_val(cmd_index)
    End Sub

    ''' <summary>
    ''' Hides all six label and value pairs so each command or name shows only the fields it sets
    ''' visible.
    ''' </summary>
    Private Sub clear_cp_val()
        labV.Visible = False
        labV2.Visible = False
        labV3.Visible = False
        labV4.Visible = False
        labV5.Visible = False
        labV6.Visible = False

        txtCpVal.Visible = False
        txtCpVal2.Visible = False
        txtCpVal3.Visible = False
        txtCpVal4.Visible = False
        txtCpVal5.Visible = False
        txtCpVal6.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the value fields for command x and the name selected in cbCpName, filling them from
    ''' the stored fields.
    ''' </summary>
    Private Sub set_cp_val(ByVal x As Integer)
        ' Commands with no names, such as 3 and 4, return here, leaving the value fields as they
        ' were.
        If cbCpName.Items.Count = 0 Then
            Return
        End If
        carid = cbCarid.Text()
        clear_cp_val()
        ' Chooses which name of commands 5 and 7 is displayed. setup_cp_name selects index 0
        ' before calling, and btnCpName_Click advances it.
        Dim sel As Integer = cbCpName.SelectedIndex
        Select Case x
            Case 0
                labV.Text = "commandid"
                labV.Visible = True
                txtCpVal.Text = command_id
                txtCpVal.Visible = True
            Case 1
                labV.Text = "commandid"
                labV.Visible = True
                txtCpVal.Text = command_id
                txtCpVal.Visible = True
            Case 2
                labV.Text = "carrierid"
                labV.Visible = True
                txtCpVal.Text = carid
                txtCpVal.Visible = True
            Case 3
                'ﾊﾟﾗﾒｰﾀ無し
            Case 4
                'ﾊﾟﾗﾒｰﾀ無し
            Case 5 'stage...
                ' STAGEINFO has six values and TRANSFERINFO three. These fields must match the add
                ' calls in set_para_info for the same name.
                Select Case sel
                    Case 0 'stageinfo...
                        labV.Text = "stageid"
                        labV2.Text = "priority"
                        labV3.Text = "replace"
                        labV4.Text = "expectedduration"
                        labV5.Text = "noblockingtime"
                        labV6.Text = "waittimeout"

                        txtCpVal.Text = stage_id1
                        txtCpVal2.Text = priority
                        txtCpVal3.Text = replace
                        txtCpVal4.Text = expected_duration
                        txtCpVal5.Text = no_blocking_time
                        txtCpVal6.Text = wait_timeout

                        labV.Visible = True
                        labV2.Visible = True
                        labV3.Visible = True
                        labV4.Visible = True
                        labV5.Visible = True
                        labV6.Visible = True
                        txtCpVal.Visible = True
                        txtCpVal2.Visible = True
                        txtCpVal3.Visible = True
                        txtCpVal4.Visible = True
                        txtCpVal5.Visible = True
                        txtCpVal6.Visible = True
                    Case 1 'transferinfo
                        labV.Text = "carrierid"
                        labV2.Text = "sourceport"
                        labV3.Text = "destport"

                        txtCpVal.Text = carid
                        txtCpVal2.Text = source_port
                        txtCpVal3.Text = dest_port

                        labV.Visible = True
                        labV2.Visible = True
                        labV3.Visible = True
                        txtCpVal.Visible = True
                        txtCpVal2.Visible = True
                        txtCpVal3.Visible = True
                End Select
            Case 6 'stagedelete
                labV.Text = "stageid"
                labV.Visible = True
                txtCpVal.Text = stage_id1
                txtCpVal.Visible = True
            Case 7 'transfer...
                Select Case sel
                    Case 0 'commandinfo
                        labV.Text = "commandid"
                        labV2.Text = "priority"
                        labV3.Text = "replace"

                        txtCpVal.Text = command_id
                        txtCpVal2.Text = priority
                        txtCpVal3.Text = replace

                        labV.Visible = True
                        labV2.Visible = True
                        labV3.Visible = True
                        txtCpVal.Visible = True
                        txtCpVal2.Visible = True
                        txtCpVal3.Visible = True
                    Case 1 'transferinfo
                        labV.Text = "carrierid"
                        labV2.Text = "sourceport"
                        labV3.Text = "destport"

                        txtCpVal.Text = carid
                        txtCpVal2.Text = source_port
                        txtCpVal3.Text = dest_port

                        labV.Visible = True
                        labV2.Visible = True
                        labV3.Visible = True
                        txtCpVal.Visible = True
                        txtCpVal2.Visible = True
                        txtCpVal3.Visible = True
                    Case 2 'stageid_list
                        labV.Text = "stageid1"
                        labV2.Text = "stageid2"
                        labV3.Text = "stageid3"

                        txtCpVal.Text = stage_id1
                        txtCpVal2.Text = stage_id2
                        txtCpVal3.Text = stage_id3

                        labV.Visible = True
                        labV2.Visible = True
                        labV3.Visible = True
                        txtCpVal.Visible = True
                        txtCpVal2.Visible = True
                        txtCpVal3.Visible = True
                End Select
            Case 8 'pp_select
                labV.Text = "carrierid"
                labV.Visible = True
                txtCpVal.Text = carid
                txtCpVal.Visible = True
            Case 9 'START
                labV.Text = "carrierid"
                labV.Visible = True
                txtCpVal.Text = carid
                txtCpVal.Visible = True
            Case 10 'stop
                labV.Text = "carrierid"
                labV.Visible = True
                txtCpVal.Text = carid
                txtCpVal.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Adds the parameter for the currently selected name and then moves to the next one. Repeated
    ''' clicks therefore add the names in list order.
    ''' </summary>
    Private Sub btnCpName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCpName.Click
        ' The list is emptied only before its first name, so the names added earlier stay.
        If nextx = 0 Then cmd_info.clear()
        objspec = txtObjSpec.Text.Trim()
        cmd_info.objspec = objspec
        cmd_string = cbCmd.Text.Trim()
        cmd_info.rcmd = cmd_string

        Dim count As Integer = cbCpName.Items.Count
        If (count = 0) Then 'cpname is not used.
            Return
        End If
        ' Once every name has been added, further clicks do nothing until the command is reset or
        ' sent.
        If (nextx >= count) Then
            Return
        End If

        Dim sel As Integer
        sel = cbCpName.SelectedIndex
        OutLog("  ** para name = " & cbCpName.Text)
        Dim ret As Integer
        ret = set_para_info(cmd_index) 'form parameter info and add to list.
        If (ret = 0) Then
            OutLog("    *Add para OK " & nextx.ToString())
        Else
            OutLog("  ?Add Error " & nextx.ToString())
        End If
        ' The counter advances after an error as well, so a failed name is not retried in place.
        nextx += 1
        txtCountX.Text = nextx.ToString()
        If nextx >= count Then
            Return
        End If

        ' Moves to the next name and shows its stored values. For TRANSFER, after COMMANDINFO is
        ' added, index 1 (TRANSFERINFO) is displayed. Setting SelectedIndex does not refresh the
        ' fields by itself here, so set_cp_val is called explicitly.
        cbCpName.SelectedIndex = nextx
        Call set_cp_val(cmd_index)
    End Sub

    ''' <summary>
    ''' Reads the visible text boxes, saves each value back to its field and appends the parameter
    ''' to cmd_info. Single-value names use add_para. List names call set_para_case_2 with an item
    ''' count and then add exactly that many items. rc starts at 0 and is returned unchanged.
    ''' </summary>
    Private Function set_para_info(ByVal x As Integer) As Integer
        Dim rc As Integer = 0
        Dim userdata(127) As Byte
        Dim cp_val(9) As Byte
        Dim sel As Integer = cbCpName.SelectedIndex
        Dim cp_name As String = ""
        If (cbCpName.Items.Count > 0) Then
            cp_name = cbCpName.Items(sel).ToString()
        End If

        Select Case x
            Case 0 'ABORT
                command_id = txtCpVal.Text
                cmd_info.add_para(cp_name, command_id)
            Case 1 'cancel
                command_id = txtCpVal.Text
                cmd_info.add_para(cp_name, command_id)
            Case 2 'INFOUPDATE
                carid = txtCpVal.Text
                cmd_info.add_para(cp_name, carid)
            Case 3 'PAUSE
                'ﾊﾟﾗﾒｰﾀ無し
            Case 4 'RESUME
                'ﾊﾟﾗﾒｰﾀ無し
            Case 5 'stage...
                Select Case sel
                    Case 0 'stageinfo...
                        ' The count 6 matches the six add_para_data_case_2 calls below: the stage
                        ' ID as text, then five values as U2.
                        cmd_info.set_para_case_2(cp_name, 6)
                        Dim ptr As IntPtr
                        Call cmd_info.add_para_data_case_2(txtCpVal.Text)
                        priority = txtCpVal2.Text
                        ' StringToFormatData turns the text into a U2 buffer for the add call.
                        ' Each buffer is released with FreeCoTaskMem right after its own add, so
                        ' one buffer is live at a time.
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal2.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)

                        replace = txtCpVal3.Text
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal3.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)

                        expected_duration = txtCpVal4.Text
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal4.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)

                        no_blocking_time = txtCpVal5.Text
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal5.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)

                        wait_timeout = txtCpVal6.Text
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal6.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)
                    Case 1 'transferinfo
                        ' Three text items follow, carrier ID, source port and destination port,
                        ' in that order.
                        cmd_info.set_para_case_2(cp_name, 3)
                        carid = txtCpVal.Text
                        cmd_info.add_para_data_case_2(carid)
                        source_port = txtCpVal2.Text
                        cmd_info.add_para_data_case_2(source_port)
                        dest_port = txtCpVal3.Text
                        cmd_info.add_para_data_case_2(dest_port)
                End Select
            Case 6 'stagedelete
                stage_id1 = txtCpVal.Text
                cmd_info.add_para(cp_name, stage_id1)
            Case 7 'transfer...
                Select Case sel
                    Case 0 'commandinfo
                        ' Three items follow: the command ID as text, then priority and replace as
                        ' U2.
                        cmd_info.set_para_case_2(cp_name, 3)
                        command_id = txtCpVal.Text
                        cmd_info.add_para_data_case_2(command_id)
                        priority = txtCpVal2.Text
                        Dim ptr As IntPtr
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal2.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)
                        replace = txtCpVal3.Text
                        ptr = class_dsh_lib.StringToFormatData(txtCpVal3.Text, HSMS.ICODE_U2)
                        Call cmd_info.add_para_data_case_2(HSMS.ICODE_U2, 1, ptr)
                        Marshal.FreeCoTaskMem(ptr)
                    Case 1 'transferinfo
                        cmd_info.set_para_case_2(cp_name, 3)
                        carid = txtCpVal.Text
                        cmd_info.add_para_data_case_2(carid)
                        source_port = txtCpVal2.Text
                        cmd_info.add_para_data_case_2(source_port)
                        dest_port = txtCpVal3.Text
                        cmd_info.add_para_data_case_2(dest_port)
                    Case 2 'stageid_list
                        ' Three stage IDs follow as text items, in field order.
                        cmd_info.set_para_case_2(cp_name, 3)
                        stage_id1 = txtCpVal.Text
                        cmd_info.add_para_data_case_2(stage_id1)
                        stage_id2 = txtCpVal2.Text
                        cmd_info.add_para_data_case_2(stage_id2)
                        stage_id3 = txtCpVal3.Text
                        cmd_info.add_para_data_case_2(stage_id3)
                End Select
            Case 8 'PP_SELECT
                carid = txtCpVal.Text
                cmd_info.add_para(cp_name, carid)
            Case 9 'START
                carid = txtCpVal.Text
                cmd_info.add_para(cp_name, carid)
            Case 10 'STOP
                carid = txtCpVal.Text
                cmd_info.add_para(cp_name, carid)
        End Select

        Return rc
    End Function

    ''' <summary>
    ''' Picking a command (also SelectedIndex set in code, as Load does) sets it up as btnCmdSet does.
    ''' </summary>
    Private Sub cbCmd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCmd.SelectedIndexChanged
        btnCmdSet_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Sends the assembled command only when every parameter name has been added, then resets the
    ''' builder whatever the outcome.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim count, added As Integer

        count = cbCpName.Items.Count
        ' TryParse leaves added at 0 on non-numeric text. The check then passes only for commands
        ' with no parameter names, such as PAUSE and RESUME.
        Integer.TryParse(txtCountX.Text, added)
        ' Example: TRANSFER has 3 names. After three btnCpName clicks txtCountX is "3", so the
        ' send proceeds. After two clicks, 3 <> 2 and the warning is shown.
        If count <> added Then
            MessageBox.Show("!! 全ﾊﾟﾗﾒｰﾀの設定が未完了です。" & Microsoft.VisualBasic.ChrW(2), "please set parameter", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        disp_erc_info.disp_TERCMD_INFO(cmd_info)

        ' A new reply object is created for each send; only the waiting path fills and displays
        ' it.
        rsp_info = New TRCMD_ERR_INFO
        Dim info As New class_SendS2F49
        ' In SEND mode the call starts the send and returns, and the result arrives in
        ' callback_s2f49 with user value 249. Otherwise SendS2F49_wait returns only when the reply
        ' is in rsp_info.
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            Dim ist As Integer = info.SendS2F49(cmd_info, cback_s2f49, 249UI)
            OutLog("  s2f49_info.sends2f49() ei = " & ist.ToString())
        Else
            Dim ist As Integer = info.SendS2F49_wait(cmd_info, rsp_info)
            OutLog("  S2F49 send_wait() ei = " & ist.ToString())
            ' The reply is shown and disposed only when the wait call returns 0.
            If (ist = 0) Then
                disp_rc_info.disp_TRCMD_ERR_INFO(rsp_info)
                rsp_info.Dispose()
            End If
        End If
        ' This reset runs whether or not the send succeeded, so a failed command must be rebuilt
        ' from its first name.
        nextx = 0
        txtCountX.Text = nextx.ToString()
        cmd_info.clear()
    End Sub

    ''' <summary>
    ''' Called after an asynchronous send ends. The reply is displayed only when end_status is 0,
    ''' and 0 is always returned.
    ''' </summary>
    Private Shared Function callback_s2f49(ByVal end_status As Integer, ByVal rspinfo As TRCMD_ERR_INFO, ByVal upara As UInt32) As Integer
        DshLog.log("  ! s2f49_info.send_S2f49 end_status = " & end_status.ToString() & ControlChars.CrLf)
        If end_status = 0 Then
            disp_rc_info.disp_TRCMD_ERR_INFO(rspinfo)
        End If

        ' Disposed whatever end_status is, after it has been displayed when the status is 0.
        rspinfo.Dispose()
        Return 0
    End Function

End Class
