' Edits per-stream lists of function numbers for spooling and sends spool-related S2F43 and S6F23
' messages. Two TSPOOL_INFO fields hold the lists: local_sf_list is the working copy that Add,
' Reset and Refresh use, and req_class is the one that S2F43 sends and that disp_spool_info reads.
' Set, Get, SetAll and GetAll move one stream or the whole object between the two. Each
' stream-level button takes the stream number from cbStream, so the selected stream decides which
' stre_list entry is touched. Send results arrive in shared callback functions that only write to
' DshLog.
Partial Public Class formSPOOL

    Private fm As formMain
    Private req_class As CYVADOR.TSPOOL_INFO
    Private local_sf_list As CYVADOR.TSPOOL_INFO
    Private w_count As Integer = 0

    Private send_class As New CYVADOR.TSPOOL_INFO

    Private Shared rsp_class As New CYVADOR.TSPOOL_ERR_INFO

    ''' <summary>
    ''' Shared delegate fields keep both callbacks referenced for as long as the class is loaded,
    ''' independent of any form instance; the callbacks use no instance state.
    ''' </summary>
    Private Shared cback_s2f43 As New CYVADOR.class_CALLBACK.callback_S2F44(AddressOf callback_S2F43)
    Private Shared cback_s6f23 As New CYVADOR.class_CALLBACK.callback_S6F24(AddressOf callback_S6F23)

    Private Sub formSPOOL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formMain.fm

        Me.Top = 0
        ' Places this form at the top of the screen, directly to the right of the main form.
        Me.Left = fm.Left + fm.Width

        ' When fm.ck_equip() returns True, the gbSxFy group is disabled.
        If (fm.ck_equip()) Then
            Me.gbSxFy.Enabled = False
        End If

        Me.cbStream.SelectedIndex = 0
        Me.cbFunction.SelectedIndex = 0
        Me.cbRsdc.SelectedIndex = 0

        ' Both lists start from the library's spool_tab, so the working list and the request list
        ' begin identical.
        req_class = CYVADOR.EngAPI.M_SPOOL.spool_tab
        local_sf_list = req_class

    End Sub

    Private Sub formSPOOL_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fSPOOL = Nothing
        fm.btnSpool.Enabled = True
        class_form_info.reset_form_info(class_form_info.FORM_INFO_TOP.IF_FORM_SPOOL)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal [str] As String)
        DshLog.log([str] + ControlChars.Lf)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        lstFunction.Items.Add([cbFunction].Text)
        Dim r_stream As Integer
        Dim r_func As Integer

        ' Parses the combo text as base 10; non-numeric text raises an exception before
        ' add_spool_SF runs.
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)
        r_func = System.Convert.ToInt32(cbFunction.Text, 10)
        local_sf_list.add_spool_SF(r_stream, r_func)

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        lstFunction.Items.Clear()
        Dim s_strm As Integer
        s_strm = System.Convert.ToInt32(cbStream.Text, 10)
        Dim i As Integer = 0
        ' Lists exactly f_count entries of the selected stream's func_list; any older values
        ' stored past f_count are not shown.
        While (i < local_sf_list.stre_list(s_strm).f_count)
            lstFunction.Items.Add(local_sf_list.stre_list(s_strm).func_list(i).ToString())
            i = (i + 1)
        End While
    End Sub

    Private Sub btnErase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnErase.Click
        lstFunction.Items.Clear()
        Dim r_stream As Integer
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)
        ' Unlike Reset, Erase empties the stream in both lists: the local count goes to zero and
        ' req_class.clear removes it from the request.
        local_sf_list.stre_list(r_stream).f_count = 0
        req_class.clear(r_stream)

    End Sub

    Private Sub btnSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSet.Click
        Dim r_stream As Integer
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)
        ' Copies only the selected stream's entry; other streams in req_class keep their values.
        req_class.stre_list(r_stream) = local_sf_list.stre_list(r_stream)
        OutLog("  req_class.set() OK")
        disp_spool_info(r_stream)
    End Sub

    Private Sub btnGet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGet.Click
        Dim r_stream As Integer
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)
        local_sf_list.stre_list(r_stream) = req_class.stre_list(r_stream)

        OutLog("  req_class.get() OK")
        btnRefresh_Click(sender, e)
        disp_spool_info(r_stream)

    End Sub

    ''' <summary>
    ''' Reads stream s from req_class into a buffer and mirrors it into local_sf_list; a negative
    ''' count from get returns -1 and leaves the local list unchanged. Example: a count of 3 sets
    ''' f_count to 3 and copies fuc_dat(0) to fuc_dat(2).
    ''' </summary>
    Private Function get_a_stream(ByVal s As Integer) As Integer
        ' VB array bounds are inclusive, so this buffer has 128 slots, indices 0 to 127.
        Dim fuc_dat(127) As Integer
        Dim f_count As Integer

        f_count = req_class.get(s, fuc_dat)

        If f_count < 0 Then
            Return -1
        End If

        local_sf_list.stre_list(s).f_count = f_count
        If (f_count > 0) Then
            For i As Integer = 0 To f_count - 1
                local_sf_list.stre_list(s).func_list(i) = fuc_dat(i)
            Next
        End If

        Return 0

    End Function


    ''' <summary>
    ''' Logs what req_class holds for stream s; a negative count from get is logged as "none", zero
    ''' as a count with no entries.
    ''' </summary>
    Private Sub disp_spool_info(ByVal s As Integer)

        Dim f_count As Integer
        Dim fuc_dat(127) As Integer

        f_count = req_class.get(s, fuc_dat)

        If f_count < 0 Then
            OutLog("----- S" + s.ToString() + " - none")
        Else
            OutLog("----- S" + s.ToString() + " - Spool info -----")
            OutLog("    f count   = " + f_count.ToString())
            If (f_count > 0) Then
                For i As Integer = 0 To f_count - 1
                    OutLog("    " + i.ToString() + ". " + fuc_dat(i).ToString())
                Next
            End If
        End If
        OutLog("")

    End Sub

    Private Sub btnSetAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetAll.Click
        ' Replaces the whole request object with the working list, then redisplays the selected
        ' stream.
        req_class = local_sf_list
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetAll.Click
        local_sf_list = req_class
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        Dim r_stream As Integer
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)
        ' Clears only the local count for this stream; req_class keeps its entries until Set or
        ' SetAll.
        local_sf_list.stre_list(r_stream).f_count = 0
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnResetAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetAll.Click
        local_sf_list.clear()
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnResetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetInfo.Click
        ' Convert.ToInt32 without a base throws on empty or non-numeric text, leaving w_count and
        ' send_class unchanged.
        w_count = System.Convert.ToInt32(txtScount.Text)
        send_class = New CYVADOR.TSPOOL_INFO()

    End Sub

    Private Sub btnAddInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddInfo.Click

        Dim r_stream As Integer
        r_stream = System.Convert.ToInt32(cbStream.Text, 10)

        ' Only writes a log line; no spool data is changed here.
        OutLog("  stream S" + r_stream.ToString() + " set OK")

    End Sub

    Private Sub btnS2F43_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F43.Click

        disp_spool.disp_TSPOOL_INFO(req_class)

        Dim ei As Integer
        Dim s2f43_class As New CYVADOR.class_SendS2F43()

        ' The returned ei is only logged; the outcome of the send is reported later through
        ' callback_S2F43.
        ei = s2f43_class.SendS2F43(req_class, cback_s2f43, 243)

        OutLog("  s2f43_class.send ei = " + ei.ToString())

    End Sub

    ''' <summary>
    ''' Logs the end status and upara, and shows the returned error information only when end_status
    ''' is 0.
    ''' </summary>
    Private Shared Function callback_S2F43(ByVal end_status As Integer, ByVal errinfo As CYVADOR.TSPOOL_ERR_INFO, ByVal upara As UInt32) As Integer

        DshLog.log("  ! send_class send_S2F43 Callback() end_status = " + end_status.ToString() + ControlChars.Lf)
        DshLog.log("    upara = " + upara.ToString() + ControlChars.Lf)
        If (end_status = 0) Then
            disp_spool.disp_TSPOOL_ERR_INFO(errinfo)
        End If
        Return 0
    End Function

    Private Sub btnS6F23_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS6F23.Click

        Dim ei As Integer
        ' Index 0 is the first item and 1 the second; Load selects the first.
        Dim rsdc As Integer = cbRsdc.SelectedIndex

        Dim s6f23_class As New CYVADOR.class_SendS6F23()

        ' The return value is kept in ei but not logged, so results are visible only through
        ' callback_S6F23.
        ei = s6f23_class.SendS6F23(rsdc, cback_s6f23, 623)

    End Sub

    ''' <summary>
    ''' Logs the end status and upara, and writes the returned rsda only when end_status is 0.
    ''' </summary>
    Private Shared Function callback_S6F23(ByVal end_status As Integer, ByVal rsda As Integer, ByVal upara As UInt32) As Integer

        DshLog.log("  ! send_class send_S6F23 Callback() end_status = " + end_status.ToString() + ControlChars.Lf)
        DshLog.log("    upara = " + upara.ToString() + ControlChars.Lf)
        If (end_status = 0) Then
            DshLog.log("----- Request Spooled Data S6F23 response -----")
            DshLog.log("    rsda  = " + rsda.ToString())
        End If

        Return 0
    End Function

End Class
