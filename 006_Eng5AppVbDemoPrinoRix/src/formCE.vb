' Lets the user inspect CEIDs, enable or disable their reports, build and send RPID links, and
' send event reports one at a time or continuously. setup_list fills the parallel arrays
' id_list/name_list and rpid_list/rpname_list, and the combo boxes show them in the same order, so
' a combo's SelectedIndex indexes those arrays directly. Outgoing messages use the async sender
' with a Shared callback in COMMON_SEND_MODE.SEND and the blocking *_wait call otherwise; S6F11 is
' the one case where the blocking call runs on a worker thread. An S2F35 link list is built in
' steps tracked by set_flag. Continuous S6F11 sending is paced by timer1 and the Shared s6f11_*
' flags.
Imports System.Threading
Imports CYVADOR

Partial Public Class formCE
    Private fm As formMain
    ''' <summary>
    ''' Number of valid entries in id_list and name_list; get_id, the list dump, the send-all loop
    ''' and the index wrap-around all stop at this count rather than at MAX_ID.
    ''' </summary>
    Dim id_count As Integer
    Const MAX_ID As Integer = 4096
    Dim id_list(MAX_ID - 1) As UInteger
    Dim name_list(MAX_ID - 1) As String
    Dim obj_info As New TCE_INFO()

    ''' <summary>
    ''' Shared so that the Shared callbacks and the S6F11 worker thread can post WM_s6f11_count to
    ''' this window with SendMessage.
    ''' </summary>
    Private Shared h_ce As IntPtr
    Dim rpid_count As Integer = 0
    Dim rpid_list(MAX_ID - 1) As UInteger
    Dim rpname_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Set by the WM_bump_ceid_index handler to the CEID and name selected after the bump.
    ''' </summary>
    Dim next_ceid As UInteger
    Dim next_ce_name As String
    Dim disp_ce_mode As Integer = 1


    Private Sub formCE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        h_ce = Me.Handle
        ' When ck_equip() is true, the S2F35, S2F37 and S6F15 controls are disabled and the
        ' continuous-S6F11 defaults are set. Otherwise the S6F11 group is disabled instead.
        If fm.ck_equip() Then
            Me.btnS2F35.Enabled = False
            Me.btnS2F37.Enabled = False
            Me.btnS6F15.Enabled = False
            Me.gbS2F35.Enabled = False
            Me.labS6F15.Enabled = False
            Me.cbFixed.SelectedIndex = 0
            Me.cbInterval.SelectedIndex = 3
            Me.txtLimit.Text = "0"
        Else
            Me.gbS6F11.Enabled = False
        End If
        Me.cbOnOff.SelectedIndex = 1
        Me.cbOrder.SelectedIndex = 0
        setup_list()

        Me.cbTarget.SelectedIndex = 0
        Me.cbOrderP.SelectedIndex = 0
        Dim cs2f35 As New class_SendS2F35()

    End Sub
    ''' <summary>
    ''' Stopping timer1 first means no further tick can start a send while the form is being torn
    ''' down.
    ''' </summary>
    Private Sub formCE_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.timer1.Enabled = False
        class_formid.fCE = Nothing
        fm.btnCe.Enabled = True
        Me.post_closing()

        class_form_info.reset_form_info(class_form_info.FX_CE)
    End Sub
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' DshLog.log is given the line terminator here, so callers pass text without one.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + Chr(10))
    End Sub
    '-------------------------------------------------------------------------------------
    '   CEIDリストを更新してCEIDコンボボックスに表示します。
    '   同時にCEIDにリンクするRPIDリストを更新してコンボボックスに表示します。
    '-------------------------------------------------------------------------------------
    Private Sub setup_list()
        'CEIDリストをT_CLASSから得る
        id_count = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_ID)
        ' Items are added in array order, which keeps cbId.SelectedIndex valid as an index into
        ' id_list and name_list.
        cbId.Items.Clear()
        If id_count > 0
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        'RPIDリストをT_CLASSから得る
        Dim tinfo As New TRP_INFO()
        rpid_count = EngAPI.M_RP.get_id_name_list(rpid_list, rpname_list, MAX_ID)
        cbRpId.Items.Clear()
        If rpid_count > 0
            For i As Integer = 0 To rpid_count - 1
                cbRpId.Items.Add(rpname_list(i))
            Next
            cbRpId.SelectedIndex = 0
        Else
            cbRpId.Text = ""

        End If
    End Sub
    '-------------------------------------------------------------------------------------
    '   コンボボックスで選択されているCEIDを得てメンバ変数obj_infoに情報を得ます。
    '   戻り値: 選択されているCEID
    '-------------------------------------------------------------------------------------
    Private Function get_id() As UInteger
        ' With no CEIDs it returns 0 and obj_info keeps whatever the previous call left in it.
        If id_count = 0 Then
            cbId.Text = ""
            Return 0
        End If
        ' obj_info is refreshed on every call, so each button handler calls get_id before it reads
        ' obj_info.enabled, rp_count or the RPID lists.
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        obj_info.clear()
        EngAPI.M_CE.get(id, obj_info)
        OutLog("** ceid = " + id.ToString() + " " + name_list(cbId.SelectedIndex))
        Return id
    End Function

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- CEID List -----")
        Dim id As UInteger = get_id()
        ' Reloads the arrays without rebuilding cbId; Refresh (setup_list) is what refills the
        ' combo.
        Dim n As Integer = EngAPI.M_CE.get_id_name_list(id_list, name_list, MAX_ID)
        OutLog("      no. of CEID = " + n.ToString())
        For i As Integer = 0 To n - 1
            ' Pads the index to 3 and the id to 5 characters, so index 7 with id 100 logs as "
            ' 7. =   100 name". The added vbLf plus OutLog's own Chr(10) leaves a blank line after
            ' each entry.
            OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list(i).ToString().PadLeft(5) + " " + name_list(i) + vbLf)
        Next
    End Sub

    Private Sub btnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnName.Click
        Dim id As UInteger = get_id()
        OutLog("    name = " + obj_info.name)
    End Sub

    Private Sub btnSetEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetEnable.Click
        OutLog("----- ceed set (on/off) -----")
        Dim id As UInteger = get_id()
        Dim on_off As Boolean
        on_off = False
        ' cbOnOff index 0 means OFF; any other index means ON.
        If cbOnOff.SelectedIndex = 0 Then
            on_off = False
        Else on_off = True
        End If
        obj_info.enabled = on_off
        EngAPI.M_CE.set_ceed(id, on_off)
        If on_off Then
            OutLog("    ON")
        Else OutLog("    OFF")
        End If
    End Sub

    Private Sub btnGetEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetEnabled.Click
        OutLog("----- ceed get (on/off) -----")
        Dim id As UInteger = get_id()
        If (obj_info.enabled) Then
            OutLog("    ON")
        Else
            OutLog("    OFF")
        End If
    End Sub

    Private Sub btnGetRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetRpid.Click
        OutLog("----- Link RPID -----")
        Dim order As Integer = cbOrder.SelectedIndex
        Dim id As UInteger = get_id()
        ' cbOrder's index is a position in the CEID's linked RPID list, so any position at or past
        ' rp_count is reported as missing.
        If (order >= obj_info.rp_count)
            OutLog("  !! order " + order.ToString() + " - rpid not exists")
        Else
            OutLog("  order-" + order.ToString() + " rpid = " + obj_info.rpid_list(order).ToString().PadLeft(5) + " " + obj_info.rpname_list(order))
        End If
    End Sub

    Private Sub getAllRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getAllRpid.Click
        OutLog("----- All Link RPID -----")
        Dim id As UInteger = get_id()
        OutLog("   rpcount = " + obj_info.rp_count.ToString())
        For order As Integer = 0 To obj_info.rp_count - 1
            OutLog("  " + order.ToString() + ".  rpid=" + obj_info.rpid_list(order).ToString().PadLeft(5) + " " + obj_info.rpname_list(order))
        Next
    End Sub

    Private Sub btnCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCount.Click
        Dim id As UInteger = get_id()
        OutLog("  rp_count = " + obj_info.rp_count.ToString())
    End Sub

    Private Sub btnGetContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetContent.Click
        Dim id As UInteger = get_id()
        Dim cinfo As New TCE_INFO(id)
        Dim cecon As New TCE_CONTENT()
        ' A fresh TCE_INFO is built for the id rather than using obj_info. ei 0 means the content
        ' was read, and both objects are disposed whatever the result.
        Dim ei As Integer = cecon.get_content(cinfo, cecon)
        OutLog("  get_content() ei=" + ei.ToString())
        If (ei = 0) Then
            disp_ce_info.disp_TCE_CONTENT(cecon)
        End If
        cecon.Dispose()
        cinfo.Dispose()
    End Sub

    Private Sub btnS2F37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F37.Click
        Dim ceed As Boolean = False
        If cbOnOff.SelectedIndex = 0 Then
            ceed = False
        Else ceed = True
        End If
        Dim index As Integer = cbTarget.SelectedIndex
        Dim cnt As Integer
        ' cbTarget index 0 sends the selected CEID only. Any other index sends a zero-length list,
        ' which in SECS S2F37 addresses every CEID.
        If (index = 0)
            cnt = 1
        Else
            cnt = 0
        End If
        Dim teder_info As New TEDER_INFO()
        teder_info.ceed = ceed
        teder_info.count = cnt
        If (cnt > 0)
            teder_info.id_list = New UInteger() {id_list(cbId.SelectedIndex)}
        End If
        Dim cs2f37 As New class_SendS2F37()
        Dim ei As Integer

        ' SEND passes upara 237, which comes back in callback_S2F37. The wait path blocks and
        ' fills the erack field.
        If fm.get_send_mode() = COMMON_SEND_MODE.SEND
            ei = cs2f37.SendS2F37(teder_info, cback_s2f37, 237)
        Else
            ei = cs2f37.SendS2F37_wait(teder_info, erack)
            OutLog("  S2F37 send_wait() ei=" + ei.ToString())
            If (ei = 0) Then
                OutLog("    erack = " + erack.ToString())
            End If
        End If
    End Sub
    Private Shared cback_s2f37 As New class_CALLBACK.callback_S2F38(AddressOf callback_S2F37)
    ''' <summary>
    ''' Only logs; erack is printed just when end_status is 0, because it is meaningful only for a
    ''' received reply.
    ''' </summary>
    Private Shared Function callback_S2F37(ByVal end_status As Integer, ByVal erack As Integer, ByVal upara As UInteger) As Integer
        Const strTitle As String = "  ! send_class send_S2F37 Callback()"
        DshLog.log(strTitle + " end_status = " + end_status.ToString() + Chr(10))
        DshLog.log("    upara = " + upara.ToString() + Chr(10))
        If end_status = 0 Then
            DshLog.log("    erack   = " + erack.ToString())
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Receives the acknowledge code of a wait-mode S2F37.
    ''' </summary>
    Dim erack As Integer = 0
    Dim rspinfo As TCE_CONTENT
    Private Shared cback_s6f15 As New class_CALLBACK.callback_S6F16(AddressOf callback_S6F15)
    Private Sub btnS6F15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6F15.Click
        ' Each click replaces rspinfo with a new TCE_CONTENT. The wait path fills it and disposes
        ' it after display.
        rspinfo = New TCE_CONTENT()
        Dim csnd As New class_SendS6F15()
        Dim ceid As UInteger = id_list(cbId.SelectedIndex)
        If fm.get_send_mode() = COMMON_SEND_MODE.SEND
            Dim ei As Integer = csnd.SendS6F15(ceid, cback_s6f15, 615)
        Else
            Dim ei As Integer = csnd.SendS6F15_wait(ceid, rspinfo)
            OutLog("  S6F15 send_wait() ei = " + ei.ToString())
            If ei = 0
                disp_ce_info.disp_TCE_CONTENT(rspinfo)
            End If
            ' In wait mode the response is disposed after the result is checked.
            rspinfo.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' The callback displays rspinfo only when end_status is 0, and disposes it in every case.
    ''' </summary>
    Private Shared Function callback_S6F15(ByVal end_status As Integer, ByVal rspinfo As TCE_CONTENT, ByVal upara As UInteger) As Integer
        Const strTitle As String = "  ! send_class send_S6F15 Callback()"
        DshLog.log(strTitle + " end_status = " + end_status.ToString() + Chr(10))
        DshLog.log("    upara = " + upara.ToString() + Chr(10))
        If end_status = 0 Then
            disp_ce_info.disp_TCE_CONTENT(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function


    ''' <summary>
    ''' Shared so that the Shared callback_S2F35 can hand the same list to update_rp_link once the
    ''' reply arrives. It is reset by Init, filled by Init Link and Add RPID, and sent by S2F35.
    ''' </summary>
    Private Shared cee_list As New TCE_LIST()
    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        ReDim cee_list.ce_list(-1)
        ' Convert.ToInt32 throws on non-numeric text, and the list is left emptied before ce_count
        ' changes.
        ce_count = Convert.ToInt32(txtCount.Text)
        cee_list.count = 0
        r_count = 0
        cbOrderP.SelectedIndex = 0
        set_flag = 1
    End Sub
    ''' <summary>
    ''' Build state of cee_list: 0 not started, 1 ready for the next CEID, 2 collecting RPIDs for
    ''' the current CEID, 3 all ce_count entries complete so S2F35 may be sent.
    ''' </summary>
    Dim set_flag As Integer = 0
    Dim ce_count As Integer = 0
    Dim r_count As Integer = 0
    Private Sub btnInitLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitLink.Click
        ' Init must have run and the previous CEID must be finished before a new entry can be
        ' opened.
        If (set_flag <> 1)
            OutLog(" !! do ceid list reset")
            Return
        End If
        If (cee_list.count >= ce_count)
            OutLog(" RPをﾘﾝｸできません。" + Chr(2))
            Return
        End If
        r_count = Convert.ToInt32(txtRpidCount.Text)
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        ' cee_list.count is not incremented until the entry is complete, so count always indexes
        ' the entry being built. With count 1 this grows the array to two slots and fills slot 1.
        ReDim Preserve cee_list.ce_list(cee_list.count)
        cee_list.ce_list(cee_list.count) = New TCE_LINK()
        cee_list.ce_list(cee_list.count).ceid = id
        ' Example with ce_count 2 and r_count 0 for both CEIDs: the first click makes count 1 and
        ' set_flag 1, the second makes count 2 and set_flag 3.
        If (r_count = 0)
            ' A CEID with no RPIDs (unlink) is complete at once, as formRP does with no VIDs.
            cee_list.count += 1
            set_flag = If(cee_list.count >= ce_count, 3, 1)
        Else
            set_flag = 2
            With cee_list.ce_list(cee_list.count)
                ReDim .rp_list(-1)
                .rp_count = 0
            End With
        End If
        cbOrderP.SelectedIndex = 0
        lstRpid.Items.Clear()
    End Sub

    ''' <summary>
    ''' Valid only while set_flag is 2, between an Init Link with a nonzero RPID count and the
    ''' completion of that entry.
    ''' </summary>
    Private Sub btnAddRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRpid.Click
        If (set_flag <> 2)
            OutLog("  !! do Link init")
            Return
        End If

        Dim ceindex As Integer
        ceindex = cee_list.count 
        Dim rpid As UInteger
        rpid = rpid_list(cbRpId.SelectedIndex)
        cee_list.ce_list(ceindex).rpid += rpid
        lstRpid.Items.Add(cbRpId.Text)
        ' When the entry's rp_count has reached the requested r_count, the entry is counted. Then
        ' either all ce_count entries are done (state 3) or the form returns to state 1 for the
        ' next CEID.
        If (cee_list.ce_list(ceindex).rp_count >= r_count) 
            cee_list.count += 1
            If (cee_list.count >= ce_count)
                set_flag = 3
            Else
                r_count = 0
                cbOrderP.SelectedIndex = 0
                set_flag = 1
            End If
        Else
            cbOrderP.SelectedIndex = r_count
        End If
    End Sub
    Dim class_s2f35 As class_SendS2F35
    Dim lrack As Integer = 0
    Private Shared cback_s2f35 As New class_CALLBACK.callback_ack(AddressOf callback_S2F35)
    Private Sub btnS2F35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F35.Click
        ' The list must be complete (state 3); a partly built list is never sent.
        If (set_flag <> 3)
            OutLog("  !! not set all yet")
            Return
        End If
        class_s2f35 = New class_SendS2F35()
        If (fm.get_send_mode() = COMMON_SEND_MODE.SEND)
            Dim ei As Integer = class_s2f35.SendS2F35(cee_list, cback_s2f35, 235)
            OutLog("  send_class.send_S2F35() ei = " + ei.ToString())
        Else
            Dim ei As Integer = class_s2f35.SendS2F35_wait(cee_list, lrack)
            OutLog("  S2F35 send_wait() ei = " + ei.ToString())
            OutLog("    lrack = " + lrack.ToString())
            ' In wait mode the local links are updated whenever ei is 0, using the same cee_list
            ' that was sent.
            If (ei = 0)
                EngAPI.M_CE.update_rp_link(cee_list)
            End If
        End If
    End Sub
    ''' <summary>
    ''' upara is the value given at send time: 235 for the built list and 0 for the send-all, as the
    ''' check below relies on.
    ''' </summary>
    Private Shared Function callback_S2F35(ByVal end_status As Integer, ByVal lrack As Integer, ByVal upara As UInteger) As Integer
        Const strTitle As String = "  ! send_class send_S2F35 Callback()"
        DshLog.log(strTitle + " end_status = " + end_status.ToString() + Chr(10))
        DshLog.log("    upara = " + upara.ToString() + Chr(10))
        If (end_status = 0)
            DshLog.log("    lrack   = " + lrack.ToString())
            ' The internal links are updated only when the reply arrived and lrack is 0, and not
            ' after the send-all (upara 0), which resent the links already held.
            If (lrack = 0 AndAlso upara = 235)
                EngAPI.M_CE.update_rp_link(cee_list)
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Rebuilds a link list from the current internal state, one entry per CEID in id_list in array
    ''' order, with the RPIDs each CEID already links. It does not touch cee_list or set_flag.
    ''' </summary>
    Private Sub btnS2F35AllSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F35AllSend.Click
        Dim ce_list As New TCE_LIST()
        ReDim ce_list.ce_list(-1)

        class_s2f35 = New class_SendS2F35()
        For index As Integer = 0 To id_count - 1
            ReDim Preserve ce_list.ce_list(index)
            ce_list.ce_list(index) = New TCE_LINK()
            ce_list.ce_list(index).ceid = id_list(index)
            Dim tinfo As New TCE_INFO(id_list(index))
            ce_list.ce_list(index).rp_count = tinfo.rp_count
            ' For a CEID with rp_count 0 this is ReDim (-1), which gives a zero-length rp_list
            ' rather than an error.
            ReDim ce_list.ce_list(index).rp_list(tinfo.rp_count - 1)
            For n As Integer = 0 To tinfo.rp_count - 1
                ce_list.ce_list(index).rp_list(n) = tinfo.rpid_list(n)
            Next
            tinfo.Dispose()
        Next
        If (fm.get_send_mode() = COMMON_SEND_MODE.SEND)
            ' upara 0 keeps callback_S2F35 from calling update_rp_link for this list.
            Dim ei As Integer = class_s2f35.SendS2F35(ce_list, cback_s2f35, 0)
            OutLog("  send_class.send_S2F35() ei = " + ei.ToString())
        Else
            Dim ei As Integer = class_s2f35.SendS2F35_wait(ce_list, lrack)
            OutLog("  S2F35 send_wait() ei = " + ei.ToString())
            OutLog("    lrack = " + lrack.ToString())
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        setup_list()
    End Sub

    Private Shared cback_s6f11 As New class_CALLBACK.callback_S6F12(AddressOf callback_S6F11)

    ''' <summary>
    ''' s6f11_loop_flag is 1 while continuous sending is on, s6f11_end_flag is 1 when no S6F11 is in
    ''' flight, and s6f11_count counts successful sends. They are Shared because the Shared callback
    ''' writes them too.
    ''' </summary>
    Private Shared s6f11_loop_flag As Integer = 0
    Private Shared s6f11_end_flag As Integer = 0
    Private Shared s6f11_count As Integer = 0
    Private Sub btnNEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNEvent.Click
        Dim ceid As UInteger
        ceid = id_list(cbId.SelectedIndex)
        ' In SEND_WAIT mode the blocking send runs on a new thread so the UI thread and timer1
        ' keep running. In every other mode the async send reports back through callback_S6F11
        ' with upara 611.
        If (fm.get_send_mode() = COMMON_SEND_MODE.SEND_WAIT)
            Dim thread1 As New Thread(AddressOf s6f11_thread)
            thread1.Start(ceid)
        Else
            Dim css6f11 As New class_SendS6F11()
            Dim ei As Integer
            ei = css6f11.SendS6F11(ceid, cback_s6f11, 611)

            OutLog("  send_s6f11() ceid  = " + ceid.ToString() + "  " + name_list(cbId.SelectedIndex))
            OutLog("    ei = " + ei.ToString())
        End If
    End Sub
    Private Sub s6f11_thread(ByVal para As Object)
        Const strTitle As String = "  S6F11 send_wait()"
        ' The CEID arrives boxed as Object through Thread.Start and is unboxed here.
        Dim ceid As UInteger = CType(para, UInteger)
        ' The TCE_INFO is created before the send so its name can be logged, and it is disposed at
        ' the end.
        Dim cinfo As New TCE_INFO(ceid)
        Dim cecon As TCE_CONTENT
        Dim erack As Integer 
        Dim ei As Integer
        Dim css6f11 As New class_SendS6F11()
        erack = 0
        ei = css6f11.SendS6F11_wait(ceid, erack)

        OutLog(strTitle + " ceid =" + ceid.ToString() + "  " + cinfo.name) 
        OutLog("    ei = " + ei.ToString())
        If (ei=0)
            s6f11_count+=1
            ' SendMessage runs WndProc on the form's own thread, so the counter text box is
            ' updated there and not from this worker thread.
            WinAPI.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0)
            If (formMain.fm.get_ce_disp_mode() = 1) Then
                cecon = New TCE_CONTENT()
                ei = cecon.get_content(cinfo,cecon)
                If(ei=0) Then
                    disp_ce_info.disp_TCE_CONTENT(cecon)
                End If
                cecon.Dispose()
            End If
        End If
        ' s6f11_end_flag is set whether or not the send succeeded, so continuous sending goes on
        ' after a failure.
        s6f11_end_flag = 1
        cinfo.Dispose()
    End Sub
    ''' <summary>
    ''' Same completion steps as s6f11_thread, driven by the async sender's end_status instead of
    ''' ei.
    ''' </summary>
    Private Shared Function callback_S6F11(ByVal end_status As Integer, ByVal ack As Integer, ByVal ceid As UInteger, ByVal upara As UInteger) As Integer
        Const strTitle As String = "  ! SendS6F11 Callback()"
        DshLog.log(strTitle + " end_status = " + end_status.ToString() + Chr(10))
        Dim cinfo As New TCE_INFO(ceid)
        Dim cecon As TCE_CONTENT
        Dim ei As Integer
        DshLog.log("    ceid = " + ceid.ToString() + "  " + cinfo.name + Chr(10))
   
        If (end_status = 0)
            s6f11_count+=1
            WinAPI.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0)
            If (formMain.fm.get_ce_disp_mode() = 1) Then
                cecon = New TCE_CONTENT()
                ei = cecon.get_content(cinfo,cecon)
                If(ei=0) Then
                    disp_ce_info.disp_TCE_CONTENT(cecon)
                End If
                cecon.Dispose()
            End If
        End If
        DshLog.log(Chr(10))
        ' Releasing the timer loop here, for every end_status, lets the next tick send.
        s6f11_end_flag = 1
        cinfo.Dispose()
        Return 0
    End Function

    Private Sub btnContS6F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContS6F11.Click
        ' The same button starts and stops continuous sending; while the loop is on, a click stops
        ' timer1 and restores the start caption.
        If (s6f11_loop_flag = 1) Then
            timer1.Enabled = False
            s6f11_loop_flag = 0
            btnContS6F11.Text = "連続送信開始"
            Return
        End If
        s6f11_count = 0
        txtS6F11Count.Text = s6f11_count.ToString()

        btnContS6F11.Text = "連続送信停止"
        s6f11_loop_flag = 1
        ' Starting with s6f11_end_flag at 1 lets the first tick send at once instead of waiting
        ' for a completion.
        s6f11_end_flag = 1
        ' The cbInterval text is taken as milliseconds, the unit of Timer.Interval; non-numeric
        ' text throws.
        Dim interval = Convert.ToInt32(cbInterval.Text.Trim())
        Me.timer1.Interval = interval
        timer1.Enabled = True
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' A tick does nothing while a send is still in flight. Clearing s6f11_end_flag here holds
        ' later ticks back until s6f11_thread or callback_S6F11 sets it again.
        If s6f11_end_flag = 1 AndAlso s6f11_loop_flag = 1 Then
            s6f11_end_flag = 0

            ' With cbFixed index 0 the CEID advances before every send and wraps at the end. With
            ' id_count 3 and index 2 it goes back to 0, so the first send uses the CEID after the
            ' one selected.
            If (Me.cbFixed.SelectedIndex = 0 AndAlso Me.cbId.SelectedIndex >= id_count - 1) 
                Me.cbId.SelectedIndex = 0
            Else
                If (Me.cbFixed.SelectedIndex = 0) Then
                    Me.cbId.SelectedIndex = Me.cbId.SelectedIndex + 1
                End If
            End If
            Dim limit = Convert.ToInt32(Me.txtLimit.Text.Trim())
            ' With limit 5, the first tick after the fifth successful send stops the loop through
            ' the toggle handler. A limit of 0 never stops it.
            If (limit > 0 AndAlso limit = s6f11_count) Then
                btnContS6F11_Click(sender, e)
                Return
            End If
            Dim ceid As UInteger
            ceid = id_list(cbId.SelectedIndex)
            btnNEvent_Click(sender, e)
        End If
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Custom messages sent by the callbacks, the worker thread or formDgv are handled on this
        ' form's thread; every message is then still passed to the base WndProc.
        Select Case m.Msg
            Case wm_msg.WM_bump_ceid_index
                bump_ceid_index()
                next_ceid = id_list(Me.cbId.SelectedIndex)
                next_ce_name = name_list(Me.cbId.SelectedIndex)
            ' Shows s6f11_count, which the senders increment just before posting this message.
            Case wm_msg.WM_s6f11_count
                Me.txtS6F11Count.Text = s6f11_count.ToString()
            Case 3009       ' the table form closed (formDgv)
                Me.btnShowDgv.Enabled = True
                f_dgv = Nothing
        End Select

        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Moves cbId to the next CEID and wraps to 0 after the last one; with id_count 4, index 3
    ''' becomes 0.
    ''' </summary>
    Public Sub bump_ceid_index()
        If (Me.cbId.SelectedIndex >= id_count - 1) Then
            Me.cbId.SelectedIndex = 0
        Else
            Me.cbId.SelectedIndex = Me.cbId.SelectedIndex + 1
        End If
    End Sub

    Private f_dgv As formDgv = Nothing
    ''' <summary>
    ''' The button stays disabled while the table form is open and is re-enabled by message 3009 in
    ''' WndProc.
    ''' </summary>
    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv()
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_CE)
        Me.btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
    ''' <summary>
    ''' Called from FormClosing; it marks an open formDgv with close_flag 1.
    ''' </summary>
    Private Sub post_closing()
        If Not f_dgv Is Nothing then
            f_dgv.close_flag = 1
        End If
    End Sub

End Class
