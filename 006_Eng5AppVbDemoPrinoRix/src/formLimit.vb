' A form for editing and sending variable limit definitions. Load fills cbId from class_V's
' id/name list, and each selection change reloads that variable's limits into three rows of text
' boxes built at run time. The Set, Get and Delete buttons act on the selected variable through
' class_V, and every one of them goes through get_id, which clears and refills the shared obj_info
' first. Add queues ids in vid_list for S2F45 and S2F47. Those are sent either asynchronously with
' a shared callback or as a blocking wait, depending on fm.get_send_mode.
Imports Eng5AppVbDemo
Imports CYVADOR
Imports DshLog

Partial Public Class formLIMIT

    ''' <summary>
    ''' Taken from formMain.fm on Load and used for placing this form, reading the send mode and
    ''' re-enabling btnLimit on close.
    ''' </summary>
    Private fm As formMain

    Private id As UInteger = 0
    ''' <summary>
    ''' Number of entries get_id_name_list filled in. cbId item i matches id_list(i) and
    ''' name_list(i), so cbId.SelectedIndex indexes both arrays.
    ''' </summary>
    Private id_count As Integer ' well secsifed id count
    Const MAX_ID As Integer = 512
    Private id_list() As UInteger = New UInteger(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    ''' <summary>
    ''' Scratch limit record shared by get_id, refresh_val, set_limit_info and the Set and Get
    ''' buttons. Each of them clears or reloads it, so its contents only reflect the most recent
    ''' call.
    ''' </summary>
    Private obj_info As New TLIMIT_INFO
    ''' <summary>
    ''' Get and Delete exit early when get_id returns this value.
    ''' </summary>
    Private ReadOnly UNDEFID As UInteger = UInteger.MaxValue
    Private vid_info As TV_INFO

    ''' <summary>
    ''' index and vid_list hold the VIDs lstId shows. btnReset clears both.
    ''' </summary>
    Private index As Integer
    Private rsp_list As TLIMIT_ERR_LIST
    Private list As TLIMIT_LIST

    ' Use GroupBox Control to draw limitIdlist

    Private rsp_s2f48_list As TLIMIT_RSP_LIST

    ''' <summary>
    ''' Number of limit rows. The value in cbCount must not exceed it, because set_limit_info reads
    ''' rows 0 to count-1 of the text box arrays.
    ''' </summary>
    Const MAX_LMTID As Integer = 3
    Const W_TEXT_LMT As Integer = 40
    Const H_TEXT_LMT As Integer = 19
    Const W_TEXT2_LMT As Integer = 64

    ''' <summary>
    ''' Column X positions for the id, lower and upper boxes. The id box spans 25 to 65 and the
    ''' lower box spans 89 to 153.
    ''' </summary>
    Const LX_ID As Integer = 25
    Const LX_LOW As Integer = 89
    Const LX_UPP As Integer = 177

    ''' <summary>
    ''' Row i sits at Y = 54 + 24*i, giving rows at 54, 78 and 102.
    ''' </summary>
    Const LY_ID As Integer = 54
    Const DY_TEXT_LMT As Integer = 24

    Private txtIdList As TextBox() = New TextBox(MAX_LMTID - 1) {}
    Private txtLowList As TextBox() = New TextBox(MAX_LMTID - 1) {}
    Private txtUppList As TextBox() = New TextBox(MAX_LMTID - 1) {}



    Private Sub formLIMIT_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' While ck_equip is true, the gbS2Fx group is disabled.
        If fm.ck_equip() Then
            Me.gbS2Fx.Enabled = False
        End If
        obj_info = New TLIMIT_INFO
        vid_info = New TV_INFO

        id_count = class_V.get_id_name_list(id_list, name_list, MAX_ID)

        ' Must run before cbId gets a selection, because setting SelectedIndex raises refresh_val,
        ' which writes into these text boxes.
        init_limit_control()

        Me.cbId.Items.Clear()
        If id_count > 0 Then
            Dim i As Integer = 0
            While i < id_count

                Me.cbId.Items.Add(name_list(i))
                i += 1

            End While
            cbId.SelectedIndex = 0
        End If
        ' With more than 210 entries, entry 210 is preselected instead of the first one.
        If id_count > 210 Then cbId.SelectedIndex = 210

        ' Button states mirror the monitor: state 1 means it is running, so only Disable is
        ' offered.
        If class_LimitMonitor.event_monitor_state = 1 Then
            btnEnable.Enabled = False
            btnDisable.Enabled = True
        Else
            btnEnable.Enabled = True
            btnDisable.Enabled = False
        End If

        OutLog("")
    End Sub

    Private Sub formLIMIT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the form's slot in class_formid and re-enables the main form's Limit button, so
        ' the form can be opened again.
        class_formid.fLIMIT = Nothing
        fm.btnLimit.Enabled = True
        If obj_info IsNot Nothing Then
            obj_info.clear()
        End If
        class_form_info.reset_form_info(class_form_info.FX_LIMIT)

    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Close()
    End Sub

    Private Sub OutLog(str As String)

        DshLog.log(str + vbLf)

    End Sub
    ''' <summary>
    ''' Needs a selection in cbId. Clears obj_info, sets its vid, then loads the stored limits. If
    ''' the load returns a negative value, only the vid is kept in obj_info.
    ''' </summary>
    Private Function get_id() As UInteger

        id = id_list(cbId.SelectedIndex)
        If obj_info Is Nothing Then
            obj_info = New TLIMIT_INFO
        Else
            obj_info.clear()
        End If

        obj_info.set_vid(id)
        Dim ei As Integer = class_V.get_limit_info(id, obj_info)
        If ei < 0 Then
            obj_info.vid = id
        End If

        OutLog("** vid = " + id.ToString + " " + name_list(cbId.SelectedIndex))

        Return id
    End Function
    Private Sub disp_info()
        disp_limit_info.disp_TLIMIT_INFO(obj_info)
        OutLog("")
    End Sub

    ''' <summary>
    ''' Builds obj_info from the rows. sel comes from cbCount's text, and a value of 0 or less
    ''' returns -1 before anything is touched. The format is read after set_vid(Me.id), which is the
    ''' id from the previous get_id call. get_id then reloads obj_info, and it is cleared again
    ''' before the rows are added.
    ''' </summary>
    Private Function set_limit_info() As Integer

        Dim ret As Integer = 0
        Dim sel As Integer = Convert.ToInt32(cbCount.Text, 10)

        If sel <= 0 Then
            Return -1
        End If
        obj_info.clear()
        obj_info.set_vid(Me.id)
        Dim format As Integer = obj_info.format

        Dim id As UInteger = get_id()

        Dim vinfo As New TV_INFO
        ' Supplies the variable's min and max for the range check.
        ret = class_V.get(id, vinfo)
        If ret < 0 Then
            Return -1
        End If
        obj_info.clear()
        obj_info.vid = id
        Dim i As Integer
        Dim limitid As Integer
        Dim upp As IntPtr
        Dim low As IntPtr
        For i = 0 To sel - 1
            limitid = Convert.ToInt32(txtIdList(i).Text, 10)
            ' Each text is turned into a native buffer in the variable's format. Both buffers are
            ' freed with FreeCoTaskMem once the row has been added.
            upp = class_dsh_lib.StringToFormatData(txtUppList(i).Text, format)
            low = class_dsh_lib.StringToFormatData(txtLowList(i).Text, format)
            ' The row's upper value is checked against the variable's min and max. A negative
            ' result stops the loop, keeps the rows added so far and is returned to the caller.
            ret = class_data_lib.dsh_check_min_max(format, upp, vinfo.min, vinfo.max, 1)
            If ret < 0 Then
                Exit For
            End If

            obj_info.add_limitid(limitid, upp, low)
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(upp)
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(low)
        Next
        vinfo.Dispose()

        Return ret

    End Function

    Private Sub btnSetVLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetVLimit.Click

        Dim ei As Integer = 0
        ' Before any row is read, the variable's current value must itself lie within its min and
        ' max. Otherwise a range error is logged and nothing is written.
        Dim id1 As UInteger = get_id()

        Dim vinfo As New TV_INFO
        ei = class_V.get(id1, vinfo)
        If ei >= 0 Then
            ei = class_data_lib.dsh_check_min_max(vinfo.format, vinfo.value, vinfo.min, vinfo.max, 1)
        End If
        vinfo.Dispose()
        If ei < 0 Then
            OutLog("!!! 変数値が最小値、最大値の範囲外です。変数値を確認してください")
            Exit Sub
        End If


        If set_limit_info() < 0 Then
            OutLog("  !! set error")
            Exit Sub
        End If


        ' Writes the rebuilt record back and shows it only when the result is 0.
        ei = class_V.set_limit_info(obj_info.vid, obj_info)
        OutLog(" obj_info.set() ei = " + ei.ToString)
        If ei = 0 Then
            disp_info()
        End If
    End Sub
    ''' <summary>
    ''' Kept in a Shared field so the same delegate instance given to start_event_monitor stays
    ''' referenced after the form closes.
    ''' </summary>
    Private Shared limit_event As New class_CALLBACK.LimitEventHandler(AddressOf limit_event_handler)
    ''' <summary>
    ''' Shared and tied to no form instance, so it logs through formMain.fm. TV_INFO(vid) is built
    ''' only to fetch the variable's name.
    ''' </summary>
    Private Shared Sub limit_event_handler(vid As UInteger, str As String, direction As Integer)
        Dim vinfo As New TV_INFO(vid)
        formMain.fm.OutLog("!!!!! Limit Event received vid=" + vinfo.name + "(" + vid.ToString + ")")
        formMain.fm.OutLog("      value=" + str + " direction=" + direction.ToString)
        vinfo.Dispose()
    End Sub

    Private Sub btnGetVLimt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetVLimt.Click
        Dim ei As Integer

        Dim id As UInteger = get_id()
        If id = UNDEFID Then
            Exit Sub
        End If

        ' get_id already loaded obj_info, and this loads it again so the result code can be logged
        ' and checked before display.
        ei = class_V.get_limit_info(id, obj_info)
        OutLog("  ojb_info.get() ei = " + ei.ToString)
        If ei = 0 Then
            disp_info()
        End If
    End Sub

    Private Sub btnDeVLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeVLimit.Click
        Dim id As UInteger = get_id()
        If id = UNDEFID Then
            Exit Sub
        End If
        ' The return value of del_limit_info is not checked, so both messages are logged whether
        ' or not the delete succeeded.
        class_V.del_limit_info(id)
        OutLog("  obj_info.delete()")
        OutLog("    vid = " + cbId.Text + " limit data deleted")
        OutLog("")

    End Sub

#Region "S2F45"
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        index = 0
        Me.lstId.Items.Clear()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ' The limit of 256 matches vid_list's 256 slots (0 to 255). The same id may be queued more
        ' than once.
        If index >= 256 Then
            OutLog("  ! vid list overflow")
            Exit Sub
        End If
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        vid_list(index) = id
        Me.lstId.Items.Add(Me.cbId.Text)
        index += 1

    End Sub
    Private vid_list() As UInteger = New UInteger(255) {}

    Private Sub btnS2F45_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F45.Click
        Dim ei As Integer = 0

        rsp_list = New TLIMIT_ERR_LIST
        list = New TLIMIT_LIST
        Dim i As Integer

        Dim limit_info As New TLIMIT_INFO
        Dim sendobj As class_SendS2F45
        Dim vinfo As New TV_INFO
        ' Every queued id must have a limit definition. The first id without one aborts the send.
        ' With index 0 the list stays empty and is sent as it is.
        For i = 0 To index - 1
            vinfo = New TV_INFO
            ei = class_V.get(vid_list(i), vinfo)
            If vinfo.limit IsNot Nothing Then
                list.add(vinfo.limit)
                vinfo.Dispose()
            Else
                OutLog("  !! vid = " + vinfo.name + " has no limit definition")
                vinfo.Dispose()
                Exit Sub
            End If
        Next

        ' Only the result of the last class_V.get call reaches this check.
        If ei < 0 Then
            vinfo.Dispose()
            list.Dispose()
            OutLog("  !! set error")
            Exit Sub
        End If
        OutLog("list.add_limit OK")
        disp_limit_info.disp_TLIMIT_LIST(list)

        sendobj = New class_SendS2F45

        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ' 245 is passed as the user parameter and comes back as upara in callback_S2F45.
            ei = sendobj.SendS2F45(list, cback_s2f45, 245)
            OutLog("  send_class.send_S2f45() ei = " + ei.ToString)

        Else
            ei = sendobj.SendS2F45_wait(list, rsp_list)
            OutLog("  S2F45 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_limit_info.disp_TLIMIT_ERR_LIST(rsp_list)
            End If
        End If
    End Sub
    Private Shared cback_s2f45 As New class_CALLBACK.callback_S2F46(AddressOf callback_S2F45)
    ''' <summary>
    ''' Displays the response only when end_status is 0, but clears rspinfo in every case.
    ''' </summary>
    Private Shared Function callback_S2F45(end_status As Integer, rspinfo As TLIMIT_ERR_LIST, upara As UInteger) As Integer

        DshLog.log("  ! send_class send_S2F45 Callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    upara = " + upara.ToString + vbLf)

        If end_status = 0 Then
            disp_limit_info.disp_TLIMIT_ERR_LIST(rspinfo)
        End If
        rspinfo.clear()
        Return 0
    End Function

#End Region
#Region "S2F47"
    Private Sub btnS2F47_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F47.Click
        rsp_s2f48_list = New TLIMIT_RSP_LIST

        Dim i As Integer
        Dim s2f47_list As New TVID_LIST
        Dim s2f47_sender As New class_SendS2F47

        ' With index 0 this creates an empty array, and an empty id list is sent.
        s2f47_list.id_list = New UInteger(index - 1) {}
        For i = 0 To index - 1
            s2f47_list.id_list(i) = vid_list(i)
            s2f47_list.count += 1
        Next

        If fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ' 247 comes back as upara in callback_S2F47.
            Dim ei As Integer = s2f47_sender.SendS2F47(s2f47_list, cback_s2f47, 247)
            OutLog("  send_class.send_S2f47() ei = " + ei.ToString)
        Else
            Dim ei As Integer = s2f47_sender.SendS2F47_wait(s2f47_list, rsp_s2f48_list)
            OutLog("  S2F47 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_limit_info.disp_TLIMIT_RSP_LIST(rsp_s2f48_list)
            End If
        End If
    End Sub
    Private Shared cback_s2f47 As New class_CALLBACK.callback_S2F48(AddressOf callback_S2F47)
    ''' <summary>
    ''' Same pattern as callback_S2F45, except the response list is disposed rather than cleared.
    ''' </summary>
    Private Shared Function callback_S2F47(end_status As Integer, rspinfo As TLIMIT_RSP_LIST, upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F47 Callback() end_status = " + end_status.ToString + vbLf)
        DshLog.log("    upara = " + upara.ToString + vbLf)
        If end_status = 0 Then
            disp_limit_info.disp_TLIMIT_RSP_LIST(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0

    End Function

#End Region
    Private Sub btnEnable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnable.Click
        class_LimitMonitor.start_event_monitor(limit_event)
        btnEnable.Enabled = False
        btnDisable.Enabled = True

    End Sub

    Private Sub btnDisable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDisable.Click
        class_LimitMonitor.stop_event_monitor()
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub
    ''' <summary>
    ''' Creates MAX_LMTID rows of id, lower and upper boxes named txtId1, txtLow1, txtUpp1 and so
    ''' on. Each row is placed DY_TEXT_LMT below the previous one inside grpSet.
    ''' </summary>
    Private Sub init_limit_control()
        Dim i As Integer
        Dim tmp_point As Point = New Point()
        For i = 0 To MAX_LMTID - 1
            txtIdList(i) = New TextBox()
            txtIdList(i).Name = "txtId" + (i + 1).ToString()
            txtIdList(0).Text = ""
            txtIdList(i).Width = W_TEXT_LMT
            txtIdList(i).Height = H_TEXT_LMT
            txtIdList(i).TextAlign = HorizontalAlignment.Center
            tmp_point.X = LX_ID
            tmp_point.Y = LY_ID + i * DY_TEXT_LMT
            txtIdList(i).Location = tmp_point
            Me.grpSet.Controls.Add(Me.txtIdList(i))

            txtLowList(i) = New TextBox()
            txtLowList(i).Name = "txtLow" + (i + 1).ToString()
            txtLowList(0).Text = ""
            txtLowList(i).Width = W_TEXT2_LMT
            txtLowList(i).Height = H_TEXT_LMT
            txtLowList(i).TextAlign = HorizontalAlignment.Center
            tmp_point.X = LX_LOW
            tmp_point.Y = LY_ID + i * DY_TEXT_LMT
            txtLowList(i).Location = tmp_point
            Me.grpSet.Controls.Add(Me.txtLowList(i))


            txtUppList(i) = New TextBox()
            txtUppList(i).Name = "txtUpp" + (i + 1).ToString()
            txtUppList(0).Text = ""
            txtUppList(i).Width = W_TEXT_LMT
            txtUppList(i).Height = H_TEXT_LMT
            txtUppList(i).TextAlign = HorizontalAlignment.Center
            tmp_point.X = LX_UPP
            tmp_point.Y = LY_ID + i * DY_TEXT_LMT
            txtUppList(i).Location = tmp_point
            Me.grpSet.Controls.Add(Me.txtUppList(i))
        Next i

    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    ''' <summary>
    ''' cbCount is reset to 0 first so that it is defined even if get_id exits early. cbCount item n
    ''' has to stand for n rows, because SelectedIndex is set to limitid_count here while
    ''' set_limit_info reads the count back from the item text.
    ''' </summary>
    Private Sub refresh_val()

        cbCount.SelectedIndex = 0

        Dim id As UInteger = get_id()
        If id = UNDEFID Then
            Exit Sub
        End If

        Dim ei As Integer = class_V.get_limit_info(id, obj_info)
        Dim limitid_cnt As Integer = obj_info.limitid_count
        cbCount.SelectedIndex = limitid_cnt
        ' Clears all three rows before filling them, so rows left over from a variable with more
        ' limits do not remain.
        clear_limit_text()

        Dim format As Integer = obj_info.format
        Dim i As Integer
        For i = 0 To limitid_cnt - 1

            Me.txtIdList(i).Text = obj_info.limitid_list(i).limit_id.ToString()
            ' Stored limit buffers are shown as text in the variable's format.
            Me.txtUppList(i).Text = class_dsh_lib.ptr_to_string_by_format(obj_info.limitid_list(i).upperdb, format, 1)
            Me.txtLowList(i).Text = class_dsh_lib.ptr_to_string_by_format(obj_info.limitid_list(i).lowerdb, format, 1)

        Next i


    End Sub

    Private Sub clear_limit_text()
        Dim i As Integer
        For i = 0 To MAX_LMTID - 1
            txtIdList(i).Text = ""
            txtLowList(i).Text = ""
            txtUppList(i).Text = ""
        Next i
    End Sub

End Class
