' A test form for the trace definitions held by EngAPI.M_TRACE. It loads trace IDs and SVIDs into
' combo boxes and lets the user pick SVIDs into a working list. From the text boxes it builds a
' TTRACE_INFO, which it can set, get, delete, enable or send as S2F23. Every button works on the
' one shared trace_class, so btnEnable and btnS2F23 use whatever trid the last set_trinfo, get or
' clear left in it. setup_list rebuilds both combos and runs before most actions, so a combo index
' always points at the matching id_list entry.
Imports CYVADOR
Imports PrilavelLib

Public Class formTRACE
    Dim fm As formMain
    Dim id_count As Integer
    Const MAX_ID As Integer = 4096
    ''' <summary>
    ''' id_list, svid_list and svname_list receive at most MAX_ID entries from EngAPI; id_count and
    ''' svid_count say how many are valid, and combo indexes map one-to-one onto them.
    ''' </summary>
    Dim id_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Shared by every button; set_trinfo and each get or test routine clear and refill it, so its
    ''' contents reflect the last action taken.
    ''' </summary>
    Dim trace_class As TTRACE_INFO

    Dim sv_info As class_SV
    Dim svid_count As Integer
    Dim svid_list(MAX_ID - 1) As UInteger
    Dim svname_list(MAX_ID - 1) As String

    Dim n_svid As Integer '一時的にEnableとしたSVIDの数
    ''' <summary>
    ''' n_svid_list and n_svname_list hold the SVIDs picked for the next set; only the first n_svid
    ''' entries are meaningful.
    ''' </summary>
    Dim n_svid_list(MAX_ID - 1) As UInteger
    Dim n_svname_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Copies of four text boxes, saved by backup and put back by restore around the list reload in
    ''' btnSet.
    ''' </summary>
    Dim dsp As String = ""
    Dim tsmp As String = ""
    Dim repz As String = ""
    Dim scount As String = ""

    Private Sub formTRACE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        ' Places the form at the top of the screen, just to the right of the main form.
        Me.Left = fm.Left + fm.Width

        ' When ck_equip returns True the S2F23 group box is disabled.
        If fm.ck_equip() = True Then
            '
            '機器接続状態=True:ER-Menu表示 Falst:Equip未接続
            '
            gbS2F23.Enabled = False
        End If
        '
        '
        '
        sv_info = New class_SV()
        trace_class = New TTRACE_INFO()

        ' Mode 0 loads both lists and selects the first trace ID when there is one.
        setup_list(0)


        '
        If id_count > 0 Then
            cbId.SelectedIndex = 0
        End If

        ' Default parameters; initial_set later uses 20 total samples instead of 9 and leaves
        ' txtDsper_time alone.
        txtDsper.Text = "1000"
        txtDsper_time.Text = "10"
        txtRepgsz.Text = "3"
        txtSvCount.Text = "1"
        txtTotSmp.Text = "9"

    End Sub

    Private Sub formTRACE_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the shared form reference, re-enables the main form's trace button and resets
        ' this form's entry in class_form_info.
        class_formid.fTRACE = Nothing
        fm.btnTrace.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_TRACE)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds cbId and cbSvId from EngAPI. With f = 0 the first ID is selected; otherwise the
    ''' previous selection is kept, clamped to the new count: idx 5 with 3 IDs becomes Math.Min(5,
    ''' 2) = 2.
    ''' </summary>
    Private Sub setup_list(ByVal f As Integer)

        Dim idx As Integer = cbId.SelectedIndex

        ' No selection (-1) is treated as index 0 before the clamp.
        If idx = -1 Then
            idx = 0
        End If

        '================================
        'get ID list
        '================================

        id_count = EngAPI.M_TRACE.get_id_list(id_list, MAX_ID)

        cbId.Items.Clear()

        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next

            If f = 0 Then
                cbId.SelectedIndex = 0
            Else
                cbId.SelectedIndex = Math.Min(idx, id_count - 1)
            End If

        Else
            ' With no IDs the combo shows a placeholder and has no selection, so btnSet, btnGet
            ' and btnDel return early.
            cbId.Text = "----"
            cbId.SelectedIndex = -1
            idx = -1

        End If


        '=================================
        '    svid_class
        '=================================
        cbSvId.Items.Clear()

        ' svid_list and svname_list stay parallel: the combo index of a name is also the index of
        ' its SVID.
        svid_count = EngAPI.M_SV.get_id_name_list(svid_list, svname_list, MAX_ID)
        If svid_count > 0 Then

            For i = 0 To svid_count - 1
                cbSvId.Items.Add(svname_list(i))
            Next

            cbSvId.SelectedIndex = 0

        Else
            ' After Items.Clear the combo has no selection, so with no SVIDs btnAddSvid returns at
            ' once.
            cbSvId.Text = "----"

        End If

        '
        '
        '
        If f = 0 Then
            ' For f = 0 the first ID is selected again after the SVID load. With no IDs it stays
            ' at -1.
            idx = 0
            If id_count = 0 Then
                idx = -1
            End If
            cbId.SelectedIndex = idx
        End If

    End Sub

    '======================================
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
    '======================================
    '        disp the information of the TTRACE_INFO class
    '======================================
    Private Sub disp_trace_class()

        ' Writes the fields of trace_class to the log, followed by a blank line.
        disp_trace_info.disp_TTRACE_INFO(trace_class)
        OutLog("")

    End Sub

    ''' <summary>
    ''' Appends the selected SVID to the picked lists and shows the new count. There is no duplicate
    ''' check, so picking one SVID twice lists and traces it twice.
    ''' </summary>
    Private Sub btnAddSvid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSvid.Click

        Dim idx As Integer = cbSvId.SelectedIndex
        If idx < 0 Then Exit Sub

        lstSvId.Items.Add(svid_list(idx).ToString())
        lstSvIdName.Items.Add(svname_list(idx))


        n_svid_list(n_svid) = svid_list(idx)
        n_svname_list(n_svid) = svname_list(idx)
        n_svid = n_svid + 1
        txtSvCount.Text = n_svid.ToString
    End Sub

    ''' <summary>
    ''' Empties the picked list; txtSvCount keeps its text, but set_trinfo takes the count from
    ''' n_svid, not from that box.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        lstSvId.Items.Clear()
        lstSvIdName.Items.Clear()
        n_svid = 0
    End Sub

    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click

        Dim ei As Integer
        Dim str As String = ""

        ' Only a dialog result of 0 goes on to allocate the ID entered into str.
        ei = dlg_id.DlgBox("Allocate TraceId ", "AllocateY?TRACEID?e?WfO`UD" & ChrW(2), "TRACE1", str)

        If ei = 0 Then
            ei = EngAPI.M_TRACE.allocate_id(str)
            OutLog("  trace_class.alloc_id() ei = " & ei.ToString)
            ' Reloads the lists in mode 1, then clears the picked SVIDs before selecting the new
            ' ID.
            setup_list(1)

            'initialize the svid list
            btnReset_Click(sender, e)

            '==========================
            '      2014.09.22
            '==========================
            For i = 0 To id_count - 1
                ' Searches the reloaded list for the allocated ID and selects it; if it is absent,
                ' the clamped selection from setup_list stays and the defaults are still reset.
                If id_list(i) = str Then
                    cbId.SelectedIndex = i
                    initial_set()
                    Exit Sub
                End If
            Next
            '==========================
            btnReset_Click(sender, e)
            initial_set()
        End If

    End Sub

    ''' <summary>
    ''' Resets the parameter boxes and the picked count for a fresh trace ID; the picked ListBoxes
    ''' are emptied by btnReset before this is called.
    ''' </summary>
    Private Sub initial_set()
        txtDsper.Text = "1000"
        txtRepgsz.Text = "3"
        txtTotSmp.Text = "20"
        txtSvCount.Text = "0"
        n_svid = 0
    End Sub

    ''' <summary>
    ''' Saves txtDsper_time, not txtDsper, along with the sample, group size and count boxes.
    ''' </summary>
    Private Sub backup()
        dsp = txtDsper_time.Text.Trim()
        tsmp = txtTotSmp.Text.Trim()
        repz = txtRepgsz.Text.Trim()
        scount = txtSvCount.Text.Trim()
    End Sub

    Private Sub restore()
        txtDsper_time.Text = dsp
        txtTotSmp.Text = tsmp
        txtRepgsz.Text = repz
        txtSvCount.Text = scount
    End Sub


    ''' <summary>
    ''' Reloads the lists, builds trace_class from the form and stores it under the selected ID.
    ''' Nothing is stored if set_trinfo fails or no ID exists, and the trace is displayed whatever
    ''' set returns.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        backup()
        setup_list(1)
        '
        restore()
        Dim ei As Integer


        '
        '   set parameters
        '
        ei = set_trinfo()
        If ei <> 0 Then
            Exit Sub
        End If

        If cbId.SelectedIndex < 0 Then Exit Sub
        ' The key is the selected entry of id_list, while set_trinfo copied trid from cbId.Text.
        ei = EngAPI.M_TRACE.[set](id_list(cbId.SelectedIndex), trace_class)
        OutLog("  trace_class.set()  ei=" & ei.ToString)

        disp_trace_class()
    End Sub

    Private Sub btnGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGet.Click
        Dim ei As Integer

        ' Refreshing first keeps SelectedIndex valid for id_list.
        setup_list(1)
        If cbId.SelectedIndex < 0 Then Exit Sub
        ei = EngAPI.M_TRACE.[get](id_list(cbId.SelectedIndex), trace_class)
        OutLog("  trace_class.get() ei = " & ei.ToString)
        ' Only a non-negative result counts as a filled trace_class worth displaying.
        If ei >= 0 Then
            disp_trace_class()
        End If
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If cbId.SelectedIndex < 0 Then Exit Sub
        ' The result is not checked, and cbId still lists the deleted ID until the next
        ' setup_list.
        EngAPI.M_TRACE.delete(id_list(cbId.SelectedIndex))
        OutLog("  trace_class.delete()")
    End Sub

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        Dim ei As Integer
        ' Uses the trid currently held in trace_class, not the combo selection.
        ei = EngAPI.M_TRACE.enable(trace_class.trid)
        OutLog("  trace enable() ei = " & ei.ToString)
    End Sub

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click

        id_count = EngAPI.M_TRACE.get_id_list(id_list, MAX_ID)

        For i = 0 To id_count - 1
            ' Each ID is logged with a right-aligned three-wide index, so index 0 shows as "  0. =
            ' " followed by the ID.
            OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list(i) + Chr(10))
        Next

        ' Then rebuilds the combos and selects the first ID.
        setup_list(0)
    End Sub

    '
    '  set parameters
    '
    Private Function set_trinfo() As Integer
        ' Fills trace_class from the form. Returns 0 on success, or -1 on empty TOTSMP, REPGSZ or
        ' SV-COUNT, TOTSMP or REPGSZ not a number, zero REPGSZ, or no picked SVIDs.
        Dim str As String
        Dim error_enable As Boolean = False
        Dim j As Integer
        Dim id As UInteger
        Dim totsmp As Integer
        Dim repgsz As Integer
        Dim pn As Integer = 0

        ' clear runs before validation, so even a rejected call has already reset trace_class and
        ' set its trid.
        trace_class.clear()
        trace_class.trid = cbId.Text


        If txtTotSmp.Text.Trim = "" Then
            error_enable = True
        End If

        If txtRepgsz.Text.Trim = "" Then
            error_enable = True
        End If

        If txtSvCount.Text.Trim = "" Then
            error_enable = True
        End If

        If error_enable = True Then
            OutLog(" !!-1  設定した情報を確認してください。")
            Return -1
        End If

        ' Dsper is left-padded with zeros to eight characters: "1000" becomes "00001000"; text of
        ' eight or more characters is kept unchanged.
        str = txtDsper.Text.Trim()

        '   value of the Dsper must be 8 digits.
        While (str.Length < 8)
            str = "0" & str
        End While

        ' Text that is not a number is refused as empty text is above.
        If Not Integer.TryParse(txtTotSmp.Text, totsmp) OrElse Not Integer.TryParse(txtRepgsz.Text, repgsz) Then
            OutLog(" !!-1  設定した情報を確認してください。")
            Return -1
        End If


        ' This local shadows the field svid_count; it is the picked count n_svid, not the size of
        ' the SVID list.
        Dim svid_count As Integer = n_svid

        error_enable = False


        ' pn records which check failed for the log; when both checks fail it ends as 4, the later
        ' one. Negative totsmp or repgsz pass these checks.
        If repgsz = 0 Then
            error_enable = True
            pn = 3
        End If

        If svid_count = 0 Then
            error_enable = True
            pn = 4
        End If

        If error_enable = True Then
            OutLog(" !!-2 設定した情報を確認してください。 x=" & pn.ToString)
            Return -1
        End If

        ' The parameters and SVIDs are written only after every check has passed.
        trace_class.set_parameter(str, totsmp, repgsz)

        For j = 0 To svid_count - 1
            id = n_svid_list(j)
            trace_class.add_svid(id)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Stores the current trace_class under its own trid and sends it as an S2F23 request; a
    ''' negative set result stops before sending.
    ''' </summary>
    Private Sub btnS2F23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F23.Click
        Dim ei As Integer

        ei = EngAPI.M_TRACE.[set](trace_class.trid, trace_class)


        If ei < 0 Then
            OutLog("  !! trace info setting error")
            Exit Sub
        End If


        Dim send_class As class_SendS2F23 = New class_SendS2F23()

        ' The send result is logged here; the reply is reported through cback_s2f23.
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        OutLog("  send_class.send_S2f23() ei = " & ei.ToString)
    End Sub

    ''' <summary>
    ''' One shared delegate is passed to every SendS2F23 call from this form.
    ''' </summary>
    Private Shared cback_s2f23 As class_CALLBACK.callback_S2F24 = AddressOf callback_S2F23
    Private Shared Function callback_S2F23(ByVal end_status As Integer, ByVal tiaack As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F23 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    upara  = " & upara.ToString & vbLf)

        ' tiaack is logged only when end_status is 0.
        If end_status = 0 Then
            DshLog.log("    tiaack = " & tiaack.ToString & vbLf)
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Rebuilds the picked list from the loaded SVIDs, replacing any earlier picks, and finally
    ''' shows how many were picked.
    ''' </summary>
    Private Sub btn_AllSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AllSet.Click

        lstSvId.Items.Clear()
        lstSvIdName.Items.Clear()
        n_svid = 0

        Dim id As UInteger
        Dim i As Integer
        Dim j As Integer = 0

        i = 0

        ' Lists only SVIDs whose format is non-zero and stops at the first lookup failure. The
        ' listed SVIDs also become the picked list (n_svid_list) that btnSet traces.
        While i < svid_count
            id = svid_list(i)

            Dim ei As Integer
            Dim svx As TV_INFO = New TV_INFO()

            ei = EngAPI.M_SV.[get](id, svx)
            ' An early exit keeps the entries picked so far and leaves txtSvCount unchanged.
            If ei < 0 Then
                OutLog("!!! SVID : " & id.ToString & " not found")
                Exit Sub
            End If

            If svx.format <> HSMS.ICODE_L Then
                lstSvId.Items.Add(svid_list(i).ToString())
                lstSvIdName.Items.Add(svname_list(i))
                n_svid_list(n_svid) = svid_list(i)
                n_svname_list(n_svid) = svname_list(i)
                n_svid = n_svid + 1
                ' j counts the same entries as n_svid here, since n_svid was zeroed above.
                j = j + 1
            End If

            ' Each TV_INFO is disposed once its format has been read.
            svx.Dispose()

            i = i + 1
        End While

        OutLog(" # of SVID = " & j.ToString)

        txtSvCount.Text = j.ToString
    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()

    End Sub

    '
    '
    '
    Private Sub setup_trinfo()
        Dim str As String
        Dim ei As Integer = 0

        trace_class.clear()
        Dim totsmp As Integer
        Dim repgsz As Integer
        Dim id1, id2, id3 As UInteger

        ' Registers three fixed traces, each with period "00000100", 30 samples and group size 3:
        ' TRACE1 with SVIDs 8194 then 8192, "1234567890" with 8192 then 8194, and TRACE99 with
        ' 8192 then 8209. A failure on either of the first two stops the rest.
        totsmp = 30
        repgsz = 3
        svid_count = 2
        str = "00000100"
        id1 = 8192
        id2 = 8194
        id3 = 8209

        trace_class.clear()
        trace_class.trid = "TRACE1"
        trace_class.set_parameter(str, totsmp, repgsz)
        trace_class.add_svid(id2)
        trace_class.add_svid(id1)

        ei = EngAPI.M_TRACE.[set](trace_class.trid, trace_class)
        If ei < 0 Then
            OutLog("trid-1 NG")
            Exit Sub
        End If

        '
        trace_class.clear()
        trace_class.trid = "1234567890"
        trace_class.set_parameter(str, totsmp, repgsz)
        trace_class.add_svid(id1)
        trace_class.add_svid(id2)


        ei = EngAPI.M_TRACE.[set](trace_class.trid, trace_class)
        If ei < 0 Then
            OutLog("trid-2 NG")
            Exit Sub
        End If

        '
        trace_class.clear()
        trace_class.trid = "TRACE99"
        trace_class.set_parameter(str, totsmp, repgsz)
        trace_class.add_svid(id1)
        trace_class.add_svid(id3)


        ei = EngAPI.M_TRACE.[set](trace_class.trid, trace_class)
        If ei < 0 Then
            OutLog("trid-2 NG")
        End If
        '
        trace_class.clear()

    End Sub

    Private Sub btn3IDSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3IDSet.Click
        ' Registers the three test traces, then reloads the combos so they appear.
        setup_trinfo()
        setup_list(0)
    End Sub

    ''' <summary>
    ''' Fetches and sends the three test traces in order, pausing 100 ms after each of the first two
    ''' sends; the first get or send failure stops the sequence.
    ''' </summary>
    Private Sub btnS2F23_M_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F23_M.Click
        Dim ei As Integer
        Dim send_class As class_SendS2F23 = New class_SendS2F23()


        trace_class.clear()


        ei = EngAPI.M_TRACE.[get]("TRACE1", trace_class)
        If ei < 0 Then
            OutLog("1-st trid get error")
            Exit Sub
        End If
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("1-st trid send error")
            Exit Sub
        End If
        Threading.Thread.Sleep(100)

        trace_class.clear()
        ei = EngAPI.M_TRACE.[get]("1234567890", trace_class)
        If ei < 0 Then
            OutLog("2-nd trid get error")
            Exit Sub
        End If
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("2-nd trid send error")
            Exit Sub
        End If
        Threading.Thread.Sleep(100)

        trace_class.clear()
        ei = EngAPI.M_TRACE.[get]("TRACE99", trace_class)
        If ei < 0 Then
            OutLog("3-r trid get error")
            Exit Sub
        End If

        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("3-rd trid send error")
        End If

        trace_class.clear()

    End Sub

    ''' <summary>
    ''' Sends only TRACE1; trace_class is cleared afterwards, so the form no longer holds that
    ''' trace.
    ''' </summary>
    Private Sub btnS2F23_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F23_1.Click
        Dim ei As Integer

        Dim send_class As class_SendS2F23 = New class_SendS2F23()
        trace_class.clear()
        ei = EngAPI.M_TRACE.[get]("TRACE1", trace_class)
        If ei < 0 Then
            OutLog("1 trid get error")
            Exit Sub
        End If
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("1 trid send error")
        End If
        trace_class.clear()

    End Sub

    ''' <summary>
    ''' Sends "1234567890" then TRACE99, with the same stop-on-first-failure rule and 100 ms pause.
    ''' </summary>
    Private Sub btnS2F23_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F23_2.Click
        Dim ei As Integer = 0

        Dim send_class As class_SendS2F23 = New class_SendS2F23()
        trace_class.clear()
        ei = EngAPI.M_TRACE.[get]("1234567890", trace_class)
        If ei < 0 Then
            OutLog("1-st trid get error")
            Exit Sub
        End If
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("1-st trid send error")
            Exit Sub
        End If
        Threading.Thread.Sleep(100)
        trace_class.clear()
        ei = EngAPI.M_TRACE.[get]("TRACE99", trace_class)
        If ei < 0 Then
            OutLog("2-nd trid get error")
            Exit Sub
        End If
        ei = send_class.SendS2F23(trace_class, cback_s2f23, 223)
        If ei < 0 Then
            OutLog("2-nd trid send error")
        End If
        trace_class.clear()

    End Sub
End Class
