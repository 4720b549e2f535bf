' Windows form for browsing reports and building report-to-VID links to send in S2F33 messages.
' setup_list fills the report and VID combo boxes from the library's id/name lists. get_id reloads
' the selected report into obj_info, which the display buttons then read. Building a link list is
' a click sequence guarded by set_flag: btnNewRpid or btnInit, then btnInitLink, then btnAddVid,
' repeated per report until btnS2F33 may send. The shared rp_list is what every S2F33 send and its
' shared callback read, so the link-table update on a zero DRACK uses the list that was sent.
Public Partial Class formRP
    Private Const MAX_ID As Integer = 4096
    Public eqid As Integer = 0
    Private fm As formMain
    ''' <summary>
    ''' Indexes match the cbId items: item k in the combo box is id_list(k) and name_list(k); only
    ''' the first id_count entries are valid.
    ''' </summary>
    Private id_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    Private id_count As Integer = 0
    ''' <summary>
    ''' Filled by get_id and then read by the name and linked-VID buttons, so those buttons reload
    ''' it before reading.
    ''' </summary>
    Private obj_info As CYVADOR.TRP_INFO = New CYVADOR.TRP_INFO()
    Private vid_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private vname_list As String() = New String(MAX_ID - 1) {}
    Private vid_count As Integer = 0
    Private cur_rpid As UInteger = 0
    ''' <summary>
    ''' Set to 1 when a typed new RPID is used, so after S2F33 the last combo entry is selected
    ''' instead of restoring the old index.
    ''' </summary>
    Private newid_flag As Integer = 0
    ''' <summary>
    ''' Build state: 0 nothing started, 1 ready for a link, 2 adding VIDs to the current link, 3 all
    ''' rp_count links complete and sendable.
    ''' </summary>
    Private set_flag As Integer = 0
    Private rp_count As Integer = 0
    Private v_count As Integer = 0
    Private drack As Integer = 0
    Private f_dgv As formDgv = Nothing
    Private rspinfo As CYVADOR.TRP_CONTENT
    Private Shared cback_s6f19 As CYVADOR.class_CALLBACK.callback_S6F20 = AddressOf callback_S6F19
    ''' <summary>
    ''' Shared so the shared callback_S2F33 reaches the same list the form sent, even after the
    ''' click handler has returned.
    ''' </summary>
    Private Shared rp_list As CYVADOR.TRP_LIST = New CYVADOR.TRP_LIST()
    Private Shared cback_s2f33 As CYVADOR.class_CALLBACK.callback_ack = AddressOf callback_S2F33
    Public Sub New()
        InitializeComponent()
    End Sub
    
    Private Sub formRP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = formMain.fm.Left + formMain.fm.Width ' sbrvdat の上に重ならないように右側に表示
        ' When ck_equip returns True, the S6F19 and S2F33 controls stay disabled for this form
        ' instance.
        If fm.ck_equip() Then
            btnS6F19.Enabled = False
            label3.Enabled = False
            gbS2F33.Enabled = False
        End If
        Me.cbOrder.SelectedIndex = 0
        obj_info = New CYVADOR.TRP_INFO()
        setup_list()
        Me.cbOrderP.SelectedIndex = 0
    End Sub
    
    Private Sub formRP_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fRP = Nothing
        formMain.fm.btnRp.Enabled = True
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_RP)
    End Sub
    
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbCrLf)
    End Sub
    
    Private Sub setup_list()
        ' Returns how many entries were written, at most MAX_ID; zero leaves the combo empty with
        ' no selection.
        id_count = CYVADOR.EngAPI.M_RP.get_id_name_list(id_list, name_list, MAX_ID)
        Me.cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                Me.cbId.Items.Add(name_list(i))
            Next
            Me.cbId.SelectedIndex = 0
        End If
        vid_count = CYVADOR.class_V.get_id_name_list(vid_list, vname_list, MAX_ID)
        Me.cbVid.Items.Clear()
        If vid_count > 0 Then
            For i As Integer = 0 To vid_count - 1
                Me.cbVid.Items.Add(vname_list(i))
            Next
            Me.cbVid.SelectedIndex = 0
        Else
            Me.cbId.Text = ""
        End If
    End Sub
    
    Private Function get_id() As UInteger
        ' With no reports there is nothing to look up; callers then work with RPID 0 and a cleared
        ' obj_info is not guaranteed.
        If id_count = 0 Then
            Me.cbId.Text = ""
            Return 0
        End If
        obj_info.clear()
        ' Relies on setup_list having selected index 0 whenever id_count > 0, so SelectedIndex is
        ' not -1 here.
        Dim rpid As UInteger = id_list(cbId.SelectedIndex)
        Dim res As Integer = CYVADOR.EngAPI.M_RP.[get](rpid, obj_info)
        OutLog("** rpid = " & rpid & " " & name_list(cbId.SelectedIndex))
        Return rpid
    End Function
    
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        OutLog("----- RPID List -----")
        Dim rpid As UInteger = get_id()
        Dim rp_count As Integer = CYVADOR.EngAPI.M_RP.get_id_name_list(id_list, name_list, MAX_ID)
        OutLog("      no. of Report = " & rp_count)
        For i As Integer = 0 To rp_count - 1
            OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i).ToString().PadLeft(5) & " " & name_list(i) & vbLf)
        Next
    End Sub
    
    Private Sub btnGetContent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetContent.Click
        Dim rpid As UInteger = get_id()
        Dim rspinfo As CYVADOR.TRP_CONTENT = New CYVADOR.TRP_CONTENT(rpid)
        Dim ei As Integer = CYVADOR.EngAPI.M_RP.get_TRP_CONTENT(rpid, rspinfo)
        If ei >= 0 Then
            disp_ce_info.disp_TRP_CONTENT(rspinfo)
        Else
            OutLog("  !! get_content error")
        End If
    End Sub
    
    Private Sub btnName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnName.Click
        Dim rpid As UInteger = get_id()
        OutLog("    name = " & obj_info.name)
    End Sub
    
    Private Sub btnGetRpid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetRpid.Click
        OutLog("----- Link VID -----")
        Dim order As Integer = Me.cbOrder.SelectedIndex
        Dim rpid As UInteger = get_id()
        ' cbOrder selects a position in the report's VID list; positions at or beyond v_count have
        ' no VID to show.
        If order >= obj_info.v_count Then
            OutLog("  !! order " & order & " - vid not exists")
            Return
        End If
        OutLog("  order-" & order & " vid = " & obj_info.vid_list(order).ToString().PadLeft(5) & " " & obj_info.vname_list(order))
    End Sub
    
    Private Sub getAllRpid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles getAllRpid.Click
        OutLog("----- All Link VID -----")
        Dim rpid As UInteger = get_id()
        OutLog("   vcount = " & obj_info.v_count)
        For i As Integer = 0 To obj_info.v_count - 1
            OutLog("  " & i & ".  vid=" & obj_info.vid_list(i).ToString().PadLeft(5) & " " & obj_info.vname_list(i))
        Next
    End Sub
    
    Private Sub btnS6F19_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS6F19.Click
        ' A fresh content object per click; the wait branch disposes it after display, the
        ' callback path disposes its own.
        rspinfo = New CYVADOR.TRP_CONTENT()
        Dim ss As CYVADOR.class_SendS6F19 = New CYVADOR.class_SendS6F19()
        If cbId.SelectedIndex < 0 Then
            OutLog("  !! rpid not exists")
            Return
        End If
        Dim rpid As UInteger = id_list(cbId.SelectedIndex)
        Dim ei As Integer
        ' SEND mode returns immediately and the result arrives in callback_S6F19 with 619 echoed
        ' back as upara; otherwise the call blocks and fills rspinfo.
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ei = ss.SendS6F19(rpid, cback_s6f19, 619)
            OutLog("  s6f19_info.send() ei = " & ei)
        Else
            ei = ss.SendS6F19_wait(rpid, rspinfo)
            OutLog("  S6F19 send_wait() ei = " & ei)
            If ei = 0 Then
                disp_ce_info.disp_TRP_CONTENT(rspinfo)
                rspinfo.Dispose()
            End If
        End If
    End Sub
    
    Private Shared Function callback_S6F19(ByVal end_status As Integer, ByVal rspinfo As CYVADOR.TRP_CONTENT, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S6F19 Callback() end_status = " & end_status & vbLf)
        DshLog.log("    upara = " & upara & vbLf)
        If end_status = 0 Then
            disp_ce_info.disp_TRP_CONTENT(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function
    
    Private Sub btnNewRpid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewRpid.Click
        newid_flag = 1
        ' Convert.ToUInt32 and ToInt32 throw on empty or non-numeric text, so the state is left
        ' unchanged in that case.
        cur_rpid = Convert.ToUInt32(Me.txtNewRpid.Text)
        rp_count = Convert.ToInt32(txtCount.Text)
        ' Starts an empty list; each finished link raises count until it reaches rp_count.
        rp_list.count = 0
        rp_list.rp_list = New CYVADOR.TRP_LINK(-1) {}
        set_flag = 1
        Me.cbOrderP.SelectedIndex = 0
    End Sub
    
    Private Sub btnInit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInit.Click
        newid_flag = 0
        rp_count = Convert.ToInt32(txtCount.Text)
        set_flag = 1
        rp_list = New CYVADOR.TRP_LIST()
        rp_list.rp_list = New CYVADOR.TRP_LINK(-1) {}
        Me.cbOrderP.SelectedIndex = 0
        ' Reuses the RPID selected in cbId instead of a typed one.
        cur_rpid = id_list(cbId.SelectedIndex)
    End Sub
    
    Private Sub btnInitLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInitLink.Click
        If set_flag = 0 Then
            OutLog(" !! do rpid list reset")
            Return
        End If
        v_count = Convert.ToInt32(txtVidCount.Text)
        ' rp_list.count only rises when a link is finished, so it is also the index of the link
        ' being built.
        Dim rp_no As Integer = rp_list.count
        System.Array.Resize(rp_list.rp_list, rp_no + 1)
        rp_list.rp_list(rp_no) = New CYVADOR.TRP_LINK()
        rp_list.rp_list(rp_no).rpid = cur_rpid
        rp_list.rp_list(rp_no).count = 0
        rp_list.rp_list(rp_no).vid_list = New UInteger(-1) {}
        set_flag = 2
        Me.cbOrderP.SelectedIndex = 0
        Me.lstVid.Items.Clear()
        ' A link with zero VIDs is complete at once. Example: rp_count = 2, first link 2 VIDs,
        ' second 0: two btnAddVid clicks finish link 0 (count 1, flag 1), then btnInitLink with 0
        ' finishes link 1 (count 2, flag 3).
        If v_count = 0 Then
            rp_list.count += 1
            If rp_list.count >= rp_count Then
                set_flag = 3
            Else
                set_flag = 1
                Me.cbOrderP.SelectedIndex = 0
            End If
        End If
    End Sub
    
    Private Sub btnAddVid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddVid.Click
        If set_flag <> 2 Then
            OutLog("  !! do Link init")
            Return
        End If
        Dim vid As UInteger = vid_list(Me.cbVid.SelectedIndex)
        Dim order As Integer = Me.cbOrderP.SelectedIndex
        Dim rp_no As Integer = rp_list.count
        ' Arrays grow one element per click, so vid_list length always equals the link's count.
        Dim v_no As Integer = rp_list.rp_list(rp_no).count
        System.Array.Resize(rp_list.rp_list(rp_no).vid_list, v_no + 1)
        rp_list.rp_list(rp_no).vid_list(v_no) = vid
        Me.lstVid.Items.Add(Me.cbVid.Text)
        rp_list.rp_list(rp_no).count += 1
        ' Once the link holds v_count VIDs it is closed; the whole list is ready when rp_count
        ' links are closed.
        If rp_list.rp_list(rp_no).count >= v_count Then
            rp_list.count += 1
            If rp_list.count >= rp_count Then
                set_flag = 3
            Else
                Me.cbOrderP.SelectedIndex = 0
                set_flag = 1
            End If
        Else
        End If
    End Sub
    
    Private Sub btnS2F33_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F33.Click
        Dim send_info As CYVADOR.class_SendS2F33 = New CYVADOR.class_SendS2F33()
        Dim ei As Integer
        ' Captured before setup_list rebuilds the combo box, so the old selection can be restored
        ' afterwards.
        Dim i As Integer = Me.cbId.SelectedIndex
        If set_flag <> 3 Then
            OutLog("  !! not set all yet")
            Return
        End If
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            ei = send_info.SendS2F33(rp_list, cback_s2f33, 233)
            OutLog("  send_class.send_S2F33() ei = " & ei)
        Else
            ei = send_info.SendS2F33_wait(rp_list, drack)
            OutLog("  S2F33 send_wait() ei = " & ei)
            If ei = 0 Then
                OutLog("    drack = " & drack)
                ' Only a zero DRACK applies rp_list to the library's link table through
                ' update_v_link.
                If drack = 0 Then
                    CYVADOR.EngAPI.M_RP.update_v_link(rp_list)
                End If
            End If
        End If
        ' Runs right after the send in both modes, so in SEND mode the list is refreshed before
        ' the callback may have updated links.
        setup_list()
        If newid_flag = 0 Then
            cbId.SelectedIndex = i
        Else
            cbId.SelectedIndex = Me.id_count - 1
        End If
    End Sub
    
    Private Shared Function callback_S2F33(ByVal end_status As Integer, ByVal drack As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F33 Callback() end_status = " & end_status & vbLf)
        DshLog.log("    upara = " & upara & vbLf)
        If end_status = 0 Then
            DshLog.log("    drack   = " & drack)
            If drack = 0 Then
                CYVADOR.EngAPI.M_RP.update_v_link(rp_list)
            End If
        End If
        Return 0
    End Function
    
    Private Sub btnS2F33AllSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F33AllSend.Click
        ' RP_LISTをここで設定
        rp_list.clear()
        ' Rebuilds the list from every known report and its current VIDs. Example: id_count 3
        ' gives three links, each copying its report's vid_list element by element.
        rp_list.count = Me.id_count
        rp_list.rp_list = New CYVADOR.TRP_LINK(id_count - 1) {}
        For i As Integer = 0 To id_count - 1
            Dim rp_info As CYVADOR.TRP_INFO = New CYVADOR.TRP_INFO(id_list(i))
            rp_list.rp_list(i) = New CYVADOR.TRP_LINK()
            rp_list.rp_list(i).rpid = rp_info.rpid
            rp_list.rp_list(i).count = rp_info.v_count
            rp_list.rp_list(i).vid_list = New UInteger(rp_info.v_count - 1) {}
            For j As Integer = 0 To rp_info.v_count - 1
                rp_list.rp_list(i).vid_list(j) = rp_info.vid_list(j)
            Next
        Next
        Dim send_info As CYVADOR.class_SendS2F33 = New CYVADOR.class_SendS2F33()
        ' Sent through the callback path regardless of the send mode selected in formMain.
        Dim ei As Integer = send_info.SendS2F33(rp_list, cback_s2f33, 233)
        OutLog("  send_class.send_S2F33() ei = " & ei)
    End Sub
    
    Private Sub btnS2F33AllDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F33AllDel.Click
        Dim send_info As CYVADOR.class_SendS2F33 = New CYVADOR.class_SendS2F33()
        Dim null_rp_list As CYVADOR.TRP_LIST = New CYVADOR.TRP_LIST()
        ' The shared list is replaced first so the callback, on a zero DRACK, applies this empty
        ' list to the link table.
        rp_list = null_rp_list
        Dim ei As Integer = send_info.SendS2F33(null_rp_list, cback_s2f33, 233)
        OutLog("  send_class.send_S2F33() ei = " & ei)
    End Sub
    
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        setup_list()
    End Sub
    
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim wparam As Integer = m.Msg
        ' Message number 3009 re-enables the grid button and drops the reference, so another grid
        ' form can be opened.
        If wparam = 3009 Then
            Me.btnShowDgv.Enabled = True
            f_dgv = Nothing
        End If
        MyBase.WndProc(m)
    End Sub
    
    Private Sub btnShowDgv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv()
        ' The grid form gets this form as f_caller, and only one grid form is open at a time
        ' because the button stays disabled until message 3009 arrives.
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_RP) ' RP
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
    
    Private Sub post_closing()
        ' Marks any open grid form through its close_flag when this form closes.
        If f_dgv IsNot Nothing Then
            f_dgv.close_flag = 1
        End If
    End Sub
    
End Class
